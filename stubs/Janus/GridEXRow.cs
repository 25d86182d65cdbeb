// Stand-in for Janus GridEX written for this project: rows, cells, format styles, built-in texts
// and the FormattingRow event arguments.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.GridEX
{
    public delegate void RowLoadEventHandler(object sender, RowLoadEventArgs e);

    /// <summary>Arguments of GridEX.FormattingRow: the row about to be shown.</summary>
    public class RowLoadEventArgs : EventArgs
    {
        public RowLoadEventArgs(GridEXRow row) { Row = row; }

        public GridEXRow Row { get; }
    }

    /// <summary>One row of the grid: its list item and the cells the formatting code decorates.</summary>
    public class GridEXRow
    {
        private GridEXCellCollection cells;
        private GridEXFormatStyle rowStyle;

        internal GridEXRow(GridEX grid, int rowIndex, object dataRow, RowType rowType)
        {
            GridEX = grid;
            RowIndex = rowIndex;
            DataRow = dataRow;
            RowType = rowType;
        }

        public GridEX GridEX { get; }

        /// <summary>Index of the row in the grid (the order shown).</summary>
        public int RowIndex { get; }

        /// <summary>The bound item: a DataRowView for a DataTable, the object itself for a list.</summary>
        public object DataRow { get; }

        public RowType RowType { get; }

        /// <summary>True once FormattingRow has been raised for this row.</summary>
        internal bool Formatted { get; set; }

        internal int Generation { get; set; }

        public GridEXCellCollection Cells => cells ?? (cells = new GridEXCellCollection(this));

        /// <summary>Colours and font of the whole row, set from FormattingRow.</summary>
        public GridEXFormatStyle RowStyle
        {
            get
            {
                if (rowStyle == null)
                {
                    rowStyle = new GridEXFormatStyle();
                    rowStyle.Changed += (s, e) => GridEX.InvalidateRow(RowIndex);
                }
                return rowStyle;
            }
            set { rowStyle = value; GridEX.InvalidateRow(RowIndex); }
        }

        internal bool HasRowStyle => rowStyle != null;

        internal GridEXCell FindCell(GridEXColumn column) => cells?.Find(column);
    }

    /// <summary>The cells of a row, by column key, column index or column.</summary>
    public class GridEXCellCollection
    {
        private readonly GridEXRow row;
        private readonly Dictionary<GridEXColumn, GridEXCell> cells = new Dictionary<GridEXColumn, GridEXCell>();

        internal GridEXCellCollection(GridEXRow row) { this.row = row; }

        public int Count => row.GridEX.RootTable?.Columns.Count ?? 0;

        public GridEXCell this[string key]
        {
            get
            {
                var column = row.GridEX.RootTable?.Columns[key];
                if (column == null) throw new ArgumentException("No column with the key '" + key + "'.", nameof(key));
                return this[column];
            }
        }

        public GridEXCell this[int index] => this[row.GridEX.RootTable.Columns[index]];

        public GridEXCell this[GridEXColumn column]
        {
            get
            {
                GridEXCell cell;
                if (!cells.TryGetValue(column, out cell)) cells[column] = cell = new GridEXCell(row, column);
                return cell;
            }
        }

        internal GridEXCell Find(GridEXColumn column)
        {
            GridEXCell cell;
            return cells.TryGetValue(column, out cell) ? cell : null;
        }
    }

    /// <summary>One cell: its value, and the image and style shown with it.</summary>
    public class GridEXCell
    {
        private Image image;
        private GridEXFormatStyle formatStyle;

        internal GridEXCell(GridEXRow row, GridEXColumn column)
        {
            Row = row;
            Column = column;
        }

        public GridEXRow Row { get; }

        public GridEXColumn Column { get; }

        public object Value
        {
            get { return Row.GridEX.GetCellValue(Row.RowIndex, Column, false); }
            set { Row.GridEX.SetCellValue(Row.RowIndex, Column, value); }
        }

        /// <summary>The value as the grid shows it, after FormatString.</summary>
        public string Text => Convert.ToString(Row.GridEX.GetCellValue(Row.RowIndex, Column, true));

        /// <summary>Drawn at the left of the cell, before its text.</summary>
        public Image Image
        {
            get { return image; }
            set { image = value; Row.GridEX.InvalidateRow(Row.RowIndex); }
        }

        public GridEXFormatStyle FormatStyle
        {
            get
            {
                if (formatStyle == null)
                {
                    formatStyle = new GridEXFormatStyle();
                    formatStyle.Changed += (s, e) => Row.GridEX.InvalidateRow(Row.RowIndex);
                }
                return formatStyle;
            }
            set { formatStyle = value; Row.GridEX.InvalidateRow(Row.RowIndex); }
        }

        internal bool HasFormatStyle => formatStyle != null;
    }

    /// <summary>Colours and font of a part of the grid; empty members leave the grid's own.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class GridEXFormatStyle
    {
        private Color backColor = Color.Empty;
        private Color foreColor = Color.Empty;
        private Font font;
        private TextAlignment textAlignment;

        public event EventHandler Changed;

        public Color BackColor
        {
            get { return backColor; }
            set { backColor = value; OnChanged(); }
        }

        public Color ForeColor
        {
            get { return foreColor; }
            set { foreColor = value; OnChanged(); }
        }

        public Font Font
        {
            get { return font; }
            set { font = value; OnChanged(); }
        }

        public TextAlignment TextAlignment
        {
            get { return textAlignment; }
            set { textAlignment = value; OnChanged(); }
        }

        private void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);

        /// <summary>Copies the members that are set onto a DataGridView style.</summary>
        internal void ApplyTo(DataGridViewCellStyle style, bool asSelection = false)
        {
            if (!backColor.IsEmpty)
            {
                if (asSelection) style.SelectionBackColor = backColor; else style.BackColor = backColor;
            }
            if (!foreColor.IsEmpty)
            {
                if (asSelection) style.SelectionForeColor = foreColor; else style.ForeColor = foreColor;
            }
            if (font != null && !asSelection) style.Font = font;
            if (textAlignment != TextAlignment.Empty && !asSelection) style.Alignment = GridEX.ToAlignment(textAlignment);
        }

        public override string ToString() => string.Empty;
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
