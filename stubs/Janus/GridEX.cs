// Stand-in for Janus GridEX written for this project: the GridEX control, drawn by a WinForms
// DataGridView that it holds. Binding, RootTable columns, current row and column, FormattingRow
// with cell images, built-in texts and an XML layout are real; the look-and-behaviour properties
// are held, and applied where a DataGridView has the same thing.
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
    public class GridEX : ContainerControl, ISupportInitialize
    {
        private readonly DataGridView grid;
        private readonly Label navigator;
        private GridEXTable rootTable;
        private object dataSource;
        private string dataMember = string.Empty;
        private bool initializing;
        private bool syncing;          // the stand-in itself is moving or sizing the DataGridView's columns
        private bool raisingFormatting;
        private int rowGeneration;     // bumped when cached rows (and what FormattingRow set on them) go stale

        private InheritableBoolean allowEdit = InheritableBoolean.True;
        private InheritableBoolean allowAddNew = InheritableBoolean.False;
        private InheritableBoolean allowDelete = InheritableBoolean.False;
        private bool alternatingColors;
        private Color gridLineColor = Color.Empty;
        private GridLines gridLines;
        private BorderStyle borderStyle;
        private SelectionMode selectionMode;
        private TabKeyBehavior tabKeyBehavior;
        private bool recordNavigator;
        private bool columnAutoResize;
        private InheritableBoolean rowHeaders = InheritableBoolean.Default;

        public GridEX()
        {
            BuiltInTexts = new GridEXBuiltInTexts();
            BuiltInTexts.Changed += (s, e) => UpdateNavigator();
            foreach (var style in new[] { RowFormatStyle, AlternatingRowFormatStyle, SelectedFormatStyle, HeaderFormatStyle })
                style.Changed += (s, e) => ApplyLook();

            grid = new DataGridView
            {
                Dock = DockStyle.Fill,
                AutoGenerateColumns = false,
                AllowUserToOrderColumns = true,
                AllowUserToResizeRows = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            };
            navigator = new Label { Dock = DockStyle.Bottom, Visible = false, TextAlign = ContentAlignment.MiddleLeft };
            Controls.Add(grid);
            Controls.Add(navigator);

            grid.CellFormatting += OnGridCellFormatting;
            grid.CellPainting += OnGridCellPainting;
            grid.CellValueChanged += (s, e) => { if (e.RowIndex >= 0 && e.RowIndex < grid.Rows.Count) grid.Rows[e.RowIndex].Tag = null; };
            grid.DataBindingComplete += (s, e) => { rowGeneration++; UpdateNavigator(); };
            grid.DataError += (s, e) => { };
            grid.ColumnWidthChanged += (s, e) => { if (!syncing && e.Column.Tag is GridEXColumn c) c.width = e.Column.Width; };
            grid.ColumnDisplayIndexChanged += OnGridColumnDisplayIndexChanged;
            grid.CurrentCellChanged += (s, e) => { UpdateNavigator(); CurrentCellChanged?.Invoke(this, EventArgs.Empty); };
            grid.SelectionChanged += (s, e) => SelectionChanged?.Invoke(this, EventArgs.Empty);
            grid.Click += (s, e) => OnClick(e);
            grid.DoubleClick += (s, e) => OnDoubleClick(e);
            grid.KeyDown += (s, e) => OnKeyDown(e);
            grid.MouseDown += (s, e) => OnMouseDown(e);

            BackColor = SystemColors.Window;
            ApplyLook();
        }

        /// <summary>Raised once for each row before it is first drawn: set cell images and styles here.</summary>
        public event RowLoadEventHandler FormattingRow;

        public event EventHandler CurrentCellChanged;

        public event EventHandler SelectionChanged;

        #region Binding and structure

        [DefaultValue(null), AttributeProvider(typeof(IListSource))]
        public object DataSource
        {
            get { return dataSource; }
            set { SetDataBinding(value, dataMember); }
        }

        [DefaultValue("")]
        public string DataMember
        {
            get { return dataMember; }
            set { SetDataBinding(dataSource, value); }
        }

        /// <summary>Binds the grid to a list (DataTable, DataSet and member, IList...). With no RootTable
        /// yet, the columns are made from the list's fields.</summary>
        public void SetDataBinding(object dataSource, string dataMember)
        {
            this.dataSource = dataSource;
            this.dataMember = dataMember ?? string.Empty;
            if (initializing) return;
            if (rootTable == null && dataSource != null) RetrieveStructure();
            else Bind();
        }

        /// <summary>Makes a new RootTable with one column for each field of the bound list.</summary>
        public void RetrieveStructure()
        {
            var table = new GridEXTable { Key = dataMember };
            if (dataSource != null)
            {
                var manager = (CurrencyManager)new BindingContext()[dataSource, dataMember];
                foreach (PropertyDescriptor p in manager.GetItemProperties())
                {
                    var type = Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType;
                    if (type != typeof(string) && typeof(IEnumerable).IsAssignableFrom(type)) continue; // child lists, byte arrays
                    table.Columns.Add(new GridEXColumn(p.Name, p.Name) { Caption = p.DisplayName, DataType = type });
                }
            }
            RootTable = table;
        }

        /// <summary>Reads the bound list again, keeping the current row where it can.</summary>
        public void Refetch()
        {
            int row = Row;
            var column = CurrentColumn;
            Bind();
            if (row >= 0 && RowCount > 0) Row = Math.Min(row, RowCount - 1);
            if (column != null) CurrentColumn = column;
        }

        public override void Refresh()
        {
            rowGeneration++;
            base.Refresh();
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public GridEXTable RootTable
        {
            get { return rootTable; }
            set
            {
                if (rootTable != null) rootTable.GridEX = null;
                rootTable = value;
                if (value != null) value.GridEX = this;
                BuildColumns();
                ApplyLook();
            }
        }

        private void Bind()
        {
            if (initializing) return;
            grid.DataSource = null;
            grid.DataMember = dataMember;
            if (dataSource != null) grid.DataSource = dataSource;
            rowGeneration++;
            UpdateNavigator();
        }

        /// <summary>Builds the DataGridView's columns from RootTable, in the order of their Position,
        /// and binds them again, keeping the current row and column where it can.</summary>
        internal void BuildColumns()
        {
            int row = Row;
            string current = CurrentColumn?.Key;
            grid.DataSource = null;
            syncing = true;
            try
            {
                grid.Columns.Clear();
                if (rootTable != null)
                {
                    foreach (var c in rootTable.Columns.OrderBy(c => c.position).ThenBy(c => c.Index))
                    {
                        DataGridViewColumn dc = c.DataType == typeof(bool)
                            ? (DataGridViewColumn)new DataGridViewCheckBoxColumn()
                            : new DataGridViewTextBoxColumn();
                        dc.Name = c.Key;
                        dc.DataPropertyName = c.DataMember;
                        dc.SortMode = DataGridViewColumnSortMode.Automatic;
                        dc.Tag = c;
                        grid.Columns.Add(dc);
                        ApplyColumn(c);
                    }
                }
            }
            finally { syncing = false; }
            Bind();
            if (row >= 0 && RowCount > 0) Row = Math.Min(row, RowCount - 1);
            if (current != null) CurrentColumn = rootTable?.Columns[current];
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
                if (c.Width > 0) dc.Width = c.Width;
                var style = new DataGridViewCellStyle { Format = c.FormatString, Alignment = ToAlignment(c.TextAlignment) };
                if (c.HasCellStyle) c.CellStyle.ApplyTo(style);
                dc.DefaultCellStyle = style;
                if (c.EditType == EditType.NoEdit) dc.ReadOnly = true;
                else if (dc.ReadOnly)
                    try { dc.ReadOnly = false; } catch (InvalidOperationException) { } // bound to a read-only field
            }
            finally { syncing = was; }
        }

        private void OnGridColumnDisplayIndexChanged(object sender, DataGridViewColumnEventArgs e)
        {
            if (syncing) return;
            foreach (DataGridViewColumn dc in grid.Columns)
                if (dc.Tag is GridEXColumn c) c.position = dc.DisplayIndex;
        }

        public void BeginInit() { initializing = true; }

        public void EndInit()
        {
            initializing = false;
            SetDataBinding(dataSource, dataMember);
        }

        #endregion

        #region Rows and current position

        /// <summary>Index of the current row, or -1; setting it moves the current row.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Row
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
        [Browsable(false)]
        public int RowCount => grid.Rows.Count - (grid.NewRowIndex >= 0 ? 1 : 0);

        [Browsable(false)]
        public GridEXRow CurrentRow => GetRow();

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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

        public GridEXRow GetRow() => GetRow(Row);

        public GridEXRow GetRow(int rowIndex)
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

        internal object GetCellValue(int rowIndex, GridEXColumn column, bool formatted)
        {
            var dc = GridColumn(column);
            if (dc == null || rowIndex < 0 || rowIndex >= grid.Rows.Count) return null;
            var cell = grid.Rows[rowIndex].Cells[dc.Index];
            return formatted ? cell.FormattedValue : cell.Value;
        }

        internal void SetCellValue(int rowIndex, GridEXColumn column, object value)
        {
            var dc = GridColumn(column);
            if (dc != null && rowIndex >= 0 && rowIndex < grid.Rows.Count) grid.Rows[rowIndex].Cells[dc.Index].Value = value;
        }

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
            try { OnFormattingRow(new RowLoadEventArgs(gr)); }
            finally { raisingFormatting = false; }
            return gr;
        }

        protected virtual void OnFormattingRow(RowLoadEventArgs e) => FormattingRow?.Invoke(this, e);

        private void OnGridCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            var gr = FormattedRow(e.RowIndex);
            if (gr == null) return;
            if (gr.HasRowStyle) gr.RowStyle.ApplyTo(e.CellStyle);
            var cell = gr.FindCell(grid.Columns[e.ColumnIndex].Tag as GridEXColumn);
            if (cell != null && cell.HasFormatStyle) cell.FormatStyle.ApplyTo(e.CellStyle);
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

        /// <summary>Writes the grid's settings that the DataGridView applies and the RootTable's columns
        /// (key, caption, field, visibility, width, position, format...) to the stream as XML. The
        /// stream stays open.</summary>
        public void SaveLayoutFile(Stream stream)
        {
            var root = new XElement("GridEXLayout", new XAttribute("Version", 1),
                new XAttribute("AllowEdit", allowEdit), new XAttribute("AllowAddNew", allowAddNew),
                new XAttribute("AllowDelete", allowDelete), new XAttribute("SelectionMode", selectionMode),
                new XAttribute("GridLines", gridLines), new XAttribute("AlternatingColors", alternatingColors),
                new XAttribute("RecordNavigator", recordNavigator));
            if (rootTable != null)
            {
                var table = new XElement("RootTable",
                    new XAttribute("Key", rootTable.Key ?? string.Empty),
                    new XAttribute("HeaderLines", rootTable.HeaderLines));
                foreach (var c in rootTable.Columns)
                    table.Add(new XElement("Column",
                        new XAttribute("Key", c.Key ?? string.Empty),
                        new XAttribute("Caption", c.Caption),
                        new XAttribute("DataMember", c.DataMember),
                        new XAttribute("Visible", c.Visible),
                        new XAttribute("Width", c.Width),
                        new XAttribute("Position", c.Position),
                        new XAttribute("FormatString", c.FormatString),
                        new XAttribute("TextAlignment", c.TextAlignment),
                        new XAttribute("EditType", c.EditType),
                        new XAttribute("AggregateFunction", c.AggregateFunction),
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
            var table = new GridEXTable { Key = (string)t.Attribute("Key") ?? string.Empty };
            table.HeaderLines = (int?)t.Attribute("HeaderLines") ?? 1;
            var positions = new System.Collections.Generic.Dictionary<GridEXColumn, int>();
            foreach (var x in t.Elements("Column"))
            {
                string key = (string)x.Attribute("Key") ?? string.Empty;
                var c = new GridEXColumn(key, (string)x.Attribute("DataMember") ?? key)
                {
                    Caption = (string)x.Attribute("Caption") ?? key,
                    Visible = (bool?)x.Attribute("Visible") ?? true,
                    Width = (int?)x.Attribute("Width") ?? 100,
                    FormatString = (string)x.Attribute("FormatString") ?? string.Empty,
                    TextAlignment = ParseEnum((string)x.Attribute("TextAlignment"), TextAlignment.Empty),
                    EditType = ParseEnum((string)x.Attribute("EditType"), EditType.TextBox),
                    AggregateFunction = ParseEnum((string)x.Attribute("AggregateFunction"), AggregateFunction.None),
                };
                string type = (string)x.Attribute("DataType");
                if (!string.IsNullOrEmpty(type)) c.DataType = Type.GetType(type, false);
                table.Columns.Add(c);
                positions[c] = (int?)x.Attribute("Position") ?? c.position;
            }
            foreach (var p in positions) p.Key.position = p.Value;
            table.NormalisePositions();
            RootTable = table;
        }

        private static T ParseEnum<T>(string text, T fallback) where T : struct =>
            Enum.TryParse(text, true, out T value) ? value : fallback;

        #endregion

        #region Look and behaviour

        [Browsable(false)]
        public GridEXBuiltInTexts BuiltInTexts { get; }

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
        public Color GridLineColor { get { return gridLineColor; } set { gridLineColor = value; ApplyLook(); } }
        public GridLines GridLines { get { return gridLines; } set { gridLines = value; ApplyLook(); } }
        public BorderStyle BorderStyle { get { return borderStyle; } set { borderStyle = value; ApplyLook(); } }
        public SelectionMode SelectionMode { get { return selectionMode; } set { selectionMode = value; ApplyLook(); } }
        public TabKeyBehavior TabKeyBehavior { get { return tabKeyBehavior; } set { tabKeyBehavior = value; ApplyLook(); } }
        /// <summary>Shows "Record n of m" under the grid.</summary>
        public bool RecordNavigator { get { return recordNavigator; } set { recordNavigator = value; ApplyLook(); } }
        /// <summary>True fits the columns to the grid's width.</summary>
        public bool ColumnAutoResize { get { return columnAutoResize; } set { columnAutoResize = value; ApplyLook(); } }
        public InheritableBoolean RowHeaders { get { return rowHeaders; } set { rowHeaders = value; ApplyLook(); } }

        /// <summary>Named filters the user may pick; held, as the stand-in filters no rows.</summary>
        [Browsable(false)]
        public System.Collections.Generic.List<GridEXStoredFilter> StoredFilters { get; } = new System.Collections.Generic.List<GridEXStoredFilter>();

        /// <summary>Drops the filter condition of the RootTable.</summary>
        public void RemoveFilters()
        {
            if (rootTable != null) rootTable.FilterCondition = null;
        }

        // Held only: a DataGridView has no grouping, card view, filter row, total row or themes.
        public ThemedArea ThemedAreas { get; set; } = ThemedArea.All;
        public GroupRowVisualStyle GroupRowVisualStyle { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public NewRowPosition NewRowPosition { get; set; }
        public bool EmptyRows { get; set; }
        public HideSelection HideSelection { get; set; }
        public FocusStyle FocusStyle { get; set; } = FocusStyle.Solid;
        public GridLineStyle GridLineStyle { get; set; }
        public View View { get; set; }
        public FilterMode FilterMode { get; set; }
        public EnterKeyBehavior EnterKeyBehavior { get; set; }
        public InheritableBoolean HideColumnsWhenGrouped { get; set; } = InheritableBoolean.Default;
        public bool ExpandableCards { get; set; } = true;
        public bool CardBorders { get; set; } = true;
        public bool CardHeaders { get; set; } = true;
        public bool ShowEmptyFields { get; set; } = true;
        public int CardWidth { get; set; } = 200;
        public int CardSpacing { get; set; } = 10;
        public bool GroupByBoxVisible { get; set; } = true;
        public InheritableBoolean ExpandableGroups { get; set; } = InheritableBoolean.Default;
        public GroupMode GroupMode { get; set; }
        public GroupTotals GroupTotals { get; set; }
        public int GroupIndent { get; set; } = 20;
        public InheritableBoolean TotalRow { get; set; } = InheritableBoolean.Default;

        protected override void OnBackColorChanged(EventArgs e) { base.OnBackColorChanged(e); ApplyLook(); }

        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); ApplyLook(); }

        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            base.OnContextMenuStripChanged(e);
            if (grid != null) grid.ContextMenuStrip = ContextMenuStrip;
        }

        /// <summary>Passes the held settings on to the DataGridView.</summary>
        internal void ApplyLook()
        {
            if (grid == null) return;
            grid.ReadOnly = allowEdit == InheritableBoolean.False;
            grid.AllowUserToAddRows = allowAddNew == InheritableBoolean.True;
            grid.AllowUserToDeleteRows = allowDelete == InheritableBoolean.True;
            grid.MultiSelect = selectionMode == SelectionMode.MultipleSelection;
            grid.StandardTab = tabKeyBehavior == TabKeyBehavior.ControlNavigation;
            grid.AutoSizeColumnsMode = columnAutoResize ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            grid.RowHeadersVisible = rowHeaders == InheritableBoolean.True;
            grid.GridColor = gridLineColor.IsEmpty ? SystemColors.ControlDark : gridLineColor;
            grid.BackgroundColor = BackColor;
            grid.CellBorderStyle =
                gridLines == GridLines.None ? DataGridViewCellBorderStyle.None :
                gridLines == GridLines.Horizontal ? DataGridViewCellBorderStyle.SingleHorizontal :
                gridLines == GridLines.Vertical ? DataGridViewCellBorderStyle.SingleVertical :
                DataGridViewCellBorderStyle.Single;
            grid.BorderStyle =
                borderStyle == BorderStyle.None ? System.Windows.Forms.BorderStyle.None :
                borderStyle == BorderStyle.Flat ? System.Windows.Forms.BorderStyle.FixedSingle :
                System.Windows.Forms.BorderStyle.Fixed3D;

            var cells = new DataGridViewCellStyle
            {
                BackColor = SystemColors.Window, ForeColor = SystemColors.ControlText,
                SelectionBackColor = SystemColors.Highlight, SelectionForeColor = SystemColors.HighlightText,
                Font = Font, Alignment = DataGridViewContentAlignment.MiddleLeft, WrapMode = DataGridViewTriState.False,
            };
            RowFormatStyle.ApplyTo(cells);
            SelectedFormatStyle.ApplyTo(cells, true);
            grid.DefaultCellStyle = cells;

            var alternate = new DataGridViewCellStyle();
            if (alternatingColors)
            {
                alternate.BackColor = Color.FromArgb(240, 240, 240);
                AlternatingRowFormatStyle.ApplyTo(alternate);
            }
            grid.AlternatingRowsDefaultCellStyle = alternate;

            int lines = Math.Max(1, rootTable?.HeaderLines ?? 1);
            var headers = new DataGridViewCellStyle
            {
                BackColor = SystemColors.Control, ForeColor = SystemColors.ControlText,
                SelectionBackColor = SystemColors.Highlight, SelectionForeColor = SystemColors.HighlightText,
                Font = Font, Alignment = DataGridViewContentAlignment.MiddleLeft,
                WrapMode = lines > 1 ? DataGridViewTriState.True : DataGridViewTriState.False,
            };
            HeaderFormatStyle.ApplyTo(headers);
            grid.EnableHeadersVisualStyles = HeaderFormatStyle.BackColor.IsEmpty;
            grid.ColumnHeadersDefaultCellStyle = headers;
            grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            grid.ColumnHeadersHeight = lines * (Font.Height + 2) + 6;

            navigator.Height = Font.Height + 6;
            navigator.Visible = recordNavigator;
            UpdateNavigator();
        }

        private void UpdateNavigator()
        {
            if (navigator == null || !recordNavigator) return;
            navigator.Text = string.Format(CultureInfo.CurrentCulture, "{0} {1} {2} {3}",
                BuiltInTexts[GridEXBuiltInText.RecordNavigatorText], Row + 1,
                BuiltInTexts[GridEXBuiltInText.RecordNavigatorOf], RowCount);
        }

        internal static DataGridViewContentAlignment ToAlignment(TextAlignment alignment) =>
            alignment == TextAlignment.Near ? DataGridViewContentAlignment.MiddleLeft :
            alignment == TextAlignment.Center ? DataGridViewContentAlignment.MiddleCenter :
            alignment == TextAlignment.Far ? DataGridViewContentAlignment.MiddleRight :
            DataGridViewContentAlignment.NotSet;

        #endregion
    }
}
