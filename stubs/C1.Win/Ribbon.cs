// Stand-in for ComponentOne C1Ribbon (C1.Win.C1Ribbon): the ribbon form with its VisualStyle, the
// ribbon shown as a strip (application menu on the left, config toolbar menus on the right) over a
// TabControl whose pages hold one GroupBox of buttons per group, and the status bar - all plain
// WinForms controls. Clicks raise the item's Click; toggle buttons keep Pressed (one per toggle group).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Ribbon
{
    public enum VisualStyle { System, Office2003, Office2007, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue }
    public enum TextImageRelation { Overlay }

    interface IRibbonHost { void ItemsChanged(); }

    public class C1RibbonForm : Form
    {
        VisualStyle style = VisualStyle.Office2007Blue;
        public C1RibbonForm() { BackColor = Back(style); }
        public event EventHandler VisualStyleChanged;
        public VisualStyle VisualStyle
        {
            get { return style; }
            set { if (style == value) return; style = value; BackColor = Back(value); VisualStyleChanged?.Invoke(this, EventArgs.Empty); }
        }
        // The window colour of each Office 2007 style (the controls on it take it up); others keep the system's.
        static Color Back(VisualStyle s) => s == VisualStyle.Office2007Blue ? Color.FromArgb(191, 219, 255)
            : s == VisualStyle.Office2007Silver ? Color.FromArgb(208, 212, 221) : s == VisualStyle.Office2007Black ? Color.FromArgb(140, 140, 140) : SystemColors.Control;
    }

    public class RibbonCollection<T> : Collection<T> where T : RibbonItem
    {
        readonly RibbonItem owner; readonly IRibbonHost host;
        internal RibbonCollection(RibbonItem owner, IRibbonHost host) { this.owner = owner; this.host = host; }
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); Adopt(item); }
        protected override void SetItem(int index, T item) { base.SetItem(index, item); Adopt(item); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Touch(); }
        protected override void ClearItems() { base.ClearItems(); Touch(); }
        void Adopt(T item) { item.Parent = owner; item.Host = host; Touch(); }
        void Touch() { (host ?? owner?.FindHost())?.ItemsChanged(); }
    }

    [ToolboxItem(false)]
    public class RibbonItem : Component
    {
        string text = ""; bool enabled = true;
        internal RibbonItem Parent; internal IRibbonHost Host;
        internal Control View; internal ToolStripItem StripView;
        public string ID { get; set; }
        public object Tag { get; set; }
        /// <summary>
        /// Kept only. No tooltip is shown for any item here, and the strip's item tooltips are off,
        /// unlike C1Ribbon, which shows it on hover.
        /// </summary>
        public string ToolTip { get; set; }
        public Image Image { get; set; }
        public Image SmallImage { get; set; }
        public Image LargeImage { get; set; }
        public TextImageRelation TextImageRelation { get; set; }
        public string Text { get { return text; } set { text = value ?? ""; Sync(); } }
        public bool Enabled { get { return enabled; } set { enabled = value; Sync(); } }
        public event EventHandler Click;
        internal virtual bool IsPressed => false;
        internal virtual void UserClick() { Click?.Invoke(this, EventArgs.Empty); }
        internal IRibbonHost FindHost() => Host ?? Parent?.FindHost();
        internal void Sync()
        {
            if (View != null) { View.Text = text; View.Enabled = enabled; if (View is CheckBox c) c.Checked = IsPressed; }
            if (StripView == null) return;
            StripView.Text = text; StripView.Enabled = enabled;
            if (StripView is ToolStripMenuItem m) m.Checked = IsPressed;
            else if (StripView is ToolStripButton b) b.Checked = IsPressed;
        }
    }

    public class RibbonButton : RibbonItem { }
    public class RibbonLabel : RibbonItem { }
    public class RibbonSeparator : RibbonItem { }
    public class RibbonQat : RibbonItem { }

    public class RibbonToggleButton : RibbonItem
    {
        bool pressed;
        public bool Pressed
        {
            get { return pressed; }
            set
            {
                pressed = value;
                if (value && Parent is RibbonToggleGroup g)
                    foreach (var o in g.Items.OfType<RibbonToggleButton>()) if (o != this && o.pressed) o.Pressed = false;
                Sync();
            }
        }
        internal override bool IsPressed => pressed;
        // Inside a toggle group a click presses the button (the others are released); alone it flips.
        internal override void UserClick() { Pressed = Parent is RibbonToggleGroup || !pressed; base.UserClick(); }
    }

    public class RibbonGroup : RibbonItem
    {
        public RibbonGroup() { Items = new RibbonCollection<RibbonItem>(this, null); }
        public RibbonCollection<RibbonItem> Items { get; }
    }
    public class RibbonToggleGroup : RibbonGroup { }
    public class RibbonMenu : RibbonGroup { }
    public class RibbonConfigToolBar : RibbonGroup { }

    public class RibbonApplicationMenu : RibbonItem
    {
        public RibbonApplicationMenu() { LeftPaneItems = new RibbonCollection<RibbonItem>(this, null); }
        public RibbonCollection<RibbonItem> LeftPaneItems { get; }
    }

    public class RibbonTab : RibbonItem
    {
        public RibbonTab() { Groups = new RibbonCollection<RibbonGroup>(this, null); }
        public RibbonCollection<RibbonGroup> Groups { get; }
    }

    public class C1Ribbon : Control, ISupportInitialize, IRibbonHost
    {
        readonly ToolStrip strip = new ToolStrip { Dock = DockStyle.Top, GripStyle = ToolStripGripStyle.Hidden, ShowItemToolTips = false };
        readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        RibbonApplicationMenu appMenu; RibbonConfigToolBar config;
        bool built;

        public C1Ribbon()
        {
            Dock = DockStyle.Top; Height = 143;
            Tabs = new RibbonCollection<RibbonTab>(null, this);
            Controls.Add(tabs); Controls.Add(strip);
        }
        public RibbonCollection<RibbonTab> Tabs { get; }
        /// <summary>
        /// Stored only. Build never shows it, whereas C1Ribbon draws the quick access toolbar.
        /// </summary>
        public RibbonQat QatHolder { get; set; }
        public RibbonApplicationMenu ApplicationMenuHolder
        {
            get { return appMenu; }
            set { appMenu = value; if (value != null) value.Host = this; if (built) Build(); }
        }
        public RibbonConfigToolBar ConfigToolBarHolder
        {
            get { return config; }
            set { config = value; if (value != null) value.Host = this; if (built) Build(); }
        }
        public void BeginInit() { }
        public void EndInit() { Build(); }
        void IRibbonHost.ItemsChanged() { if (built) Build(); }
        protected override void OnCreateControl() { base.OnCreateControl(); if (!built) Build(); }

        void Build()
        {
            built = true;
            strip.Items.Clear();
            if (appMenu != null)
            {
                var b = new ToolStripDropDownButton(appMenu.Text.Length > 0 ? appMenu.Text : "Menu", appMenu.SmallImage);
                AddMenuItems(b.DropDownItems, appMenu.LeftPaneItems);
                strip.Items.Add(b);
            }
            if (config != null)
                foreach (var it in config.Items.Reverse())
                {
                    var t = MakeStripItem(it, true); t.Alignment = ToolStripItemAlignment.Right; strip.Items.Add(t);
                }
            int sel = tabs.SelectedIndex;
            tabs.TabPages.Clear();
            foreach (var tab in Tabs)
            {
                var page = new TabPage();
                var flow = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true };
                foreach (var g in tab.Groups)
                {
                    // Each group is as wide as its buttons; the strip scrolls when the groups are wider than the window.
                    var box = new GroupBox();
                    var inner = new FlowLayoutPanel { WrapContents = false, Dock = DockStyle.Fill };
                    AddControls(inner.Controls, g.Items);
                    box.Controls.Add(inner); flow.Controls.Add(box);
                    Action fit = () => box.Size = inner.GetPreferredSize(Size.Empty) + box.Size - box.DisplayRectangle.Size;
                    fit(); inner.Layout += (s, e) => fit();
                    g.View = box; g.Sync();
                }
                page.Controls.Add(flow); tabs.TabPages.Add(page);
                tab.View = page; tab.Sync();
            }
            if (sel >= 0 && sel < tabs.TabCount) tabs.SelectedIndex = sel;
        }

        static void AddControls(Control.ControlCollection dst, IEnumerable<RibbonItem> items)
        {
            foreach (var it in items)
            {
                Control c;
                if (it is RibbonMenu m)
                {
                    var b = new Button(); c = b;
                    b.Click += (s, e) => { var cm = new ContextMenuStrip(); AddMenuItems(cm.Items, m.Items); cm.Show(b, 0, b.Height); };
                }
                else if (it is RibbonGroup g) { AddControls(dst, g.Items); continue; }
                else if (it is RibbonToggleButton) c = new CheckBox { Appearance = Appearance.Button, AutoCheck = false, TextAlign = ContentAlignment.BottomCenter };
                else if (it is RibbonLabel) c = new Label { TextAlign = ContentAlignment.MiddleCenter };
                else if (it is RibbonSeparator) c = new Label { BorderStyle = BorderStyle.Fixed3D, Width = 2, Height = 46 };
                else c = new Button { TextAlign = ContentAlignment.BottomCenter };
                if (c is ButtonBase bb)
                {
                    bb.Image = it.LargeImage ?? it.SmallImage; bb.AutoSize = true; if (bb is Button pb) pb.AutoSizeMode = AutoSizeMode.GrowAndShrink; bb.MinimumSize = new Size(56, 46);
                    bb.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
                    if (!(it is RibbonMenu)) bb.Click += (s, e) => it.UserClick();
                }
                else if (it is RibbonLabel) c.AutoSize = true;
                it.View = c; it.Sync(); dst.Add(c);
            }
        }

        internal static ToolStripItem MakeStripItem(RibbonItem it, bool top)
        {
            ToolStripItem t;
            if (it is RibbonSeparator) t = new ToolStripSeparator();
            else if (it is RibbonLabel) t = new ToolStripStatusLabel();
            else if (it is RibbonGroup g)
            {
                var d = top ? (ToolStripDropDownItem)new ToolStripDropDownButton() : new ToolStripMenuItem();
                AddMenuItems(d.DropDownItems, g.Items); t = d;
            }
            else { t = top ? (ToolStripItem)new ToolStripButton() : new ToolStripMenuItem(); t.Click += (s, e) => it.UserClick(); }
            t.Image = it.SmallImage; it.StripView = t; it.Sync();
            return t;
        }

        // Menus and toggle groups inside a menu are shown inline, set off by separators.
        static void AddMenuItems(ToolStripItemCollection dst, IEnumerable<RibbonItem> items)
        {
            foreach (var it in items)
                if (it is RibbonGroup g && !(it is RibbonMenu))
                {
                    if (dst.Count > 0 && !(dst[dst.Count - 1] is ToolStripSeparator)) dst.Add(new ToolStripSeparator());
                    AddMenuItems(dst, g.Items);
                }
                else dst.Add(MakeStripItem(it, false));
        }
    }

    public class C1StatusBar : StatusStrip, ISupportInitialize, IRibbonHost
    {
        public C1StatusBar() { LeftPaneItems = new RibbonCollection<RibbonItem>(null, this); SizingGrip = false; }
        public RibbonCollection<RibbonItem> LeftPaneItems { get; }
        /// <summary>
        /// Stored only. This bar has no right pane, while C1StatusBar shows a right pane of this
        /// width.
        /// </summary>
        public int RightPaneWidth { get; set; }
        public void BeginInit() { }
        public void EndInit() { Build(); }
        void IRibbonHost.ItemsChanged() { Build(); }
        void Build()
        {
            Items.Clear();
            foreach (var it in LeftPaneItems) Items.Add(C1Ribbon.MakeStripItem(it, true));
        }
    }
}
