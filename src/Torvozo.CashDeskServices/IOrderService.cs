/*
 * Declares lookups by string id for orders and order payments, each as a full view or a ShortView
 * summary. It also declares calls that move data between an order or order payment and the shift
 * and transaction, and a check on an order that returns a ValidationView.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IOrderService {
        
        Torvozo.CashDeskServices.OrderView GetOrder(Torvozo.CashDeskServices.LoginView login, string orderId);
        
        Torvozo.Services.ShortView GetOrderShortView(Torvozo.CashDeskServices.LoginView login, string orderId);
        
        Torvozo.CashDeskServices.OrderPaymentView GetOrderPayment(Torvozo.CashDeskServices.LoginView login, string orderPaymentId);
        
        Torvozo.Services.ShortView GetOrderPaymentShortView(Torvozo.CashDeskServices.LoginView login, string orderPaymentId);
        
        /// <summary>
        /// UpdateOrderFromShift and UpdateShiftFromOrder take identical parameter lists, so only
        /// the name tells whether the order or the shift is the target.
        /// </summary>
        Torvozo.Services.ValidationView UpdateOrderFromShift(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.OrderView order);

        Torvozo.Services.ValidationView UpdateShiftFromOrder(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.OrderView order);
        
        /// <summary>
        /// Order payments only flow into the shift: no member updates an order payment from the
        /// shift.
        /// </summary>
        Torvozo.Services.ValidationView UpdateShiftFromOrderPayment(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.OrderPaymentView orderPayment);
        
        Torvozo.Services.ValidationView IsQuoteAndMailable(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.OrderView order);
    }
}
