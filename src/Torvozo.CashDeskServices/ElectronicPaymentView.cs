/*
 * Serializable result of an electronic payment step holding an ElectronicPaymentStatusEnum status
 * and a message; with no arguments the status is NotHandled, and whenever no message is given it
 * is the empty string.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    [Serializable]
    public class ElectronicPaymentView : BaseView
    {
        public ElectronicPaymentView()
            : this(ElectronicPaymentStatusEnum.NotHandled)
        {
        }

        public ElectronicPaymentView(ElectronicPaymentStatusEnum status)
            : this(status, String.Empty)
        {
        }

        public ElectronicPaymentView(ElectronicPaymentStatusEnum status, string message)
        {
            Status = status;
            Message = message;
        }

        #region Status

        /// <summary>
        /// One of <see cref="ElectronicPaymentStatusEnum"/>
        /// </summary>
        public ElectronicPaymentStatusEnum Status { get; set; }

        #endregion

        #region Message

        /// <summary>
        /// An additional info of payment
        /// </summary>
        public string Message { get; set; }

        #endregion
    }
}
