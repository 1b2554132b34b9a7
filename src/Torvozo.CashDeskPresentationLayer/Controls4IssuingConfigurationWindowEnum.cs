/*
 * Bit flags naming controls of the issuing configuration window; the manager's FocusedControl
 * holds one of them to choose the control that receives focus.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4IssuingConfigurationWindowEnum : int
    {
        None = 0,

        UseLocalPrinter = 0x0001, 

        PrinterType = 0x0002,

        PrinterPort = 0x0004,

        UseCoderSharing = 0x0008,

        PrinterServer = 0x0010,

        TicketSoftEject = 0x0080,

        EraseImprintBeforeProduction = 0x0100
    }
}
