using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Orders and their payments on top of the object pad questions: creation, the order captured
    /// at the cash desk, operations, mass orders, conformity reports, rights, choice lists, the
    /// hidden and disabled parts of the order window, and the production of letters and labels.
    /// </summary>
    public interface IOrderService : IObjectPadService
    {
        OrderView CreateNewOrder(LoginView login);
        OrderPaymentView CreateNewOrderPayment(LoginView login);
        OrderView GetCapturedOrder(LoginView login);
        ValidationView SetCapturedOrder(LoginView login, OrderView order);
        OrderOperationView[] GetOrderOperations(LoginView login, OrderView order);
        ValidationView UpdateOrderOperations(LoginView login, OrderView order, OrderOperationView[] operations);
        ValidationView ValidateMassOrder(LoginView login, OrderView order);
        OrderView[] CreateMassOrders(LoginView login, OrderView order, ShortView[] b2cCustomers);
        ReportDocument GetMassOrdersErrorsReport(LoginView login);
        ReportDocument GetOrderCheckingReport(LoginView login, OrderView order);
        ReportDocument GetOrderOperationCheckingReport(LoginView login, OrderOperationView orderOperation);
        ReportDocument GetOrderOperationItemCheckingReport(LoginView login, OrderOperationItemView orderOperationItem);
        ValidationView GetOrderRight(LoginView login, OrderView order, OrderFunctionEnum function);
        ValidationView GetOrderPaymentRight(LoginView login, OrderPaymentView orderPayment, OrderPaymentFunctionEnum function);
        ShortView[] GetListItem(LoginView login, OrderView order, OrderDataListEnum dataList);
        ShortView[] GetListItem(LoginView login, OrderPaymentView orderPayment, OrderPaymentDataListEnum dataList);
        AvailableProperties4OrderWindow GetHiddenProperties(LoginView login, OrderView order);
        AvailableProperties4OrderWindow GetDisabledProperties(LoginView login, OrderView order);
        ValidationView ProduceLettersAndLabels(LoginView login, OrderLetterAndLabelEnum letterAndLabel, string[] orderIds, bool manual);
    }
}
