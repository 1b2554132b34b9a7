using System;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// An order: references, dates, status and conformity, customer and company, delivery (mode,
    /// contact, address or location) and total amount.
    /// </summary>
    [Serializable]
    public class OrderView : BaseView
    {
        public string InternalReference { get; set; }
        public string ExternalReference { get; set; }
        public string SourceId { get; set; }
        public DateTime OrderDate { get; set; }
        public DateTime RegistrationDate { get; set; }
        public DateTime IssuingDate { get; set; }
        public OrderStatusEnum Status { get; set; }
        public OrderConformityStatusEnum ConformityStatus { get; set; }
        public string RejectionReasonId { get; set; }
        public string Comment { get; set; }
        public string Voucher { get; set; }
        public string B2CCustomerId { get; set; }
        public string B2BCustomerId { get; set; }
        public OrderDeliveryModeEnum DeliveryMode { get; set; }
        public DateTime DeliveryDate { get; set; }
        public bool DeliveryDateUnknown { get; set; }
        public string DeliveryContactId { get; set; }
        public string LocationId { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string Address3 { get; set; }
        public string Address4 { get; set; }
        public string ZipCode { get; set; }
        public string Town { get; set; }
        public string CountryId { get; set; }
        public decimal TotalAmount { get; set; }
    }

    /// <summary>
    /// An operation of an order: the product sold, its price, amount and tax rate, the customer it
    /// is for, its items, and the main operation it belongs to (none for a main operation).
    /// </summary>
    [Serializable]
    public class OrderOperationView : BaseView
    {
        public OrderOperationProductTypeEnum ProductType { get; set; }
        public string MainOrderOperationId { get; set; }
        public string B2CCustomerId { get; set; }
        public string CurrencyId { get; set; }
        public decimal UnitPrice { get; set; }
        public decimal Amount { get; set; }
        public decimal TaxRate { get; set; }
        public OrderOperationItemView[] Items { get; set; }
    }

    /// <summary>
    /// An item (ticket) of an order operation: the customer it is for, whether it is fulfilled, and
    /// its conformity.
    /// </summary>
    [Serializable]
    public class OrderOperationItemView : BaseView
    {
        public string B2CCustomerId { get; set; }
        public OrderOperationStatusEnum Status { get; set; }
        public OrderConformityStatusEnum ConformityStatus { get; set; }
        public string RejectionReasonId { get; set; }
    }

    /// <summary>
    /// A payment of an order: who pays, how, in which currency, and its dates and status.
    /// </summary>
    [Serializable]
    public class OrderPaymentView : BaseView
    {
        public string InternalReference { get; set; }
        public string ExternalReference { get; set; }
        public string B2CCustomerId { get; set; }
        public string B2BCustomerId { get; set; }
        public string PaymentTypeId { get; set; }
        public string CurrencyId { get; set; }
        public decimal CurrencyAmount { get; set; }
        public DateTime OrderPaymentDate { get; set; }
        public DateTime RegistrationDate { get; set; }
        public DateTime EncashmentDate { get; set; }
        public DateTime ValidityEndDate { get; set; }
        public bool ValidityEndDateUnknown { get; set; }
        public OrderStatusEnum Status { get; set; }
        public string Comment { get; set; }
    }
}
