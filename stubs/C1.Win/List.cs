// Stand-in for ComponentOne C1List's C1Combo (C1.Win.C1List): a ComboBox whose AddItem rows are
// split at AddItemSeparator into cells (GetItemText(row, col)); a row shows its last cell.
// Changing the selected row raises RowChange.
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1List
{
    public enum VisualStyle { System, Office2003, Office2007, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue }
    public enum ComboStyleEnum { DropdownCombo, DropdownList }
    public enum DataModeEnum { Normal, AddItem }
    public enum LineStyleEnum { None, Single }

    public class GridLines
    {
        public Color Color { get; set; }
        public LineStyleEnum Style { get; set; }
    }

    public class C1Combo : ComboBox, ISupportInitialize
    {
        class Row
        {
            public string[] Cells;
            public override string ToString() => Cells[Cells.Length - 1];
        }

        public event EventHandler RowChange;
        public char AddItemSeparator { get; set; } = ';';
        public void AddItem(string row) { Items.Add(new Row { Cells = (row ?? "").Split(AddItemSeparator) }); }
        public void ClearItems() { Items.Clear(); }
        public int ListCount => Items.Count;

        public string GetItemText(int row, int col)
        {
            return Items[row] is Row r ? (col < r.Cells.Length ? r.Cells[col] : "") : Convert.ToString(Items[row]);
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            RowChange?.Invoke(this, e);
        }

        public ComboStyleEnum ComboStyle
        {
            get { return DropDownStyle == ComboBoxStyle.DropDownList ? ComboStyleEnum.DropdownList : ComboStyleEnum.DropdownCombo; }
            set { DropDownStyle = value == ComboStyleEnum.DropdownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }
        public DataModeEnum DataMode { get; set; }
        public VisualStyle VisualStyle { get; set; } = VisualStyle.Office2007Blue;
        public List<Image> Images { get; } = new List<Image>();
        public GridLines RowDivider { get; } = new GridLines();
        /// <summary>
        /// Stored only. The grid layout ComponentOne keeps in PropBag is not applied to this
        /// ComboBox, and neither are the caption, heights, images and editor colours here.
        /// </summary>
        public string PropBag { get; set; }
        public string Caption { get; set; }
        public bool CaptionVisible { get; set; }
        public bool AllowColMove { get; set; }
        public bool AllowSort { get; set; }
        public bool ExtendRightColumn { get; set; }
        public bool LimitToList { get; set; }
        public int CaptionHeight { get; set; }
        public int ColumnCaptionHeight { get; set; }
        public int ColumnFooterHeight { get; set; }
        public int ContentHeight { get; set; }
        public int EditorHeight { get; set; }
        public long MatchEntryTimeout { get; set; }
        public CharacterCasing CharacterCasing { get; set; }
        public HorizontalAlignment TextAlign { get; set; }
        public Color DeadAreaBackColor { get; set; }
        public Color EditorBackColor { get; set; }
        public Color EditorForeColor { get; set; }
        public Color RowSubDividerColor { get; set; }
        public Font EditorFont { get; set; }
        public Cursor MouseCursor { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
