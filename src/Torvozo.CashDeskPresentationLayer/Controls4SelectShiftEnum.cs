/*
 * Bit flags naming shift selection options and controls; all eight bits together give 0x00FF.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4SelectShiftEnum : int
    {
        None = 0,

        GoBackAfterAction = 0x0001,

        CancelAdjustments = 0x0002,

        UpdateAccountingDate = 0x0004,

        CreateEmptyClosedShift = 0x0008,
        AccountingDate = 0x0010,
        OpenDate = 0x0020,
        ExecutionDate = 0x0040,
        AdjustCancel = 0x0080,
    }
}
