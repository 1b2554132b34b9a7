namespace Torvozo.CashDeskPresentationLayer
{
    using TorvoZo.Windows.Forms;
    using System.Windows.Forms;
    using TorvoZo.Resources.CashDeskServices;

    /// <summary>
    /// Describes an operation type.
    /// </summary>
    public enum OperationTypeEnum
    {
        /// <summary>
        /// The initial sale operation.
        /// </summary>
        SaleOperation,
        /// <summary>
        /// The cancel operation.
        /// </summary>
        CancelOperation,
        /// <summary>
        /// The payment operation.
        /// </summary>
        PaymentOperation,
        /// <summary>
        /// The linked operation.
        /// </summary>
        LinkedOperation,
        Information,
        ProductOperation,
        CustomOperation,
        Product,
        OrderProduct,
        Cancel = CancelOperation,
        Issue,
        Command,
        Refund,
        Payment = PaymentOperation,
    }

    /// <summary>
    /// Describes the operation status.
    /// </summary>
    public enum OperationStatusEnum
    {
        /// <summary>
        /// Indifferent.
        /// </summary>
        Indifferent,
        /// <summary>
        /// Issuing progress is waiting to be processed.
        /// </summary>
        IssuingInWaitingQueue,
        /// <summary>
        /// Issuing progress is in progress.
        /// </summary>                                                                                                             
        IssuingInProgress,
        Done,
        Partial,
        None = Indifferent,
    }
}
