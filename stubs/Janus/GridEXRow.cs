// Stand-in for Janus GridEX written for this project: rows, cells, the format style, built-in
// texts and the FormattingRow event arguments.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Janus.Windows.GridEX
{
    public delegate void RowLoadEventHandler(object sender, RowLoadEventArgs e);

    /// <summary>Arguments of GridEX.FormattingRow: the row about to be shown.</summary>
    public class RowLoadEventArgs : EventArgs
    {
        internal RowLoadEventArgs(GridEXRow row) { Row = row; }

        public GridEXRow Row { get; }
    }

    /// <summary>One row of the grid: its list item and the cells the formatting code decorates.</summary>
    public class GridEXRow
    {
        private GridEXCellCollection cells;

        internal GridEXRow(GridEX grid, int rowIndex, object dataRow, RowType rowType)
        {
            GridEX = grid;
            RowIndex = rowIndex;
            DataRow = dataRow;
            RowType = rowType;
        }

        internal GridEX GridEX { get; }

        /// <summary>Index of the row in the grid (the order shown).</summary>
        internal int RowIndex { get; }

        /// <summary>The bound item: a DataRowView for a DataTable, the object itself for a list.</summary>
        public object DataRow { get; }

        public RowType RowType { get; }

        /// <summary>True once FormattingRow has been raised for this row.</summary>
        internal bool Formatted { get; set; }

        internal int Generation { get; set; }

        public GridEXCellCollection Cells => cells ?? (cells = new GridEXCellCollection(this));

        internal GridEXCell FindCell(GridEXColumn column) => cells?.Find(column);
    }

    /// <summary>The cells of a row, by column key.</summary>
    public class GridEXCellCollection
    {
        private readonly GridEXRow row;
        private readonly Dictionary<GridEXColumn, GridEXCell> cells = new Dictionary<GridEXColumn, GridEXCell>();

        internal GridEXCellCollection(GridEXRow row) { this.row = row; }

        public GridEXCell this[string key]
        {
            get
            {
                var column = row.GridEX.RootTable?.Columns.Find(key);
                if (column == null) throw new ArgumentException("No column with the key '" + key + "'.", nameof(key));
                GridEXCell cell;
                if (!cells.TryGetValue(column, out cell)) cells[column] = cell = new GridEXCell(row);
                return cell;
            }
        }

        internal GridEXCell Find(GridEXColumn column)
        {
            GridEXCell cell;
            return cells.TryGetValue(column, out cell) ? cell : null;
        }
    }

    /// <summary>One cell: the image shown with its value.</summary>
    public class GridEXCell
    {
        private readonly GridEXRow row;
        private Image image;

        internal GridEXCell(GridEXRow row) { this.row = row; }

        /// <summary>Drawn at the left of the cell, before its text.</summary>
        public Image Image
        {
            get { return image; }
            set { image = value; row.GridEX.InvalidateRow(row.RowIndex); }
        }
    }

    /// <summary>Colours and font of a part of the grid; only GridProxy's properties dialog shows
    /// these, and the stand-in holds no settings in them.</summary>
    public class GridEXFormatStyle
    {
    }

    /// <summary>The texts the grid shows itself, by GridEXBuiltInText; each starts as its English text.</summary>
    public class GridEXBuiltInTexts
    {
        private readonly Dictionary<GridEXBuiltInText, string> texts = new Dictionary<GridEXBuiltInText, string>
        {
            { GridEXBuiltInText.GroupByBoxInfo, "Drag a column header here to group by that column" },
            { GridEXBuiltInText.RecordNavigatorText, "Record" },
            { GridEXBuiltInText.RecordNavigatorOf, "of" },
            { GridEXBuiltInText.EmptyGridInfo, "No records" },
            { GridEXBuiltInText.NewRowInfo, "Click here to add a new row" },
            { GridEXBuiltInText.FilterRowInfo, "Filter" },
            { GridEXBuiltInText.CalendarTodayButton, "Today" },
            { GridEXBuiltInText.CalendarNoneButton, "None" },
        };

        internal event EventHandler Changed;

        public string this[GridEXBuiltInText key]
        {
            get { string s; return texts.TryGetValue(key, out s) ? s : string.Empty; }
            set { texts[key] = value ?? string.Empty; Changed?.Invoke(this, EventArgs.Empty); }
        }
    }
}
