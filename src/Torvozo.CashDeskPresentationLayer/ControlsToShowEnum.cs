/*
 * Plain, non-flag choice of date, time or both; the values are 0, 1 and 2 and are not meant to be
 * combined.
 */
namespace Torvozo.CashDeskPresentationLayer
{
    public enum ControlsToShowEnum
    {
        ControlsForDateOnly = 0,

        ControlsForTimeOnly,

        ControlsForDateAndTime
    }
}
