using System;

namespace Torvozo.Services
{
    /// <summary>
    /// A filter on dates: the objects from MinValue to MaxValue (DateTime.MinValue to
    /// DateTime.MaxValue: no restriction).
    /// </summary>
    [Serializable]
    public class DateRangeFilterView : FilterView
    {
        public DateTime MinValue { get; set; }
        public DateTime MaxValue { get; set; }
    }

    /// <summary>
    /// A filter on numbers: the objects from MinValue to MaxValue.
    /// </summary>
    [Serializable]
    public class NumericRangeFilterView : FilterView
    {
        public double MinValue { get; set; }
        public double MaxValue { get; set; }
    }

    /// <summary>
    /// A filter on a picked object (null: no restriction).
    /// </summary>
    [Serializable]
    public class ShortViewFilterView : FilterView
    {
        public new ShortView Value
        {
            get { return base.Value as ShortView; }
            set { base.Value = value; }
        }
    }

    /// <summary>
    /// A filter on a text (empty: no restriction).
    /// </summary>
    [Serializable]
    public class StringFilterView : FilterView
    {
        public new string Value
        {
            get { return base.Value as string; }
            set { base.Value = value; }
        }
    }
}
