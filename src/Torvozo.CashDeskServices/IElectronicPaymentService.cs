/*
 * Declares the electronic payment calls. InitPaymentTerminal takes only a login, StartPayment
 * produces an ElectronicPaymentView from a payment operation, CheckPayment takes such a view back
 * with the same context, and CancelPayment takes the view without any payment operation.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IElectronicPaymentService {
        
        Torvozo.Services.ValidationView InitPaymentTerminal(Torvozo.CashDeskServices.LoginView login);

        Torvozo.CashDeskServices.ElectronicPaymentView StartPayment(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation);
        
        /// <summary>
        /// Takes an ElectronicPaymentView, such as the one StartPayment or an earlier CheckPayment
        /// returned, and returns a view of the same type.
        /// </summary>
        Torvozo.CashDeskServices.ElectronicPaymentView CheckPayment(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.PaymentOperationView paymentOperation, Torvozo.CashDeskServices.ElectronicPaymentView electronicPayment);
        
        Torvozo.Services.ValidationView CancelPayment(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.ElectronicPaymentView electronicPayment);
    }
}
