using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4SelectShiftEnum : int
    {
        None = 0,

        /// <summary>
        /// Single-bit values, so any of these options can be combined in one mask.
        /// </summary>
        GoBackAfterAction = 0x0001,

        CancelAdjustments = 0x0002,

        UpdateAccountingDate = 0x0004,

        CreateEmptyClosedShift = 0x0008
    }
}
