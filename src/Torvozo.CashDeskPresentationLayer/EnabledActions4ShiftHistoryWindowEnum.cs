/*
 * Bit flags held by ShiftHistoryWindowManager.EnabledActions, whose setter raises PropertyChanged
 * only when the combined value differs.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum EnabledActions4ShiftHistoryWindowEnum : int
    {
        None = 0,

        ViewOperation = 0x0001,

        FilterTransaction = 0x0002,

        Cancel = 0x0004,
        ExistFilter = 0x0008,
        ExistSelectedItem = 0x0010,
        ExistSelectedTransaction = 0x0020,
    }
}
