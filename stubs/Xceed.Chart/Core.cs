// Stand-in for Xceed Chart for .NET: the Core model (charts, axes, bar/area/pie series, legends,
// settings) that WatchDog builds, and the plain drawing of each series.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Xceed.Chart.GraphicsCore;
using Xceed.Chart.Standard;
using Xceed.Chart.Utilities;

namespace Xceed.Chart.Core
{
    public enum StandardAxis { PrimaryX, Depth }
    public enum AxisScaleMode { Dimension, DateTime }
    public enum ChartWallType { Back }
    public enum SeriesType { Bar, Area, Pie }
    public enum MultiBarMode { Series, Clustered }
    public enum MultiAreaMode { Series }
    public enum DataLabelsMode { None }
    public enum PieStyle { Pie, NoEdge }
    public enum PieLabelMode { None }
    public enum AppearanceFillMode { DataPoints, Manual }
    public enum SeriesLegendMode { Series, None, DataPoints }
    public enum PredefinedLegendStyle { RightCompact, Legend1 }

    public class Settings
    {
        public RenderDevice RenderDevice { get; set; }
    }

    public class InteractivityOperationsCollection { }

    public class Legend
    {
        internal PredefinedLegendStyle Style;
        public void SetPredefinedLegendStyle(PredefinedLegendStyle style) { Style = style; }
    }

    public class LegendCollection : List<Legend> { }

    public class ChartCollection : List<Chart>
    {
        public Chart Add()
        {
            var chart = new Chart();
            Add(chart);
            return chart;
        }
    }

    public class ChartView
    {
        internal PredefinedProjection Projection;
        public void SetPredefinedProjection(PredefinedProjection projection) { Projection = projection; }
    }

    public class ChartWall
    {
        public float Width { get; set; }
    }

    public class AxisScale
    {
        public bool AutoLabels { get; set; } = true;
        public int MaxTickCount { get; set; } = 5;
        public bool RoundToTickMax { get; set; }
        public bool RoundToTickMin { get; set; }
    }

    public class Axis
    {
        public bool Visible { get; set; } = true;
        public List<string> Labels { get; } = new List<string>();
        public AxisScaleMode ScaleMode { get; set; }
        public AxisScale DimensionScale { get; } = new AxisScale();
        public AxisScale DateTimeScale { get; } = new AxisScale();
        public ValueFormatting ValueFormatting { get; } = new ValueFormatting();
    }

    public class Chart
    {
        private readonly Dictionary<StandardAxis, Axis> axes = new Dictionary<StandardAxis, Axis>();
        private readonly ChartWall wall = new ChartWall();

        public SeriesCollection Series { get; } = new SeriesCollection();
        public ChartView View { get; } = new ChartView();
        public MarginMode MarginMode { get; set; }
        public RectangleF Margins { get; set; } = new RectangleF(10, 10, 80, 80);
        public float Depth { get; set; }

        public Axis Axis(StandardAxis axis)
        {
            Axis a;
            if (!axes.TryGetValue(axis, out a)) axes[axis] = a = new Axis();
            return a;
        }

        public ChartWall Wall(ChartWallType type) => wall;

