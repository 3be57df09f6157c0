// Stand-in for ComponentOne C1FlexGrid (C1.Win.C1FlexGrid): a grid over a virtual-mode DataGridView. Row 0 is
// the fixed header row (Rows.Fixed = 1; its cells are the column captions). Bound to a C1ExpressTable
// (DataSource) the data rows are that table's default view and the selection moves the table's current row;
// unbound, the grid keeps the cell values itself (Rows.Add, AddItem, Rows.Count).
//
// ColumnInfo (designer string or .resx value); entries separated by TAB:
//     [count,fixedCols,0,0,0,rowHeight,]Columns:0{Field:value;...}<TAB>1{...}<TAB>...
//   The leading numbers are optional; only the first (column count) is used: the grid has
//   max(count, highest index + 1) columns. No row-header column is shown: column 0 is a data column.
//   Fields (others are ignored): Name:"ID" (key for Cols(key)/Rows(r)(key); in a bound grid the table field
//   shown), Caption:"Time" (header text, default the Name), Width:120, Visible:False, AllowEditing:False,
//   DataType:System.DateTime, Style:"TextAlign:LeftCenter;" and StyleFixed:"..." (cell / header style, same
//   attributes as StyleInfo). Strings are in double quotes and may hold ';'; numbers, booleans, types are bare.
//   Bound grid: the ColumnInfo columns in their order, each showing the table field of its Name, then the
//   table's other fields, hidden (shown only when ColumnInfo names no column).
//   Example: 2,0,0,0,0,90,Columns:0{Width:110;Name:"Time";Caption:"Time";}<TAB>1{Name:"Message";}<TAB>
// StyleInfo; entries separated by TAB:
//     Normal{Font:Tahoma, 8.25pt;BackColor:Window;}<TAB>alert{BackColor:255, 255, 192;ForeColor:Black;}<TAB>...
//   Style names are case-insensitive; attributes BackColor/ForeColor (ColorConverter text: Red, Window,
//   "R, G, B", #RRGGBB), Font (FontConverter text: "Tahoma, 8.25pt, style=Bold"), TextAlign (LeftCenter,
//   CenterCenter, RightTop, ...); others are ignored. Values are bare, up to the next ';'.
//   Normal applies to every cell, Fixed to the header row, Highlight to the selected row.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using C1.Data.Express;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { FixedSingle, None }
}

