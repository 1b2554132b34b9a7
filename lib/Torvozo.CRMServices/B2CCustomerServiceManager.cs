using System.Collections.Generic;
using System.Reflection;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Forwards the customer questions to the registered services: rights are what all of them
    /// grant, any other answer is the first one given.
    /// </summary>
    public sealed class B2CCustomerServiceManager : ObjectPadServiceManager, IB2CCustomerService
    {
        private static B2CCustomerServiceManager _myInstance;

        private B2CCustomerServiceManager()
        {
        }

        public static B2CCustomerServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new B2CCustomerServiceManager();
                }
                return _myInstance;
            }
        }

        private object Call(MethodBase method, params object[] parameters)
        {
            return ServicesHelper.CallMethod(RegisteredServices, method, parameters);
        }

        public B2CCustomerView CreateNewB2CCustomer(LoginView login) { return (B2CCustomerView)Call(MethodBase.GetCurrentMethod(), login); }
        public B2CCustomerView CreateNewB2BCustomer(LoginView login) { return (B2CCustomerView)Call(MethodBase.GetCurrentMethod(), login); }
        public B2CCustomerView CreateNewB2CCustomerGroup(LoginView login) { return (B2CCustomerView)Call(MethodBase.GetCurrentMethod(), login); }
        public B2CCustomerView CreateNewFastB2CCustomerGroup(LoginView login) { return (B2CCustomerView)Call(MethodBase.GetCurrentMethod(), login); }
        public B2CCustomerView[] CreateNewFastB2CCustomers(LoginView login, B2CCustomerView ownerGroup, int quantity) { return (B2CCustomerView[])Call(MethodBase.GetCurrentMethod(), login, ownerGroup, quantity); }
        public B2CCustomerView[] GetExistingFastChildren(LoginView login, B2CCustomerView ownerGroup) { return (B2CCustomerView[])Call(MethodBase.GetCurrentMethod(), login, ownerGroup); }
        public B2CCustomerView GetFastB2CCustomer(LoginView login, string b2cCustomerId) { return (B2CCustomerView)Call(MethodBase.GetCurrentMethod(), login, b2cCustomerId); }
        public ValidationView UpdateFastB2CCustomers(LoginView login, B2CCustomerView fastB2CCustomerGroup, B2CCustomerView[] previousLinkedFastB2CCustomers, B2CCustomerView[] newLinkedFastB2CCustomers) { return (ValidationView)Call(MethodBase.GetCurrentMethod(), login, fastB2CCustomerGroup, previousLinkedFastB2CCustomers, newLinkedFastB2CCustomers); }
        public B2CCustomerView GetB2CCustomerFromCard(LoginView login, string cardId) { return (B2CCustomerView)Call(MethodBase.GetCurrentMethod(), login, cardId); }
        public ListItemView[] GetB2CCustomerGroups(LoginView login, Dictionary<string, AttributeView> attributes) { return (ListItemView[])Call(MethodBase.GetCurrentMethod(), login, attributes); }
        public ValidationView GetB2CCustomerRight(LoginView login, B2CCustomerView b2cCustomer, B2CCustomerFunctionEnum function) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login, b2cCustomer, function); }
        public ShortView[] GetListItem(LoginView login, B2CCustomerDataListEnum dataList) { return (ShortView[])Call(MethodBase.GetCurrentMethod(), login, dataList); }

        /// <summary>
        /// The parts the first answering service names; none when no service answers.
        /// </summary>
        public AvailableProperties4B2CCustomerWindow GetHiddenProperties(LoginView login, B2CCustomerView b2cCustomer) { return ToProperties(Call(MethodBase.GetCurrentMethod(), login, b2cCustomer)); }
        public AvailableProperties4B2CCustomerWindow GetDisabledProperties(LoginView login, B2CCustomerView b2cCustomer) { return ToProperties(Call(MethodBase.GetCurrentMethod(), login, b2cCustomer)); }

        public ReportDocument GetSaleHistoryReport(LoginView login, ShortView b2cCustomer) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer); }
        public ReportDocument GetRideHistoryReport(LoginView login, ShortView b2cCustomer) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer); }
        public ReportDocument GetOrderHistoryReport(LoginView login, ShortView b2cCustomer) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer); }
        public ReportDocument GetMilesHistoryReport(LoginView login, ShortView b2cCustomer) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer); }
        public ReportDocument GetFamilyMembersReport(LoginView login, B2CCustomerView b2cCustomer) { return (ReportDocument)Call(MethodBase.GetCurrentMethod(), login, b2cCustomer); }

        private static AvailableProperties4B2CCustomerWindow ToProperties(object answer)
        {
            return (answer is AvailableProperties4B2CCustomerWindow) ? (AvailableProperties4B2CCustomerWindow)answer : AvailableProperties4B2CCustomerWindow.None;
        }
    }
}