        // Margins are percents of the control: left, top, width, height of the plot area.
        internal void Draw(Graphics g, SizeF size, Font font, Color textColor)
        {
            var plot = new RectangleF(size.Width * Margins.X / 100, size.Height * Margins.Y / 100,
                size.Width * Margins.Width / 100, size.Height * Margins.Height / 100);
            foreach (var pie in Series.OfType<PieSeries>()) pie.Draw(g, plot);
            var bars = Series.OfType<BarSeries>().ToList();
            var areas = Series.OfType<AreaSeries>().ToList();
            var cartesian = bars.Cast<Series>().Concat(areas).ToList();
            if (cartesian.Count == 0) return;

            double max = 0, d, xmin = double.MaxValue, xmax = double.MinValue;
            int n = Axis(StandardAxis.PrimaryX).Labels.Count;
            foreach (var s in cartesian)
            {
                n = Math.Max(n, s.Values.Count);
                foreach (var v in s.Values) if (Core.Series.Num(v, out d) && d > max) max = d;
            }
            if (max <= 0) max = 1;
            foreach (var a in areas)
                for (int i = 0; i < a.Values.Count; i++) { d = a.X(i); xmin = Math.Min(xmin, d); xmax = Math.Max(xmax, d); }

            foreach (var a in areas) a.Draw(g, plot, max, xmin, xmax);
            for (int k = 0; k < bars.Count; k++) bars[k].Draw(g, plot, max, k, bars.Count, n);

            using (var pen = new Pen(Color.Gray))
            using (var brush = new SolidBrush(textColor))
            {
                var right = new StringFormat { Alignment = StringAlignment.Far };
                var center = new StringFormat { Alignment = StringAlignment.Center };
                g.DrawLine(pen, plot.Left, plot.Top, plot.Left, plot.Bottom);
                g.DrawString(max.ToString("0.##"), font, brush, plot.Left - 2, plot.Top - font.Height / 2, right);
                g.DrawString("0", font, brush, plot.Left - 2, plot.Bottom - font.Height / 2, right);
                var x = Axis(StandardAxis.PrimaryX);
                if (!x.Visible) return;
                g.DrawLine(pen, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
                if (x.ScaleMode == AxisScaleMode.DateTime)
                {
                    if (xmax <= xmin) return;
                    int ticks = Math.Max(2, x.DateTimeScale.MaxTickCount);
                    for (int t = 0; t < ticks; t++)
                    {
                        double xv = xmin + t * (xmax - xmin) / (ticks - 1);
                        string text = DateTime.FromOADate(xv).ToString(x.ValueFormatting.CustomFormat);
                        g.DrawString(text, font, brush, plot.Left + t * plot.Width / (ticks - 1), plot.Bottom + 2, center);
                    }
                }
                else
                    for (int i = 0; i < x.Labels.Count; i++)
                        g.DrawString(x.Labels[i], font, brush, plot.Left + (i + 0.5f) * plot.Width / n, plot.Bottom + 2, center);
            }
        }
    }

    public class SeriesCollection : List<Series>
    {
        public Series Add(SeriesType type)
        {
            Series s = type == SeriesType.Bar ? new BarSeries() : type == SeriesType.Area ? (Series)new AreaSeries() : new PieSeries();
            Add(s);
            return s;
        }
    }

    public class DataLabels
    {
        public DataLabelsMode Mode { get; set; }
    }

    public class SeriesLegend
    {
        public SeriesLegendMode Mode { get; set; }
    }

    public class SeriesAppearance
    {
        public AppearanceFillMode FillMode { get; set; }
    }

    public abstract class Series
    {
        internal readonly List<string> PointLabels = new List<string>();

        public string Name { get; set; }
        public List<object> Values { get; } = new List<object>();
        public DataLabels DataLabels { get; } = new DataLabels();
        public SeriesLegend Legend { get; } = new SeriesLegend();

        internal abstract FillEffect Fill(int point);

        internal static bool Num(object v, out double d)
        {
            d = 0;
            if (v == null || v is DBNull) return false;
            d = Convert.ToDouble(v);
            return true;
        }

        internal IEnumerable<KeyValuePair<string, FillEffect>> LegendEntries()
        {
            if (Legend.Mode == SeriesLegendMode.Series && !string.IsNullOrEmpty(Name))
                yield return new KeyValuePair<string, FillEffect>(Name, Fill(0));
            else if (Legend.Mode == SeriesLegendMode.DataPoints)
                for (int i = 0; i < Values.Count; i++)
                {
                    string text = i < PointLabels.Count && PointLabels[i] != "" ? PointLabels[i] : Convert.ToString(Values[i]);
                    yield return new KeyValuePair<string, FillEffect>(text, Fill(i));
                }
        }
    }

    public class BarSeries : Series
    {
        public MultiBarMode MultiBarMode { get; set; }
        public FillEffect BarFillEffect { get; } = new FillEffect(Color.SteelBlue);
        public LineProperties BarBorder { get; } = new LineProperties();
        public ShadowProperties Shadow { get; } = new ShadowProperties();

        internal override FillEffect Fill(int point) => BarFillEffect;

