// Stand-in for Xceed Chart for .NET: the GraphicsCore enums, the Utilities value formatting and
// the Standard styling objects (fill effects, lines, labels, background) that WatchDog sets.
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using Xceed.Chart.GraphicsCore;
using Xceed.Chart.Utilities;

namespace Xceed.Chart.GraphicsCore
{
    public enum RenderDevice { GDI, GDIPlus, OpenGL }
    public enum FrameType { None, Flat }
    public enum ShadowType { None, Drop }
    public enum HorzAlign { Center }
    public enum VertAlign { Center }
    public enum PredefinedProjection { Orthogonal, TopLeftFrontClassic, IsometricLeft }
    public enum MarginMode { AbsoluteValue, Fixed, PercentOfChart }
    public enum GradientStyle { Horizontal }
    public enum GradientVariant { Variant2 }
}

namespace Xceed.Chart.Utilities
{
    public enum ValueFormat { Custom }

    public class ValueFormatting
    {
        public ValueFormat Format { get; set; }
        public string CustomFormat { get; set; }
    }
}

namespace Xceed.Chart.Standard
{
    public class FillEffect
    {
        private Color color2;
        private HatchStyle? hatch;
        private bool gradient;
        private float transparency;

        public FillEffect() : this(Color.White) { }
        public FillEffect(Color color) { Color = color; }

        public Color Color { get; set; }

        public void SetSolidColor(Color color) { Color = color; hatch = null; gradient = false; }
        public void SetTransparencyPercent(float percent) { transparency = percent; }

        public void SetGradient(GradientStyle style, GradientVariant variant, Color begin, Color end)
        {
            Color = begin; color2 = end; hatch = null; gradient = true;
        }

        public void SetPattern(HatchStyle style, Color fore, Color back)
        {
            hatch = style; Color = fore; color2 = back; gradient = false;
        }

        private Color Alpha(Color c) => Color.FromArgb((int)(c.A * (100 - transparency) / 100), c);

        internal Brush CreateBrush(RectangleF r)
        {
            if (hatch.HasValue) return new HatchBrush(hatch.Value, Alpha(Color), Alpha(color2));
            if (gradient && r.Width > 0 && r.Height > 0)
                return new LinearGradientBrush(r, Alpha(Color), Alpha(color2), LinearGradientMode.Horizontal);
            return new SolidBrush(Alpha(Color));
        }
    }

    public class LineProperties
    {
        public Color Color { get; set; } = Color.Black;
    }

    public class StandardFrame
    {
        public LineProperties Border { get; } = new LineProperties { Color = Color.Gray };
    }

    public class Background
    {
        public FrameType FrameType { get; set; } = FrameType.Flat;
        public FillEffect FillEffect { get; } = new FillEffect();
        public StandardFrame StandardFrame { get; } = new StandardFrame();
    }

    public class ShadowProperties
    {
        public ShadowType Type { get; set; }
        public PointF Offset { get; set; }
        public Color Color { get; set; }
    }

    public class Backplane
    {
        public bool Visible { get; set; }
        public FillEffect FillEffect { get; } = new FillEffect();
    }

    public class TextProperties
    {
        public Font Font { get; set; }
        public Backplane Backplane { get; } = new Backplane();
        public FillEffect FillEffect { get; } = new FillEffect(Color.Black);
        public ShadowProperties Shadow { get; } = new ShadowProperties();
        public HorzAlign HorzAlign { get; set; }
        public VertAlign VertAlign { get; set; }
    }

    public class ChartLabel
    {
        public string Text { get; set; }
        public TextProperties TextProps { get; } = new TextProperties();
        public float HorizontalMargin { get; set; }
        public float VerticalMargin { get; set; }
    }

    public class ChartLabelCollection : List<ChartLabel>
    {
        public ChartLabel AddHeader(string text)
        {
            var label = new ChartLabel { Text = text };
            Add(label);
            return label;
        }
    }

    public class WatermarkCollection { }
}
