/*
 * Bit flags for cash desk window actions held in its manager's EnabledActions, e.g. EditOperation
 * | ViewOperation | DeleteOperation = 0x001C.
 */
using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum EnabledActions4CashDeskWindowEnum : int
    {
        None = 0,

        AddCurrentOperation = 0x0002, 

        EditOperation = 0x0004, 

        ViewOperation = 0x0008, 

        DeleteOperation = 0x0010,

        CancelCurrentOperation = 0x0020,
        TransactionSale = 0x0100,
        AdvanceOperation = 0x0400,
    }
}
