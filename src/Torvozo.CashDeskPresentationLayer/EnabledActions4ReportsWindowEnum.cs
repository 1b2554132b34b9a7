/*
 * Bit flags for the reports window's mail actions; EMail and SendEMail are separate bits.
 */
using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum EnabledActions4ReportsWindowEnum : int
    {
        None = 0,

        EMail = 0x0001,
        SendEMail = 0x0002,
    }
}
