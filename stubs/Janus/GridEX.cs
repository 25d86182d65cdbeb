// Stand-in for Janus GridEX written for this project: the GridEX control, drawn by a WinForms
// DataGridView that it holds. Binding, RootTable columns, current row and column, FormattingRow
// with cell images, built-in texts and an XML layout are real; of the look-and-behaviour
// properties, those the project sets outside GridProxy are applied, the others only held.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Janus.Windows.GridEX
{
    public class GridEX : ContainerControl
    {
        private readonly DataGridView grid;
        private readonly Label navigator;
        private GridEXTable rootTable;
        private object dataSource;
        private bool syncing;          // the stand-in itself is moving or sizing the DataGridView's columns
        private bool raisingFormatting;
        private int rowGeneration;     // bumped when cached rows (and what FormattingRow set on them) go stale

        private InheritableBoolean allowEdit = InheritableBoolean.True;
        private InheritableBoolean allowAddNew = InheritableBoolean.False;
        private InheritableBoolean allowDelete = InheritableBoolean.False;
        private bool alternatingColors;
        private GridLines gridLines;
        private SelectionMode selectionMode;
        private bool recordNavigator;

        public GridEX()
        {
            BuiltInTexts = new GridEXBuiltInTexts();
            BuiltInTexts.Changed += (s, e) => UpdateNavigator();

            grid = new DataGridView
            {
                Dock = DockStyle.Fill,
                AutoGenerateColumns = false,
                AllowUserToOrderColumns = true,
                AllowUserToResizeRows = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                RowHeadersVisible = false,
                StandardTab = true,
                BackgroundColor = SystemColors.Window,
                BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D,
                ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
            };
            grid.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False;
            grid.ColumnHeadersHeight = Font.Height + 8;
            navigator = new Label { Dock = DockStyle.Bottom, Visible = false, TextAlign = ContentAlignment.MiddleLeft, Height = Font.Height + 6 };
            Controls.Add(grid);
            Controls.Add(navigator);

            grid.CellFormatting += (s, e) => { if (e.RowIndex >= 0 && e.ColumnIndex >= 0) FormattedRow(e.RowIndex); };
            grid.CellPainting += OnGridCellPainting;
            grid.CellValueChanged += (s, e) => { if (e.RowIndex >= 0 && e.RowIndex < grid.Rows.Count) grid.Rows[e.RowIndex].Tag = null; };
            grid.DataBindingComplete += (s, e) => { rowGeneration++; UpdateNavigator(); };
            grid.ColumnWidthChanged += (s, e) => { if (!syncing && e.Column.Tag is GridEXColumn c) c.width = e.Column.Width; };
            grid.ColumnDisplayIndexChanged += OnGridColumnDisplayIndexChanged;
            grid.CurrentCellChanged += (s, e) => UpdateNavigator();
            grid.KeyDown += (s, e) => OnKeyDown(e);

            BackColor = SystemColors.Window;
            ApplyLook();
        }

        /// <summary>Raised once for each row before it is first drawn: set cell images here.</summary>
        public event RowLoadEventHandler FormattingRow;

        #region Binding and structure

        /// <summary>Binds the grid to a list. With no RootTable yet, the columns are made from the
        /// list's fields.</summary>
        public object DataSource
        {
            get { return dataSource; }
            set
            {
                dataSource = value;
                if (rootTable == null && value != null) RetrieveStructure();
                else Bind();
            }
        }

        /// <summary>Makes a new RootTable with one column for each field of the bound list.</summary>
        private void RetrieveStructure()
        {
            var table = new GridEXTable();
            var manager = (CurrencyManager)new BindingContext()[dataSource];
            foreach (PropertyDescriptor p in manager.GetItemProperties())
            {
                var type = Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType;
                // Child lists are skipped here and no child table is made for them, whereas
                // GridEX's RetrieveStructure builds child tables for a hierarchical list, so only
                // the top level of such a list shows.
                if (type != typeof(string) && typeof(IEnumerable).IsAssignableFrom(type)) continue; // child lists, byte arrays
                table.Columns.Add(new GridEXColumn(p.Name) { Caption = p.DisplayName, DataType = type });
            }
            RootTable = table;
        }

        public GridEXTable RootTable
        {
            get { return rootTable; }
            private set
            {
                if (rootTable != null) rootTable.GridEX = null;
                rootTable = value;
                value.GridEX = this;
                BuildColumns();
            }
        }

        private void Bind()
        {
            grid.DataSource = null;
            if (dataSource != null) grid.DataSource = dataSource;
            rowGeneration++;
            UpdateNavigator();
        }

        /// <summary>Builds the DataGridView's columns from RootTable, in the order of their Position,
        /// and binds them again, keeping the current row and column where it can.</summary>
        private void BuildColumns()
        {
            int row = Row;
            string current = CurrentColumn?.Key;
            grid.DataSource = null;
            syncing = true;
            try
            {
                grid.Columns.Clear();
                foreach (var c in rootTable.Columns.OrderBy(c => c.position))
                {
                    DataGridViewColumn dc = c.DataType == typeof(bool)
                        ? (DataGridViewColumn)new DataGridViewCheckBoxColumn()
                        : new DataGridViewTextBoxColumn();
                    dc.Name = c.Key;
                    dc.DataPropertyName = c.Key;
                    dc.SortMode = DataGridViewColumnSortMode.Automatic;
                    dc.Tag = c;
                    grid.Columns.Add(dc);
                    ApplyColumn(c);
                }
            }
            finally { syncing = false; }
            Bind();
            if (row >= 0 && RowCount > 0) Row = Math.Min(row, RowCount - 1);
            if (current != null) CurrentColumn = rootTable.Columns.Find(current);
        }

        private DataGridViewColumn GridColumn(GridEXColumn column) =>
            column == null ? null : grid.Columns.Cast<DataGridViewColumn>().FirstOrDefault(d => d.Tag == column);

        internal void ApplyColumn(GridEXColumn c)
        {
            var dc = GridColumn(c);
            if (dc == null) return;
            bool was = syncing;
            syncing = true;
            try
            {
                dc.HeaderText = c.Caption;
                dc.Visible = c.Visible;
                if (c.width > 0) dc.Width = c.width;
            }
            finally { syncing = was; }
        }

        private void OnGridColumnDisplayIndexChanged(object sender, DataGridViewColumnEventArgs e)
        {
            if (syncing) return;
            foreach (DataGridViewColumn dc in grid.Columns)
                if (dc.Tag is GridEXColumn c) c.position = dc.DisplayIndex;
        }

        #endregion

        #region Rows and current position

        /// <summary>Index of the current row, or -1; setting it moves the current row.</summary>
        private int Row
        {
            get { return grid.CurrentCell?.RowIndex ?? -1; }
            set
            {
                if (value < 0 || value >= grid.Rows.Count) return;
                int col = grid.CurrentCell?.ColumnIndex ?? -1;
                if (col < 0 || !grid.Columns[col].Visible)
                    col = grid.Columns.GetFirstColumn(DataGridViewElementStates.Visible)?.Index ?? -1;
                if (col >= 0) grid.CurrentCell = grid[col, value];
            }
        }

        /// <summary>Number of records shown, without the new-row line.</summary>
        public int RowCount => grid.Rows.Count - (grid.NewRowIndex >= 0 ? 1 : 0);

        public GridEXRow CurrentRow => GetRow(Row);

        public GridEXColumn CurrentColumn
        {
            get
            {
                var cell = grid.CurrentCell;
                return cell == null ? null : grid.Columns[cell.ColumnIndex].Tag as GridEXColumn;
            }
            set
            {
                var dc = GridColumn(value);
                if (dc == null || !dc.Visible) return;
                int row = grid.CurrentCell?.RowIndex ?? (grid.Rows.Count > 0 ? 0 : -1);
                if (row >= 0) grid.CurrentCell = grid[dc.Index, row];
            }
        }

        private GridEXRow GetRow(int rowIndex)
        {
            if (rowIndex < 0 || rowIndex >= grid.Rows.Count) return null;
            var r = grid.Rows[rowIndex];
            object item = r.IsNewRow ? null : r.DataBoundItem;
            var gr = r.Tag as GridEXRow;
            if (gr == null || gr.RowIndex != rowIndex || gr.Generation != rowGeneration || !ReferenceEquals(gr.DataRow, item))
            {
                gr = new GridEXRow(this, rowIndex, item, r.IsNewRow ? RowType.NewRecord : RowType.Record) { Generation = rowGeneration };
                r.Tag = gr;
            }
            return gr;
        }

        public void MoveFirst() => Row = 0;

        internal void InvalidateRow(int rowIndex)
        {
            if (!raisingFormatting && rowIndex >= 0 && rowIndex < grid.Rows.Count) grid.InvalidateRow(rowIndex);
        }

        private GridEXRow FormattedRow(int rowIndex)
        {
            var gr = GetRow(rowIndex);
            if (gr == null || gr.Formatted) return gr;
            gr.Formatted = true;
            raisingFormatting = true;
            try { FormattingRow?.Invoke(this, new RowLoadEventArgs(gr)); }
            finally { raisingFormatting = false; }
            return gr;
        }

        /// <summary>Draws a cell that has an Image: the image at the left, the text after it.</summary>
        private void OnGridCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            var cell = FormattedRow(e.RowIndex)?.FindCell(grid.Columns[e.ColumnIndex].Tag as GridEXColumn);
            var img = cell?.Image;
            if (img == null) return;
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All & ~DataGridViewPaintParts.ContentForeground);
            var b = e.CellBounds;
            int h = Math.Max(0, Math.Min(img.Height, b.Height - 4));
            int w = img.Height == 0 ? 0 : img.Width * h / img.Height;
            var ir = new Rectangle(b.X + 3, b.Y + (b.Height - h) / 2, w, h);
            e.Graphics.DrawImage(img, ir);
            if (e.FormattedValue is string text && text.Length > 0)
            {
                bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
                var tr = new Rectangle(ir.Right + 3, b.Y, Math.Max(0, b.Right - ir.Right - 5), b.Height);
                TextRenderer.DrawText(e.Graphics, text, e.CellStyle.Font ?? Font, tr,
                    selected ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor,
                    TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
            }
            e.Handled = true;
        }

        #endregion

        #region Layout

        /// <summary>Writes the grid's settings that the project sets and the RootTable's columns (key,
        /// caption, visibility, width, position, type) to the stream as XML. The stream stays open.</summary>
        public void SaveLayoutFile(Stream stream)
        {
            var root = new XElement("GridEXLayout", new XAttribute("Version", 1),
                new XAttribute("AllowEdit", allowEdit), new XAttribute("AllowAddNew", allowAddNew),
                new XAttribute("AllowDelete", allowDelete), new XAttribute("SelectionMode", selectionMode),
                new XAttribute("GridLines", gridLines), new XAttribute("AlternatingColors", alternatingColors),
                new XAttribute("RecordNavigator", recordNavigator));
            if (rootTable != null)
            {
                var table = new XElement("RootTable");
                foreach (var c in rootTable.Columns)
                    table.Add(new XElement("Column",
                        new XAttribute("Key", c.Key),
                        new XAttribute("Caption", c.Caption),
                        new XAttribute("Visible", c.Visible),
                        new XAttribute("Width", c.width),
                        new XAttribute("Position", c.position),
                        new XAttribute("DataType", c.DataType?.FullName ?? string.Empty)));
                root.Add(table);
            }
            new XDocument(root).Save(stream);
        }

        /// <summary>Reads a layout written by SaveLayoutFile: its settings, and its columns as the
        /// RootTable. Throws when the stream holds no such layout.</summary>
        public void LoadLayoutFile(Stream stream)
        {
            var root = XDocument.Load(stream).Root;
            var t = root?.Name == "GridEXLayout" ? root.Element("RootTable") : null;
            if (t == null) throw new InvalidDataException("The stream holds no grid layout.");
            allowEdit = ParseEnum((string)root.Attribute("AllowEdit"), allowEdit);
            allowAddNew = ParseEnum((string)root.Attribute("AllowAddNew"), allowAddNew);
            allowDelete = ParseEnum((string)root.Attribute("AllowDelete"), allowDelete);
            selectionMode = ParseEnum((string)root.Attribute("SelectionMode"), selectionMode);
            gridLines = ParseEnum((string)root.Attribute("GridLines"), gridLines);
            alternatingColors = (bool?)root.Attribute("AlternatingColors") ?? alternatingColors;
            recordNavigator = (bool?)root.Attribute("RecordNavigator") ?? recordNavigator;
            var table = new GridEXTable();
            foreach (var x in t.Elements("Column"))
            {
                string key = (string)x.Attribute("Key") ?? string.Empty;
                string type = (string)x.Attribute("DataType");
                var c = new GridEXColumn(key)
                {
                    Caption = (string)x.Attribute("Caption") ?? key,
                    Visible = (bool?)x.Attribute("Visible") ?? true,
                    width = (int?)x.Attribute("Width") ?? 100,
                    DataType = string.IsNullOrEmpty(type) ? null : Type.GetType(type, false),
                };
                table.Columns.Add(c);
                c.position = (int?)x.Attribute("Position") ?? c.position;
            }
            RootTable = table;
            ApplyLook();
        }

        private static T ParseEnum<T>(string text, T fallback) where T : struct =>
            Enum.TryParse(text, true, out T value) ? value : fallback;

        #endregion

        #region Look and behaviour

        public GridEXBuiltInTexts BuiltInTexts { get; }

        // Held only: nothing but GridProxy's properties dialog shows these.
        public GridEXFormatStyle RowFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle AlternatingRowFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle SelectedFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle HeaderFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle RowWithErrorsFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle GroupRowFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle TableHeaderFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle TotalRowFormatStyle { get; } = new GridEXFormatStyle();

        /// <summary>False makes the grid read-only.</summary>
        public InheritableBoolean AllowEdit { get { return allowEdit; } set { allowEdit = value; ApplyLook(); } }
        public InheritableBoolean AllowAddNew { get { return allowAddNew; } set { allowAddNew = value; ApplyLook(); } }
        public InheritableBoolean AllowDelete { get { return allowDelete; } set { allowDelete = value; ApplyLook(); } }
        public bool AlternatingColors { get { return alternatingColors; } set { alternatingColors = value; ApplyLook(); } }
        public GridLines GridLines { get { return gridLines; } set { gridLines = value; ApplyLook(); } }
        public SelectionMode SelectionMode { get { return selectionMode; } set { selectionMode = value; ApplyLook(); } }
        /// <summary>Shows "Record n of m" under the grid.</summary>
        public bool RecordNavigator { get { return recordNavigator; } set { recordNavigator = value; ApplyLook(); } }

        /// <summary>Named filters the user may pick; held, as the stand-in filters no rows.</summary>
        public System.Collections.Generic.List<GridEXStoredFilter> StoredFilters { get; } = new System.Collections.Generic.List<GridEXStoredFilter>();

        /// <summary>Nothing to drop: the stand-in filters no rows.</summary>
        public void RemoveFilters()
        {
        }

        // Held only: nothing but GridProxy's properties dialog sets these, and a DataGridView has no
        // grouping, card view, filter row, total row or themes.
        public Color GridLineColor { get; set; }
        /// <summary>
        /// Only held: the DataGridView inside keeps its fixed 3D border whatever this is set to,
        /// unlike GridEX, which draws the border style it is given.
        /// </summary>
        public BorderStyle BorderStyle { get; set; }
        public TabKeyBehavior TabKeyBehavior { get; set; }
        /// <summary>
        /// Only held: columns keep their own widths here, while GridEX with this set to true sizes
        /// its columns to fill the width of the control.
        /// </summary>
        public bool ColumnAutoResize { get; set; }
        /// <summary>
        /// Only held: the DataGridView inside never shows row headers, even for True, which in
        /// GridEX shows the row selector column.
        /// </summary>
        public InheritableBoolean RowHeaders { get; set; } = InheritableBoolean.Default;
        public ThemedArea ThemedAreas { get; set; } = ThemedArea.All;
        public GroupRowVisualStyle GroupRowVisualStyle { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public NewRowPosition NewRowPosition { get; set; }
        public bool EmptyRows { get; set; }
        public HideSelection HideSelection { get; set; }
        public FocusStyle FocusStyle { get; set; } = FocusStyle.Solid;
        public GridLineStyle GridLineStyle { get; set; }
        /// <summary>
        /// Only held: records always show as a table here; GridEX shows them as cards for CardView
        /// and SingleCard.
        /// </summary>
        public View View { get; set; }
        /// <summary>
        /// Only held: no filter row is shown here, while GridEX with Automatic shows a filter row
        /// that filters the records as the user types.
        /// </summary>
        public FilterMode FilterMode { get; set; }
        public EnterKeyBehavior EnterKeyBehavior { get; set; }
        public InheritableBoolean HideColumnsWhenGrouped { get; set; } = InheritableBoolean.Default;
        public bool ExpandableCards { get; set; } = true;
        public bool CardBorders { get; set; } = true;
        public bool CardHeaders { get; set; } = true;
        public bool ShowEmptyFields { get; set; } = true;
        public int CardWidth { get; set; } = 200;
        public int CardSpacing { get; set; } = 10;
        /// <summary>
        /// Only held: no group-by box appears here, unlike GridEX, which by default shows a box
        /// above the headers where a column header is dragged to group by it.
        /// </summary>
        public bool GroupByBoxVisible { get; set; } = true;
        public InheritableBoolean ExpandableGroups { get; set; } = InheritableBoolean.Default;
        public GroupMode GroupMode { get; set; }
        public GroupTotals GroupTotals { get; set; }
        public int GroupIndent { get; set; } = 20;
        /// <summary>
        /// Only held: no total row is drawn here, so no column aggregate such as Sum is shown, as
        /// GridEX would show it in its total row.
        /// </summary>
        public InheritableBoolean TotalRow { get; set; } = InheritableBoolean.Default;

        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            base.OnContextMenuStripChanged(e);
            if (grid != null) grid.ContextMenuStrip = ContextMenuStrip;
        }

        /// <summary>Passes the settings the project sets on to the DataGridView.</summary>
        private void ApplyLook()
        {
            grid.ReadOnly = allowEdit == InheritableBoolean.False;
            grid.AllowUserToAddRows = allowAddNew == InheritableBoolean.True;
            grid.AllowUserToDeleteRows = allowDelete == InheritableBoolean.True;
            grid.MultiSelect = selectionMode == SelectionMode.MultipleSelection;
            grid.CellBorderStyle =
                gridLines == GridLines.None ? DataGridViewCellBorderStyle.None :
                gridLines == GridLines.Horizontal ? DataGridViewCellBorderStyle.SingleHorizontal :
                gridLines == GridLines.Vertical ? DataGridViewCellBorderStyle.SingleVertical :
                DataGridViewCellBorderStyle.Single;

            var alternate = new DataGridViewCellStyle();
            if (alternatingColors)
            {
                alternate.BackColor = Color.FromArgb(240, 240, 240);
            }
            grid.AlternatingRowsDefaultCellStyle = alternate;

            navigator.Visible = recordNavigator;
            UpdateNavigator();
        }

        private void UpdateNavigator()
        {
            if (!recordNavigator) return;
            // Only a text label is shown, for example "Record 3 of 10" when the third of ten
            // records is current, whereas GridEX's record navigator also has buttons to move
            // between records.
            navigator.Text = string.Format(CultureInfo.CurrentCulture, "{0} {1} {2} {3}",
                BuiltInTexts[GridEXBuiltInText.RecordNavigatorText], Row + 1,
                BuiltInTexts[GridEXBuiltInText.RecordNavigatorOf], RowCount);
        }

        #endregion
    }
}
