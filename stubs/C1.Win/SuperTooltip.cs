// Stand-in for ComponentOne C1SuperTooltip (C1.Win.C1SuperTooltip) and C1Command's C1CommandLink:
// the tooltip and label take HTML text and show it as plain text (tags dropped, line breaks kept).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace C1.Win.C1SuperTooltip
{
    public enum BackgroundGradient { Blue, Silver, Black }

    public class ImageEntry
    {
        public ImageEntry(string name, Image image) { Name = name; Image = image; }
        public string Name { get; }
        public Image Image { get; }
    }

    static class Html
    {
        internal static string ToText(string html)
        {
            if (string.IsNullOrEmpty(html)) return html;
            string s = Regex.Replace(html, @"<style>.*?/style>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"\s+", " ");
            s = Regex.Replace(s, @"<br\s*/?>|</(p|tr|h\d|div|li)>", "\n", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"</td>", " ", RegexOptions.IgnoreCase);
            s = WebUtility.HtmlDecode(Regex.Replace(s, @"<[^>]*>", ""));
            return Regex.Replace(s, @" *\n *", "\n").Trim();
        }
    }

    public class C1SuperTooltip : ToolTip
    {
        public C1SuperTooltip() { }
        public C1SuperTooltip(IContainer container) : base(container) { }
        public Font Font { get; set; }
        public BackgroundGradient BackgroundGradient { get; set; }
        /// <summary>
        /// Stored only. Image tags are dropped with the rest of the markup, so named images never
        /// appear, unlike in C1SuperTooltip.
        /// </summary>
        public List<ImageEntry> Images { get; } = new List<ImageEntry>();
        public new void SetToolTip(Control control, string caption) { base.SetToolTip(control, Html.ToText(caption)); }
    }

    public class C1SuperLabel : Label
    {
        protected override void OnPaint(PaintEventArgs e)
        {
            TextRenderer.DrawText(e.Graphics, Html.ToText(Text), Font, ClientRectangle, ForeColor,
                TextFormatFlags.WordBreak | TextFormatFlags.HorizontalCenter | TextFormatFlags.NoPrefix);
        }
    }
}

namespace C1.Win.C1Command
{
    /// <summary>
    /// Empty here. The C1Command link places a command in a menu or toolbar.
    /// </summary>
    public class C1CommandLink : Component { }
}
