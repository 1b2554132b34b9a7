/*
 * Declares the extra data held on a payment operation: the attribute types it can carry,
 * validating, adding, removing and listing attribute values, and an amount variation. Every member
 * except GetPaymentAttributeType takes the login, shift, transaction and payment operation, so
 * attributes are read and written per payment operation.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IPaymentAdditionalDataService {
        Torvozo.Services.AttributeTypeView[] GetPaymentAttributeTypes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation);
        /// <summary>
        /// Looks up a single type by id with only a login, independent of any payment operation.
        /// </summary>
        Torvozo.Services.AttributeTypeView GetPaymentAttributeType(Torvozo.CashDeskServices.LoginView login, string attributeTypeId);
        /// <summary>
        /// ValidatePaymentAttribute and AddPaymentAttribute take the same arguments, so a value can
        /// be checked with the first before it is added with the second.
        /// </summary>
        Torvozo.Services.ValidationView ValidatePaymentAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation, Torvozo.Services.AttributeView attribute);
        Torvozo.Services.ValidationView AddPaymentAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation, Torvozo.Services.AttributeView attribute);
        Torvozo.Services.ValidationView RemovePaymentAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation, Torvozo.Services.AttributeView attribute);
        Torvozo.Services.AttributeView[] GetPaymentAttributes(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation);
        /// <summary>
        /// The amount variation is described by a NumericAttributeTypeView but passed to
        /// SetPaymentAmountVariation as an ordinary AttributeView. There is no getter for the value
        /// itself, unlike GetProductUnitPriceVariation in IProductAdditionalDataService.
        /// </summary>
        Torvozo.Services.NumericAttributeTypeView GetPaymentAmountVariationType(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation);
        Torvozo.Services.ValidationView SetPaymentAmountVariation(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation, Torvozo.Services.AttributeView amountVariation);
    }
}
