// Stand-in for ComponentOne C1Input (C1.Win.C1Input): thin TextBox / NumericUpDown / DateTimePicker /
// Button subclasses holding the members WatchDog's forms set or read. VisualStyle is kept only.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum VisualStyle { System, Office2003, Office2007, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue }
    /// <summary>
    /// Only Integer is defined here, while the C1Input enumeration offers many number and date
    /// formats. FormatType is only stored and does not shape the displayed text.
    /// </summary>
    public enum FormatTypeEnum { Integer }
    [Flags] public enum FormatInfoInheritFlags { None = 0 }

    public class FormatInfo
    {
        public FormatInfoInheritFlags Inherit { get; set; }
        public bool TrimStart { get; set; }
    }

    public class ValueInterval
    {
        public ValueInterval(object minValue, object maxValue, bool includeMin, bool includeMax)
        { MinValue = minValue; MaxValue = maxValue; IncludeMin = includeMin; IncludeMax = includeMax; }
        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        public bool IncludeMin { get; set; }
        public bool IncludeMax { get; set; }
        internal bool Contains(decimal v)
        {
            decimal lo = Convert.ToDecimal(MinValue), hi = Convert.ToDecimal(MaxValue);
            return (IncludeMin ? v >= lo : v > lo) && (IncludeMax ? v <= hi : v < hi);
        }
    }

    public class PostValidation
    {
        public bool AllowDbNull { get; set; } = true;
        public List<ValueInterval> Intervals { get; } = new List<ValueInterval>();
    }

    public class C1TextBox : TextBox, ISupportInitialize
    {
        public VisualStyle VisualStyle { get; set; } = VisualStyle.Office2007Blue;
        public VisualStyle VisualStyleBaseStyle { get; set; } = VisualStyle.Office2007Blue;
        public Control Label { get; set; }
        public bool TextDetached { get; set; }
        public bool DateTimeInput { get; set; } = true;
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public void BeginInit() { }
        public void EndInit() { }
        protected override void OnValidating(CancelEventArgs e)
        {
            if (EditFormat.TrimStart) Text = Text.TrimStart();
            base.OnValidating(e);
        }
    }

    public class C1Button : Button
    {
        public VisualStyle VisualStyle { get; set; } = VisualStyle.Office2007Blue;
        public VisualStyle VisualStyleBaseStyle { get; set; } = VisualStyle.Office2007Blue;
    }

    // Value is typed by DataType (e.g. Integer); on leaving, a value outside the PostValidation
    // intervals is brought back to the nearest bound of the first interval.
    public class C1NumericEdit : NumericUpDown
    {
        public C1NumericEdit() { Minimum = int.MinValue; Maximum = int.MaxValue; }
        public VisualStyle VisualStyle { get; set; } = VisualStyle.Office2007Blue;
        public VisualStyle VisualStyleBaseStyle { get; set; } = VisualStyle.Office2007Blue;
        public Control Label { get; set; }
        public Type DataType { get; set; } = typeof(decimal);
        public FormatTypeEnum FormatType { get; set; }
        public PostValidation PostValidation { get; } = new PostValidation();
        // Kept, not applied: Mono draws no text in a right-aligned NumericUpDown.
        public new HorizontalAlignment TextAlign { get; set; }
        public new object Value
        {
            get { return Convert.ChangeType(base.Value, DataType ?? typeof(decimal)); }
            set
            {
                decimal v = value == null || value is DBNull ? 0m : Convert.ToDecimal(value);
                base.Value = Math.Min(Maximum, Math.Max(Minimum, v));
            }
        }
        protected override void OnValidating(CancelEventArgs e)
        {
            var ivs = PostValidation.Intervals;
            decimal v = base.Value;
            if (ivs.Count > 0 && !ivs.Any(i => i.Contains(v)))
                base.Value = Math.Min(Convert.ToDecimal(ivs[0].MaxValue), Math.Max(Convert.ToDecimal(ivs[0].MinValue), v));
            base.OnValidating(e);
        }
    }

    /// <summary>
    /// Every member is only stored. The drop-down here is the DateTimePicker's own calendar, so no
    /// dates are bolded and no clear or today text is shown, as they are in the C1 calendar.
    /// </summary>
    public class DropDownCalendar
    {
        public DateTime[] AnnuallyBoldedDates { get; set; }
        public DateTime[] BoldedDates { get; set; }
        public DateTime[] MonthlyBoldedDates { get; set; }
        public string ClearText { get; set; }
        public string TodayText { get; set; }
        public Font Font { get; set; }
        public Padding Margin { get; set; }
        public DateTime SelectedDate { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
    }

    public class C1DateEdit : DateTimePicker, ISupportInitialize
    {
        public C1DateEdit() { Format = DateTimePickerFormat.Short; }
        public VisualStyle VisualStyle { get; set; } = VisualStyle.Office2007Blue;
        /// <summary>
        /// Stored only. The picker's own border is drawn whatever this holds, unlike the C1 date
        /// edit.
        /// </summary>
        public BorderStyle BorderStyle { get; set; }
        public DropDownCalendar Calendar { get; } = new DropDownCalendar();
        public void BeginInit() { }
        public void EndInit() { }
    }
}
