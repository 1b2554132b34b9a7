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

        ChangeShortage = 0x0008,

        /// <summary>
        /// The payment types offered are shown.
        /// </summary>
        UseAvailablePaymentTypes = 0x0010,

        /// <summary>
        /// The payment type can be chosen.
        /// </summary>
        UsePaymentType = 0x0020,

        /// <summary>
        /// The amount can be entered.
        /// </summary>
        UseAmount = 0x0040,

        /// <summary>
        /// The number of documents is shown.
        /// </summary>
        DocumenTypeVisible = 0x0080
    }
}
