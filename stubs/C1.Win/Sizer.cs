// Stand-in for ComponentOne C1Sizer (C1.Win.C1Sizer): a Panel that lays its children out on the grid
// given by GridDefinition ("percent:IsSplitter:IsFixedSize;" per row, a tab, then the same per
// column; percent of the sizer's size). Each child keeps the cells it covered when initialization
// ended (at its designed place); on resize fixed bands keep their size (scaled with the form's
// font) and the others share the rest in proportion.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Sizer
{
    public class C1Sizer : Panel, ISupportInitialize
    {
        struct Band { public double Pct; public bool Fixed; }
        Band[] rows = new Band[0], cols = new Band[0];
        string grid = "";
        Size design;
        bool initializing;
        readonly Dictionary<Control, Rectangle> cells = new Dictionary<Control, Rectangle>(); // X..Width: first..last column, Y..Height: rows

        public int BorderWidth { get; set; } = 4;
        public int SplitterWidth { get; set; } = 4;
        public string GridDefinition
        {
            get { return grid; }
            set
            {
                grid = value ?? "";
                var parts = grid.Split('\t');
                rows = Parse(parts[0]); cols = Parse(parts.Length > 1 ? parts[1] : "");
            }
        }

        static Band[] Parse(string s) => s.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries)
            .Select(b => b.Split(':'))
            .Select(f => new Band { Pct = double.Parse(f[0], CultureInfo.InvariantCulture), Fixed = f.Length > 2 && bool.Parse(f[2]) })
            .ToArray();

        public void BeginInit() { initializing = true; }
        public void EndInit()
        {
            initializing = false; design = ClientSize; cells.Clear();
            foreach (Control c in Controls) Cell(c);
            PerformLayout();
        }

        protected override void ScaleControl(SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            design = new Size((int)Math.Round(design.Width * factor.Width), (int)Math.Round(design.Height * factor.Height));
        }

        // The bands a child covers: those it overlaps by more than a few pixels.
        Rectangle Cell(Control c)
        {
            if (cells.TryGetValue(c, out var r)) return r;
            if (design.IsEmpty) design = ClientSize;
            Bands(cols, design.Width, design.Width, out var cp, out var cs);
            Bands(rows, design.Height, design.Height, out var rp, out var rs);
            int c0 = First(cp, cs, c.Left + 2), r0 = First(rp, rs, c.Top + 2);
            r = new Rectangle(c0, r0, Math.Max(c0, Last(cp, c.Right - 2)), Math.Max(r0, Last(rp, c.Bottom - 2)));
            return cells[c] = r;
        }

        void Bands(Band[] b, int total, int designTotal, out int[] pos, out int[] size)
        {
            int n = b.Length; pos = new int[n]; size = new int[n];
            double fixedSum = 0, flexPct = 0;
            foreach (var x in b) if (x.Fixed) fixedSum += Math.Round(x.Pct * designTotal / 100); else flexPct += x.Pct;
            double avail = Math.Max(0, total - 2 * BorderWidth - (n - 1) * SplitterWidth - fixedSum), p = BorderWidth;
            for (int i = 0; i < n; i++)
            {
                double s = b[i].Fixed ? Math.Round(b[i].Pct * designTotal / 100) : flexPct > 0 ? b[i].Pct / flexPct * avail : 0;
                pos[i] = (int)Math.Round(p); size[i] = Math.Max(0, (int)Math.Round(p + s) - pos[i]);
                p += s + SplitterWidth;
            }
        }

        static int First(int[] pos, int[] size, int at) { for (int i = 0; i < pos.Length; i++) if (pos[i] + size[i] > at) return i; return pos.Length - 1; }
        static int Last(int[] pos, int at) { for (int i = pos.Length - 1; i > 0; i--) if (pos[i] < at) return i; return 0; }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            if (initializing || rows.Length == 0 || cols.Length == 0) return;
            Bands(cols, ClientSize.Width, design.Width, out var cp, out var cs);
            Bands(rows, ClientSize.Height, design.Height, out var rp, out var rs);
            foreach (Control c in Controls)
            {
                var r = Cell(c);
                c.SetBounds(cp[r.X], rp[r.Y], cp[r.Width] + cs[r.Width] - cp[r.X], rp[r.Height] + rs[r.Height] - rp[r.Y]);
            }
        }
    }
}
