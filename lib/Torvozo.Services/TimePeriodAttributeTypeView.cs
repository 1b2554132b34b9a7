using System;

namespace Torvozo.Services
{
    /// <summary>
    /// A period of time, from its start date to its end date.
    /// </summary>
    [Serializable]
    public class TimePeriodView : BaseView
    {
        public TimePeriodView()
        {
        }

        public TimePeriodView(DateTime startDate, DateTime endDate)
        {
            StartDate = startDate;
            EndDate = endDate;
        }

        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
    }

    /// <summary>
    /// An attribute whose value is a period: the start is chosen within the lower bound and the
    /// end within the greater bound.
    /// </summary>
    [Serializable]
    public class TimePeriodAttributeTypeView : AttributeTypeView
    {
        public TimePeriodView LowerBound { get; set; }
        public TimePeriodView GreaterBound { get; set; }
    }
}
