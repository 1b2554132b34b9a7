/*
 * Bit flags for actions allowed in the payments window.
 */
using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum EnabledActions4PaymentsWindowEnum : int
    {
        None = 0,

        AddCurrentPayment = 0x0001,

        EditPayment = 0x0002,

        ViewPayment = 0x0004,

        DeletePayment = 0x0008,

        ClickOK = 0x0010,

        ClickCancel = 0x0020,
        /// <summary>
        /// The Can names alias the bits above; CanShowBalance shares 0x0020 with ClickCancel, so
        /// setting either one sets both.
        /// </summary>
        CanShowBalance = ClickCancel,
        CanAddCurrentPayment = AddCurrentPayment,
        CanShowPaymentDetails = ViewPayment,
        CanEditPayment = EditPayment,
        CanDeletePayment = DeletePayment,
        CanCloseTheWindow = ClickOK,
    }
}
