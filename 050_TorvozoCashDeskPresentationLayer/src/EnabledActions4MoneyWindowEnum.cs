using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum EnabledActions4MoneyWindowEnum : int
    {
        None = 0,

        /// <summary>
        /// One bit per action, so any set of them can be enabled together.
        /// </summary>
        ChangeInPayment = 0x0001,

        ChangeOutPayment = 0x0002,

        ChangeOverage = 0x0004, 

        ChangeShortage = 0x0008
    }
}