        // Bars of all bar series stand side by side in each category slot.
        internal void Draw(Graphics g, RectangleF plot, double max, int k, int count, int n)
        {
            float slot = plot.Width / Math.Max(1, n), w = slot * 0.8f / count;
            using (var brush = BarFillEffect.CreateBrush(plot))
            using (var shadow = new SolidBrush(Shadow.Color))
            using (var pen = new Pen(BarBorder.Color))
                for (int i = 0; i < Values.Count; i++)
                {
                    double d;
                    if (!Num(Values[i], out d)) continue;
                    float h = (float)(d / max * plot.Height);
                    var r = new RectangleF(plot.X + i * slot + slot * 0.1f + k * w, plot.Bottom - h, w, h);
                    if (Shadow.Type == ShadowType.Drop)
                        g.FillRectangle(shadow, r.X + Shadow.Offset.X, r.Y + Shadow.Offset.Y, r.Width, r.Height);
                    g.FillRectangle(brush, r);
                    g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height);
                }
        }
    }

    public class AreaSeries : Series
    {
        public List<object> XValues { get; } = new List<object>();
        public bool UseXValues { get; set; }
        public MultiAreaMode MultiAreaMode { get; set; }
        public FillEffect AreaFillEffect { get; } = new FillEffect(Color.SteelBlue);

        public void AddXY(double value, double x)
        {
            Values.Add(value);
            XValues.Add(x);
        }

        internal override FillEffect Fill(int point) => AreaFillEffect;

        internal double X(int i) => UseXValues && i < XValues.Count ? Convert.ToDouble(XValues[i]) : i;

        // Each run of points between empty values is filled down to the base line.
        internal void Draw(Graphics g, RectangleF plot, double max, double xmin, double xmax)
        {
            var order = Enumerable.Range(0, Values.Count).OrderBy(X).ToList();
            var run = new List<PointF>();
            using (var brush = AreaFillEffect.CreateBrush(plot))
                for (int j = 0; j <= order.Count; j++)
                {
                    double d;
                    if (j < order.Count && Num(Values[order[j]], out d))
                    {
                        float px = xmax > xmin ? (float)(plot.Left + (X(order[j]) - xmin) / (xmax - xmin) * plot.Width) : plot.Left + plot.Width / 2;
                        run.Add(new PointF(px, (float)(plot.Bottom - d / max * plot.Height)));
                        continue;
                    }
                    if (run.Count > 0)
                    {
                        run.Insert(0, new PointF(run[0].X, plot.Bottom));
                        run.Add(new PointF(run[run.Count - 1].X, plot.Bottom));
                        g.FillPolygon(brush, run.ToArray());
                    }
                    run.Clear();
                }
        }
    }

    public class PieSeries : Series
    {
        private readonly List<FillEffect> fills = new List<FillEffect>();

        public LineProperties PieBorder { get; } = new LineProperties();
        public PieStyle PieStyle { get; set; }
        public PieLabelMode LabelMode { get; set; }
        public SeriesAppearance Appearance { get; } = new SeriesAppearance();
        public float BeginAngle { get; set; }

        public void AddPie(double value, double detachment, string label, FillEffect fill, LineProperties border)
        {
            Values.Add(value);
            PointLabels.Add(label);
            fills.Add(fill ?? new FillEffect(Color.SteelBlue));
        }

        internal override FillEffect Fill(int point) => point < fills.Count ? fills[point] : new FillEffect(Color.SteelBlue);

        // One slice per value, sized by its share of the total, starting at BeginAngle.
        internal void Draw(Graphics g, RectangleF plot)
        {
            double sum = 0, d;
            foreach (var v in Values) if (Num(v, out d) && d > 0) sum += d;
            float size = Math.Min(plot.Width, plot.Height);
            if (sum <= 0 || size < 1) return;
            var r = new RectangleF(plot.X + (plot.Width - size) / 2, plot.Y + (plot.Height - size) / 2, size, size);
            float angle = BeginAngle;
            using (var pen = new Pen(PieBorder.Color))
                for (int i = 0; i < Values.Count; i++)
                {
                    if (!Num(Values[i], out d) || d <= 0) continue;
                    float sweep = (float)(d / sum * 360);
                    using (var brush = Fill(i).CreateBrush(r)) g.FillPie(brush, r.X, r.Y, r.Width, r.Height, angle, sweep);
                    g.DrawPie(pen, r.X, r.Y, r.Width, r.Height, angle, sweep);
                    angle += sweep;
                }
        }
    }
}
