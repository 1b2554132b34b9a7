using System.Reflection;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Forwards the order questions to the registered services: rights are what all of them
    /// grant, any other answer is the first one given.
    /// </summary>
    public sealed class OrderServiceManager : ObjectPadServiceManager, IOrderService
    {
        private static OrderServiceManager _myInstance;

        private OrderServiceManager()
        {
        }

        public static OrderServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new OrderServiceManager();
                }
                return _myInstance;
            }
        }

        private object Call(MethodBase method, params object[] parameters)
        {
            return ServicesHelper.CallMethod(RegisteredServices, method, parameters);
        }

        private static AvailableProperties4OrderWindow ToProperties(object answer)
        {
            return (answer is AvailableProperties4OrderWindow) ? (AvailableProperties4OrderWindow)answer : AvailableProperties4OrderWindow.None;
        }

        public OrderView CreateNewOrder(LoginView login) { return (OrderView)Call(MethodBase.GetCurrentMethod(), login); }
        public OrderPaymentView CreateNewOrderPayment(LoginView login) { return (OrderPaymentView)Call(MethodBase.GetCurrentMethod(), login); }
        public OrderView GetCapturedOrder(LoginView login) { return (OrderView)Call(MethodBase.GetCurrentMethod(), login); }
        public ValidationView SetCapturedOrder(LoginView login, OrderView order) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, order); }
        public OrderOperationView[] GetOrderOperations(LoginView login, OrderView order) { return (OrderOperationView[])Call(MethodBase.GetCurrentMethod(), login, order); }
        public ValidationView UpdateOrderOperations(LoginView login, OrderView order, OrderOperationView[] operations) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, order, operations); }
        public ValidationView ValidateMassOrder(LoginView login, OrderView order) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, order); }
        public OrderView[] CreateMassOrders(LoginView login, OrderView order, ShortView[] b2cCustomers) { return (OrderView[])Call(MethodBase.GetCurrentMethod(), login, order, b2cCustomers); }
        public ReportDocument GetMassOrdersErrorsReport(LoginView login) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login); }
        public ReportDocument GetOrderCheckingReport(LoginView login, OrderView order) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, order); }
        public ReportDocument GetOrderOperationCheckingReport(LoginView login, OrderOperationView orderOperation) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, orderOperation); }
        public ReportDocument GetOrderOperationItemCheckingReport(LoginView login, OrderOperationItemView orderOperationItem) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, orderOperationItem); }
        public ValidationView GetOrderRight(LoginView login, OrderView order, OrderFunctionEnum function) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login, order, function); }
        public ValidationView GetOrderPaymentRight(LoginView login, OrderPaymentView orderPayment, OrderPaymentFunctionEnum function) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login, orderPayment, function); }
        public ShortView[] GetListItem(LoginView login, OrderView order, OrderDataListEnum dataList) { return (ShortView[])Call(MethodBase.GetCurrentMethod(), login, order, dataList); }
        public ShortView[] GetListItem(LoginView login, OrderPaymentView orderPayment, OrderPaymentDataListEnum dataList) { return (ShortView[])Call(MethodBase.GetCurrentMethod(), login, orderPayment, dataList); }
        public AvailableProperties4OrderWindow GetHiddenProperties(LoginView login, OrderView order) { return ToProperties(Call(MethodBase.GetCurrentMethod(), login, order)); }
        public AvailableProperties4OrderWindow GetDisabledProperties(LoginView login, OrderView order) { return ToProperties(Call(MethodBase.GetCurrentMethod(), login, order)); }
        public ValidationView ProduceLettersAndLabels(LoginView login, OrderLetterAndLabelEnum letterAndLabel, string[] orderIds, bool manual) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, letterAndLabel, orderIds, manual); }
    }
}
