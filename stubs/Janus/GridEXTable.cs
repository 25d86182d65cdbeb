// Stand-in for Janus GridEX written for this project: the table (RootTable), its columns and the
// stored filters.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Janus.Windows.GridEX
{
    /// <summary>The grid's one table: its columns and header height.</summary>
    public class GridEXTable
    {
        internal GridEXTable()
        {
            Columns = new GridEXColumnCollection(this);
        }

        /// <summary>The grid that shows this table; set when the table becomes a grid's RootTable.</summary>
        internal GridEX GridEX { get; set; }

        public GridEXColumnCollection Columns { get; }

        /// <summary>Text lines in the column header; held, as only GridProxy's properties dialog sets it.</summary>
        public int HeaderLines { get; set; } = 1;
    }

    /// <summary>One column: a field of the bound list, by its name (the Key), shown under a caption.</summary>
    public class GridEXColumn
    {
        private string caption;
        private bool visible = true;
        internal int width = 100;
        internal int position;

        internal GridEXColumn(string key)
        {
            Key = key;
            caption = key;
        }

        internal GridEXTable Table { get; set; }

        public string Key { get; }

        /// <summary>Type of the bound field, found from the list; a Boolean shows as a check box.</summary>
        internal Type DataType { get; set; }

        public string Caption
        {
            get { return caption; }
            set { caption = value ?? string.Empty; Changed(); }
        }

        public bool Visible
        {
            get { return visible; }
            set { visible = value; Changed(); }
        }

        /// <summary>Display position.</summary>
        public int Position => position;

        private void Changed() => Table?.GridEX?.ApplyColumn(this);
    }

    /// <summary>The columns of a table.</summary>
    public class GridEXColumnCollection : IEnumerable<GridEXColumn>
    {
        private readonly List<GridEXColumn> items = new List<GridEXColumn>();
        private readonly GridEXTable table;

        internal GridEXColumnCollection(GridEXTable table) { this.table = table; }

        /// <summary>Adds a column at the last position.</summary>
        internal void Add(GridEXColumn column)
        {
            column.Table = table;
            column.position = items.Count;
            items.Add(column);
        }

        /// <summary>The column with this key (case-insensitive), or null.</summary>
        internal GridEXColumn Find(string key) =>
            items.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));

        public IEnumerator<GridEXColumn> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>A condition on the rows; the stand-in filters no rows.</summary>
    public class GridEXFilterCondition
    {
    }

    /// <summary>A filter condition under a name the user picks it by; the stand-in filters no rows, so
    /// the condition is not kept.</summary>
    public class GridEXStoredFilter
    {
        public GridEXStoredFilter(string name, GridEXFilterCondition filterCondition)
        {
            Name = name ?? string.Empty;
        }

        public string Name { get; }
    }
}
