// Stand-in for Janus GridEX written for this project: the table (RootTable), its columns and filters.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Janus.Windows.GridEX
{
    /// <summary>The grid's one table: its columns and header height.</summary>
    public class GridEXTable
    {
        private int headerLines = 1;

        public GridEXTable()
        {
            Columns = new GridEXColumnCollection(this);
        }

        /// <summary>The grid that shows this table; set when the table becomes a grid's RootTable.</summary>
        [Browsable(false)]
        public GridEX GridEX { get; internal set; }

        public string Key { get; set; } = string.Empty;

        public GridEXColumnCollection Columns { get; }

        /// <summary>Text lines in the column header.</summary>
        public int HeaderLines
        {
            get { return headerLines; }
            set { headerLines = value; GridEX?.ApplyLook(); }
        }

        /// <summary>The filter on the rows; held, as the stand-in filters no rows.</summary>
        public GridEXFilterCondition FilterCondition { get; set; }

        internal void ColumnsChanged() => GridEX?.BuildColumns();

        internal void ColumnChanged(GridEXColumn column) => GridEX?.ApplyColumn(column);

        /// <summary>Moves a column to a display position and numbers the others 0..n-1 around it.</summary>
        internal void MoveColumn(GridEXColumn column, int position)
        {
            var order = Columns.OrderBy(c => c.position).ThenBy(c => c.Index).ToList();
            order.Remove(column);
            order.Insert(Math.Max(0, Math.Min(position, order.Count)), column);
            for (int i = 0; i < order.Count; i++) order[i].position = i;
            GridEX?.BuildColumns();
        }

        /// <summary>Numbers the positions 0..n-1 in their current order.</summary>
        internal void NormalisePositions()
        {
            int i = 0;
            foreach (var c in Columns.OrderBy(c => c.position).ThenBy(c => c.Index).ToList()) c.position = i++;
        }
    }

    /// <summary>One column: a field of the bound list shown under a caption.</summary>
    public class GridEXColumn
    {
        private string caption = string.Empty;
        private string dataMember = string.Empty;
        private bool visible = true;
        internal int width = 100;
        internal int position = int.MaxValue;
        private string formatString = string.Empty;
        private TextAlignment textAlignment;
        private EditType editType;
        private GridEXFormatStyle cellStyle;

        public GridEXColumn() { }

        public GridEXColumn(string key) : this(key, key) { }

        public GridEXColumn(string key, string dataMember)
        {
            Key = key ?? string.Empty;
            this.dataMember = dataMember ?? string.Empty;
            caption = Key;
        }

        [Browsable(false)]
        public GridEXTable Table { get; internal set; }

        public string Key { get; set; } = string.Empty;

        /// <summary>Index in the table's column collection (not the display position).</summary>
        [Browsable(false)]
        public int Index => Table == null ? -1 : Table.Columns.IndexOf(this);

        /// <summary>Type of the bound field, found by RetrieveStructure; a Boolean shows as a check box.</summary>
        [Browsable(false)]
        public Type DataType { get; set; }

        public string Caption
        {
            get { return caption; }
            set { caption = value ?? string.Empty; Changed(); }
        }

        /// <summary>Name of the field of the bound list item that the column shows.</summary>
        public string DataMember
        {
            get { return dataMember; }
            set { dataMember = value ?? string.Empty; Table?.ColumnsChanged(); }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; Changed(); }
        }

        public int Width
        {
            get { return width; }
            set { width = value; Changed(); }
        }

        /// <summary>Display position; setting it moves the column and shifts the others.</summary>
        public int Position
        {
            get { return position == int.MaxValue ? Math.Max(Index, 0) : position; }
            set
            {
                if (Table == null) position = value;
                else Table.MoveColumn(this, value);
            }
        }

        /// <summary>.NET format string for the cell values, e.g. "N2" or "dd/MM/yyyy".</summary>
        public string FormatString
        {
            get { return formatString; }
            set { formatString = value ?? string.Empty; Changed(); }
        }

        public TextAlignment TextAlignment
        {
            get { return textAlignment; }
            set { textAlignment = value; Changed(); }
        }

        /// <summary>NoEdit makes the column read-only.</summary>
        public EditType EditType
        {
            get { return editType; }
            set { editType = value; Changed(); }
        }

        /// <summary>Held; the stand-in shows no total row.</summary>
        public AggregateFunction AggregateFunction { get; set; }

        /// <summary>Colours and font of every cell of the column.</summary>
        [TypeConverter(typeof(ExpandableObjectConverter))]
        public GridEXFormatStyle CellStyle
        {
            get
            {
                if (cellStyle == null)
                {
                    cellStyle = new GridEXFormatStyle();
                    cellStyle.Changed += (s, e) => Changed();
                }
                return cellStyle;
            }
        }

        internal bool HasCellStyle => cellStyle != null;

        private void Changed() => Table?.ColumnChanged(this);

        public override string ToString() => Key;
    }

    /// <summary>The columns of a table, by index or by key.</summary>
    public class GridEXColumnCollection : IEnumerable<GridEXColumn>
    {
        private readonly List<GridEXColumn> items = new List<GridEXColumn>();
        private readonly GridEXTable table;

        internal GridEXColumnCollection(GridEXTable table) { this.table = table; }

        public int Count => items.Count;

        public GridEXColumn this[int index] => items[index];

        /// <summary>The column with this key (case-insensitive), or Nothing.</summary>
        public GridEXColumn this[string key] =>
            items.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));

        public GridEXColumn Add(string key) => Add(new GridEXColumn(key));

        public GridEXColumn Add(GridEXColumn column)
        {
            if (column.Table != null && column.Table != table) column.Table.Columns.Remove(column);
            column.Table = table;
            if (column.position == int.MaxValue) column.position = items.Count;
            items.Add(column);
            table.NormalisePositions();
            table.ColumnsChanged();
            return column;
        }

        public void Remove(GridEXColumn column)
        {
            if (!items.Remove(column)) return;
            column.Table = null;
            table.NormalisePositions();
            table.ColumnsChanged();
        }

        public void Clear()
        {
            foreach (var c in items) c.Table = null;
            items.Clear();
            table.ColumnsChanged();
        }

        public bool Contains(string key) => this[key] != null;

        public bool Contains(GridEXColumn column) => items.Contains(column);

        public int IndexOf(GridEXColumn column) => items.IndexOf(column);

        public IEnumerator<GridEXColumn> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>A condition on the rows; held, as the stand-in filters no rows.</summary>
    public class GridEXFilterCondition
    {
    }

    /// <summary>A filter condition under a name the user picks it by; no condition shows every row.</summary>
    public class GridEXStoredFilter
    {
        public GridEXStoredFilter(string name, GridEXFilterCondition filterCondition)
        {
            Name = name ?? string.Empty;
            FilterCondition = filterCondition;
        }

        public string Name { get; }

        public GridEXFilterCondition FilterCondition { get; }
    }
}