namespace C1.Win.C1FlexGrid
{
    public enum AllowDraggingEnum { Columns, None }
    public enum AllowSortingEnum { SingleColumn, None }
    public enum SelectionModeEnum { Default, Row }
    public enum FocusRectEnum { Light, None }
    public enum HighLightEnum { Always, Never }
    public enum VisualStyle { Custom, Office2007Blue, Office2007Black, Office2007Silver }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
    }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);

    public class CellStyle
    {
        internal CellStyle(string name) { Name = name; }
        public string Name { get; }
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public Font Font { get; set; }
        internal DataGridViewContentAlignment? Align;

        internal static CellStyle Parse(string name, Dictionary<string, string> f)
        {
            var s = new CellStyle(name);
            var colors = new ColorConverter();
            if (f.TryGetValue("BackColor", out string v)) s.BackColor = (Color)colors.ConvertFromInvariantString(v);
            if (f.TryGetValue("ForeColor", out v)) s.ForeColor = (Color)colors.ConvertFromInvariantString(v);
            if (f.TryGetValue("Font", out v)) s.Font = (Font)new FontConverter().ConvertFromInvariantString(v);
            if (f.TryGetValue("TextAlign", out v)) s.Align = Alignment(v);
            return s;
        }

        // C1's "LeftCenter" (horizontal, vertical) as DataGridView's MiddleLeft (vertical, horizontal).
        static DataGridViewContentAlignment Alignment(string a)
        {
            string h = new[] { "Left", "Center", "Right" }.FirstOrDefault(a.StartsWith) ?? "Left";
            string v = a.Substring(a.StartsWith("General") ? 7 : h.Length);
            v = v == "Top" ? "Top" : v == "Bottom" ? "Bottom" : "Middle";
            return (DataGridViewContentAlignment)Enum.Parse(typeof(DataGridViewContentAlignment), v + h);
        }

        internal void ApplyTo(DataGridViewCellStyle s)
        {
            if (!BackColor.IsEmpty) s.BackColor = BackColor;
            if (!ForeColor.IsEmpty) s.ForeColor = ForeColor;
            if (Font != null) s.Font = Font;
            if (Align != null) s.Alignment = Align.Value;
        }
    }

    public class CellStyleCollection
    {
        readonly Dictionary<string, CellStyle> map = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        public CellStyle this[string name] => map.TryGetValue(name, out CellStyle s) ? s : null;
        internal void Set(CellStyle s) => map[s.Name] = s;
    }

    public class Column
    {
        internal readonly DataGridViewTextBoxColumn dc = new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable };
        internal C1FlexGrid Grid;
        IDictionary map;

        internal Column(string name) { Name = name; Caption = name; }
        public string Name { get; }
        public string Caption { get => dc.HeaderText; set => dc.HeaderText = value; }
        public int Width { get => dc.Width; set => dc.Width = value; }
        public bool Visible { get => dc.Visible; set { dc.Visible = value; Grid?.Extend(); } }
        public bool AllowEditing { get => !dc.ReadOnly; set => dc.ReadOnly = !value; }
        public Type DataType { get; set; }
        // Stored value -> displayed text.
        public IDictionary DataMap { get => map; set { map = value; Grid?.Repaint(); } }
    }

    public class ColumnCollection
    {
        readonly C1FlexGrid g;
        internal readonly List<Column> List = new List<Column>();
        internal ColumnCollection(C1FlexGrid grid) { g = grid; }
        public int Count => List.Count;
        public Column this[int index] => List[index];
        public Column this[string name] => List[IndexOf(name)];

        internal int IndexOf(string name)
        {
            int i = List.FindIndex(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
            if (i < 0) throw new ArgumentException("The grid '" + g.Name + "' has no column '" + name + "'.");
            return i;
        }

        internal void Add(Column c) { c.Grid = g; List.Add(c); g.Dgv.Columns.Add(c.dc); }
        internal void Clear() { List.Clear(); g.Dgv.Columns.Clear(); }
    }

    public class Row
    {
        readonly C1FlexGrid g;
        readonly bool header;
        readonly DataRow data;
        object[] values;
        CellStyle style;

        internal Row(C1FlexGrid grid, object[] cells, DataRow bound, bool isHeader) { g = grid; values = cells; data = bound; header = isHeader; }

        public object this[int col]
        {
            get
            {
                if (header) return g.Cols[col].Caption;
                if (data != null) return g.Field(col) is string f ? data[f] : null;
                return col < values.Length ? values[col] : null;
            }
            set
            {
                if (header) g.Cols[col].Caption = Convert.ToString(value);
                else if (data != null) data[g.Field(col) ?? g.Cols[col].Name] = value ?? DBNull.Value;
                else
                {
                    if (col >= values.Length) Array.Resize(ref values, Math.Max(col + 1, g.Cols.Count));
                    values[col] = value;
                }
                g.Repaint();
            }
        }

        public object this[string name] { get => this[g.Cols.IndexOf(name)]; set => this[g.Cols.IndexOf(name)] = value; }

        public CellStyle Style
        {
            get => data != null ? (g.BoundStyles.TryGetValue(data, out CellStyle s) ? s : null) : style;
            set
            {
                // Set from a worker thread (e.g. a work queue's state event): applied on the grid's thread.
                if (g.InvokeRequired) { g.BeginInvoke((Action)(() => Style = value)); return; }
                if (data != null) g.BoundStyles[data] = value; else style = value;
                g.Repaint();
            }
        }
    }

    public class RowCollection
    {
        readonly C1FlexGrid g;
        internal readonly List<Row> List = new List<Row>();
        int fixedRows = 1;
        internal RowCollection(C1FlexGrid grid) { g = grid; }

        public int Fixed { get => fixedRows; set { fixedRows = value; g.Sync(); } }
        public int DefaultSize { get => g.Dgv.RowTemplate.Height; set => g.Dgv.RowTemplate.Height = value; }

        // Fixed rows included. Setting it adds empty rows or drops rows from the end (unbound grid only).
        public int Count
        {
            get => fixedRows + (g.View != null ? g.View.Count : List.Count);
            set
            {
                if (g.View != null) return;
                int n = Math.Max(0, value - fixedRows);
                if (List.Count > n) List.RemoveRange(n, List.Count - n);
                while (List.Count < n) List.Add(NewRow());
                g.Sync();
            }
        }

        public Row this[int index]
        {
            get
            {
                if (index < 0 || index >= Count) throw new IndexOutOfRangeException("Row " + index + " is out of range.");
                // Every fixed row here is the same header row. Reading any of its cells returns
                // that column's caption, and writing one sets the caption. So with Rows.Fixed
                // above 1, all fixed rows show and change the captions, and only one header
                // appears on screen. In C1FlexGrid, each fixed row holds its own cell values.
                if (index < fixedRows) return new Row(g, null, null, true);
                return g.View != null ? new Row(g, null, g.View[index - fixedRows].Row, false) : List[index - fixedRows];
            }
        }

        public Row Add()
        {
            var r = NewRow();
            List.Add(r);
            g.Sync();
            return r;
        }

        public void Remove(int index)
        {
            List.RemoveAt(index - fixedRows);
            g.Sync();
        }

        Row NewRow() => new Row(g, new object[g.Cols.Count], null, false);
    }

    public class C1FlexGrid : UserControl, ISupportInitialize
    {
        internal readonly DataGridView Dgv = new DataGridView
        {
            Dock = DockStyle.Fill, VirtualMode = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
            AllowUserToResizeRows = false, RowHeadersVisible = false, MultiSelect = false, AllowUserToOrderColumns = true
        };
        internal DataView View;
        internal readonly Dictionary<DataRow, CellStyle> BoundStyles = new Dictionary<DataRow, CellStyle>();
        C1ExpressTable table;
        object dataSource;
        int row = -1, col = -1, dataRowAt = -1;
        bool syncing, redraw = true, extendLastCol;
        string columnInfo, styleInfo;
        HighLightEnum highLight;
        VisualStyle visualStyle;
        SelectionModeEnum selectionMode;
        AllowDraggingEnum allowDragging;

        public C1FlexGrid()
        {
            Rows = new RowCollection(this);
            Cols = new ColumnCollection(this);
            Styles = new CellStyleCollection();
            foreach (var n in new[] { "Normal", "Fixed", "Highlight" }) Styles.Set(new CellStyle(n));
            Controls.Add(Dgv);
            Dgv.CellValueNeeded += (s, e) => e.Value = e.RowIndex + Rows.Fixed < Rows.Count ? Rows[e.RowIndex + Rows.Fixed][e.ColumnIndex] : null;
            Dgv.CellValuePushed += OnPushed;
            Dgv.CellFormatting += OnFormatting;
            Dgv.CurrentCellChanged += (s, e) => { if (!syncing) FollowCurrentCell(); };
            Dgv.DoubleClick += (s, e) => OnDoubleClick(e);
            Dgv.MouseDoubleClick += (s, e) => OnMouseDoubleClick(e);
        }

        public RowCollection Rows { get; }
        public ColumnCollection Cols { get; }
        public CellStyleCollection Styles { get; }
        public event EventHandler RowColChange;
        public event RowColEventHandler AfterEdit;

        public bool AllowEditing { get => !Dgv.ReadOnly; set => Dgv.ReadOnly = !value; }
        public AllowDraggingEnum AllowDragging { get => allowDragging; set { allowDragging = value; Dgv.AllowUserToOrderColumns = value != AllowDraggingEnum.None; } }
        // Columns never sort (the rows are the data source's or the code's order); the setting is kept.
        public AllowSortingEnum AllowSorting { get; set; }
        /// <summary>
        /// FocusRect is only stored in this stub and does not change how the current cell is drawn.
        /// In C1FlexGrid, it selects the kind of focus rectangle drawn around the current cell.
        /// </summary>
        public FocusRectEnum FocusRect { get; set; }
        public VisualStyle VisualStyle { get => visualStyle; set { visualStyle = value; ApplyStyles(); } }
        public HighLightEnum HighLight { get => highLight; set { highLight = value; ApplyStyles(); } }

        public new Util.BaseControls.BorderStyleEnum BorderStyle
        {
            get => Dgv.BorderStyle == System.Windows.Forms.BorderStyle.None ? Util.BaseControls.BorderStyleEnum.None : Util.BaseControls.BorderStyleEnum.FixedSingle;
            set => Dgv.BorderStyle = value == Util.BaseControls.BorderStyleEnum.None ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle;
        }

        public SelectionModeEnum SelectionMode
        {
            get => selectionMode;
            set { selectionMode = value; Dgv.SelectionMode = value == SelectionModeEnum.Row ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.CellSelect; }
        }

        /// <summary>
        /// Redraw = false only skips the stub's own Invalidate calls. The DataGridView still paints
        /// itself when it scrolls, resizes or changes its row count. In C1FlexGrid, Redraw = false
        /// suspends the grid's painting until it is set back to true.
        /// </summary>
        public bool Redraw { get => redraw; set { redraw = value; Repaint(); } }
        public bool ExtendLastCol { get => extendLastCol; set { extendLastCol = value; Extend(); } }

        public int Row { get => row; set => Select(value, col); }
        public int Col { get => col; set => Select(row, value); }

        public string ColumnInfo
        {
            get => columnInfo;
            set
            {
                columnInfo = value;
                string s = value ?? "";
                int count = 0, k = s.IndexOf("Columns:", StringComparison.Ordinal);
                if (k >= 0) { int.TryParse(s.Substring(0, k).Split(',')[0], out count); s = s.Substring(k + 8); }
                var infos = new Dictionary<int, Dictionary<string, string>>();
                foreach (var e in Entries(s))
                    if (int.TryParse(e.Key, out int i)) infos[i] = Fields(e.Value);
                if (infos.Count > 0) count = Math.Max(count, infos.Keys.Max() + 1);
                Cols.Clear();
                for (int i = 0; i < count; i++)
                {
                    if (!infos.TryGetValue(i, out var f)) f = new Dictionary<string, string>();
                    var c = new Column(f.TryGetValue("Name", out string v) ? v : null);
                    if (f.TryGetValue("Caption", out v)) c.Caption = v;
                    if (f.TryGetValue("Width", out v) && int.Parse(v) > 0) c.Width = int.Parse(v);
                    if (f.TryGetValue("Visible", out v)) c.Visible = bool.Parse(v);
                    if (f.TryGetValue("AllowEditing", out v)) c.AllowEditing = bool.Parse(v);
                    if (f.TryGetValue("DataType", out v)) c.DataType = Type.GetType(v);
                    if (f.TryGetValue("Style", out v)) CellStyle.Parse("", Fields(v)).ApplyTo(c.dc.DefaultCellStyle);
                    if (f.TryGetValue("StyleFixed", out v)) CellStyle.Parse("", Fields(v)).ApplyTo(c.dc.HeaderCell.Style);
                    Cols.Add(c);
                }
                AddBoundColumns();
                Extend();
                Sync();
            }
        }

        public string StyleInfo
        {
            get => styleInfo;
            set
            {
                styleInfo = value;
                foreach (var e in Entries(value ?? "")) Styles.Set(CellStyle.Parse(e.Key, Fields(e.Value)));
                ApplyStyles();
            }
        }

        public object DataSource
        {
            get => dataSource;
            set
            {
                if (View != null) View.ListChanged -= OnListChanged;
                if (table != null) table.PositionChanged -= OnPosition;
                dataSource = value;
                table = value as C1ExpressTable;
                View = table?.DataTable.DefaultView;
                if (table != null) { View.ListChanged += OnListChanged; table.PositionChanged += OnPosition; }
                AddBoundColumns();
                Sync();
            }
        }

        public void BeginInit() { }
        public void EndInit() { }

        // Adds a row and fills its cells from the tab-separated text, from column 0 on.
        public void AddItem(string item)
        {
            var r = Rows.Add();
            var parts = item.Split('\t');
            for (int i = 0; i < parts.Length && i < Cols.Count; i++) r[i] = parts[i];
        }

        // First row from rowStart whose cell in col shows the value (whole text, or its start when not fullMatch).
        public int FindRow(object value, int rowStart, int col, bool caseSensitive, bool fullMatch, bool wrap)
        {
            // Called from a worker thread (a work queue's state event): looked up on the grid's thread.
            if (InvokeRequired) return (int)Invoke((Func<int>)(() => FindRow(value, rowStart, col, caseSensitive, fullMatch, wrap)));
            string s = Convert.ToString(value);
            var cmp = caseSensitive ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            Func<int, bool> match = i =>
            {
                string cell = Convert.ToString(Rows[i][col]);
                return fullMatch ? string.Equals(cell, s, cmp) : cell.StartsWith(s, cmp);
            };
            for (int i = Math.Max(rowStart, 0); i < Rows.Count; i++) if (match(i)) return i;
            if (wrap) for (int i = Rows.Fixed; i < rowStart && i < Rows.Count; i++) if (match(i)) return i;
            return -1;
        }

        // Fits each column (but a filling last one) to its header and cells: all rows of a grid of up to 100
        // rows, else the rows on screen and the last row (Mono's own auto-size reads every row).
        public void AutoSizeCols()
        {
            int first = Math.Max(Dgv.FirstDisplayedScrollingRowIndex, 0), shown = Dgv.DisplayedRowCount(true);
            var rows = Dgv.RowCount <= 100 ? Enumerable.Range(0, Dgv.RowCount)
                : Enumerable.Range(first, Math.Min(shown, Dgv.RowCount - first)).Concat(new[] { Dgv.RowCount - 1 });
            foreach (DataGridViewColumn c in Dgv.Columns)
                if (c.Visible && c.AutoSizeMode != DataGridViewAutoSizeColumnMode.Fill)
                {
                    int w = TextRenderer.MeasureText(c.HeaderText ?? "", Dgv.ColumnHeadersDefaultCellStyle.Font ?? Dgv.Font).Width;
                    foreach (int r in rows)
                    {
                        var font = Rows[r + Rows.Fixed].Style?.Font ?? c.InheritedStyle.Font ?? Dgv.Font;
                        w = Math.Max(w, TextRenderer.MeasureText(Convert.ToString(Dgv[c.Index, r].FormattedValue), font).Width);
                    }
                    c.Width = w + 8;
                }
        }

        public void AutoSizeRows() => Dgv.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells);

        internal string Field(int col)
        {
            string n = Cols[col].Name;
            return n != null && table.DataTable.Columns.Contains(n) ? n : null;
        }

        internal void Repaint() { if (redraw) Dgv.Invalidate(); }

        internal void Extend()
        {
            var last = Dgv.Columns.Cast<DataGridViewColumn>().LastOrDefault(c => c.Visible);
            foreach (DataGridViewColumn c in Dgv.Columns)
                c.AutoSizeMode = extendLastCol && c == last ? DataGridViewAutoSizeColumnMode.Fill : DataGridViewAutoSizeColumnMode.NotSet;
        }

        // Brings the DataGridView's row count and header to the rows' state.
        internal void Sync()
        {
            Dgv.ColumnHeadersVisible = Rows.Fixed > 0;
            int n = Dgv.ColumnCount == 0 ? 0 : Rows.Count - Rows.Fixed;
            if (Dgv.RowCount != n)
            {
                syncing = true;
                try { Dgv.RowCount = n; } finally { syncing = false; }
                FollowCurrentCell();
            }
            Repaint();
        }

        void ApplyStyles()
        {
            Styles["Normal"].ApplyTo(Dgv.DefaultCellStyle);
            var h = Styles["Fixed"];
            if (!h.BackColor.IsEmpty || !h.ForeColor.IsEmpty) Dgv.EnableHeadersVisualStyles = false;
            h.ApplyTo(Dgv.ColumnHeadersDefaultCellStyle);
            // An Office 2007 style colours the header row and the empty area in the style's colours.
            if (visualStyle != VisualStyle.Custom)
            {
                bool black = visualStyle == VisualStyle.Office2007Black;
                Dgv.EnableHeadersVisualStyles = false;
                Dgv.ColumnHeadersDefaultCellStyle.BackColor = black ? Color.FromArgb(83, 83, 83) : visualStyle == VisualStyle.Office2007Blue ? Color.FromArgb(191, 219, 255) : Color.FromArgb(208, 212, 221);
                Dgv.ColumnHeadersDefaultCellStyle.ForeColor = black ? Color.White : Color.Black;
                Dgv.BackgroundColor = black ? Color.FromArgb(140, 140, 140) : visualStyle == VisualStyle.Office2007Blue ? Color.FromArgb(227, 239, 255) : Color.FromArgb(240, 241, 245);
            }
            var sel = Styles["Highlight"];
            var st = Dgv.DefaultCellStyle;
            if (!sel.BackColor.IsEmpty) st.SelectionBackColor = sel.BackColor;
            if (!sel.ForeColor.IsEmpty) st.SelectionForeColor = sel.ForeColor;
            if (highLight == HighLightEnum.Never) { st.SelectionBackColor = st.BackColor; st.SelectionForeColor = st.ForeColor; }
        }

        void AddBoundColumns()
        {
            if (table == null) return;
            bool named = Cols.List.Any(c => c.Name != null);
            foreach (DataColumn dc in table.DataTable.Columns)
                if (!Cols.List.Any(c => string.Equals(c.Name, dc.ColumnName, StringComparison.OrdinalIgnoreCase)))
                    Cols.Add(new Column(dc.ColumnName) { Visible = !named });
            Extend();
        }

        void OnListChanged(object sender, ListChangedEventArgs e)
        {
            // A reset also follows AcceptChanges (Update): styles stay with the rows still in the table.
            if (e.ListChangedType == ListChangedType.Reset)
                foreach (var r in BoundStyles.Keys.Where(r => r.RowState == DataRowState.Detached).ToList()) BoundStyles.Remove(r);
            if (e.ListChangedType == ListChangedType.Reset || e.ListChangedType == ListChangedType.PropertyDescriptorAdded) AddBoundColumns();
            Sync();
        }

        void OnPosition(object sender, EventArgs e)
        {
            Sync();
            int p = table.Position;
            int want = p < 0 ? (row < Rows.Fixed ? row : -1) : p + Rows.Fixed;
            if (want != row) Select(want, col);
        }

        void Select(int r, int c)
        {
            int dr = r - Rows.Fixed;
            syncing = true;
            try
            {
                int dc = c >= 0 && c < Dgv.ColumnCount && Dgv.Columns[c].Visible ? c
                    : Dgv.Columns.Cast<DataGridViewColumn>().FirstOrDefault(x => x.Visible)?.Index ?? -1;
                if (dr >= 0 && dr < Dgv.RowCount && dc >= 0) Dgv.CurrentCell = Dgv[dc, dr];
                else { Dgv.CurrentCell = null; Dgv.ClearSelection(); }
            }
            finally { syncing = false; }
            SetRowCol(r, c);
        }

        void FollowCurrentCell()
        {
            var cc = Dgv.CurrentCell;
            SetRowCol(cc == null ? (row < Rows.Fixed ? row : -1) : cc.RowIndex + Rows.Fixed, cc?.ColumnIndex ?? col);
        }

        // RowColChange is raised when the cursor moves to another data row or column; any row outside the
        // data rows (e.g. Row = 0, the header) counts as "no row".
        void SetRowCol(int r, int c)
        {
            int now = r >= Rows.Fixed && r < Rows.Count ? r : -1;
            bool moved = now != dataRowAt || c != col;
            row = r;
            col = c;
            dataRowAt = now;
            if (!moved) return;
            if (table != null) table.Position = r >= Rows.Fixed ? r - Rows.Fixed : -1;
            RowColChange?.Invoke(this, EventArgs.Empty);
        }

        void OnPushed(object sender, DataGridViewCellValueEventArgs e)
        {
            int r = e.RowIndex + Rows.Fixed;
            object v = e.Value;
            Type t = Cols[e.ColumnIndex].DataType ?? (table != null && Field(e.ColumnIndex) is string f ? table.DataTable.Columns[f].DataType : null);
            if (v is string s && t != null && t != typeof(string))
            {
                try { v = s.Length == 0 ? DBNull.Value : Convert.ChangeType(s, t, CultureInfo.CurrentCulture); }
                catch (Exception x) when (x is FormatException || x is InvalidCastException || x is OverflowException) { return; }
            }
            Rows[r][e.ColumnIndex] = v;
            AfterEdit?.Invoke(this, new RowColEventArgs(r, e.ColumnIndex));
        }

        void OnFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            int r = e.RowIndex + Rows.Fixed;
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || r >= Rows.Count) return;
            var map = Cols[e.ColumnIndex].DataMap;
            if (map != null && e.Value != null)
                foreach (DictionaryEntry d in map)
                    if (Key(d.Key) == Key(e.Value)) { e.Value = Convert.ToString(d.Value); break; }
            Rows[r].Style?.ApplyTo(e.CellStyle);
        }

        static string Key(object o) => o is Enum ? Convert.ToInt64(o).ToString() : Convert.ToString(o, CultureInfo.InvariantCulture);

        // "name{body}" entries separated by TAB (or line breaks).
        static IEnumerable<KeyValuePair<string, string>> Entries(string s)
        {
            foreach (var part in s.Split('\t', '\r', '\n'))
            {
                int a = part.IndexOf('{'), b = part.LastIndexOf('}');
                if (a > 0 && b > a) yield return new KeyValuePair<string, string>(part.Substring(0, a).Trim(), part.Substring(a + 1, b - a - 1));
            }
        }

        // "Key:value;Key:\"quoted;value\";" pairs.
        static Dictionary<string, string> Fields(string body)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            int i = 0;
            while (i < body.Length)
            {
                int colon = body.IndexOf(':', i);
                if (colon < 0) break;
                string key = body.Substring(i, colon - i).Trim();
                int j = colon + 1, end;
                if (j < body.Length && body[j] == '"')
                {
                    int q = body.IndexOf('"', j + 1);
                    if (q < 0) q = body.Length;
                    d[key] = body.Substring(j + 1, q - j - 1);
                    end = body.IndexOf(';', Math.Min(q + 1, body.Length));
                }
                else
                {
                    end = body.IndexOf(';', j);
                    d[key] = body.Substring(j, (end < 0 ? body.Length : end) - j).Trim();
                }
                i = end < 0 ? body.Length : end + 1;
            }
            return d;
        }
    }
}
