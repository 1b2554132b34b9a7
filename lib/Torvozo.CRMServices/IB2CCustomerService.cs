using System.Collections.Generic;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Customers (persons, companies, groups) on top of the object pad questions: creation, the
    /// quick members of a group, rights, choice lists, the hidden and disabled parts of the
    /// customer window, and the history reports.
    /// </summary>
    public interface IB2CCustomerService : IObjectPadService
    {
        B2CCustomerView CreateNewB2CCustomer(LoginView login);
        B2CCustomerView CreateNewB2BCustomer(LoginView login);
        B2CCustomerView CreateNewB2CCustomerGroup(LoginView login);
        B2CCustomerView CreateNewFastB2CCustomerGroup(LoginView login);
        B2CCustomerView[] CreateNewFastB2CCustomers(LoginView login, B2CCustomerView ownerGroup, int quantity);
        B2CCustomerView[] GetExistingFastChildren(LoginView login, B2CCustomerView ownerGroup);
        B2CCustomerView GetFastB2CCustomer(LoginView login, string b2cCustomerId);
        ValidationView UpdateFastB2CCustomers(LoginView login, B2CCustomerView fastB2CCustomerGroup, B2CCustomerView[] previousLinkedFastB2CCustomers, B2CCustomerView[] newLinkedFastB2CCustomers);
        B2CCustomerView GetB2CCustomerFromCard(LoginView login, string cardId);
        ListItemView[] GetB2CCustomerGroups(LoginView login, Dictionary<string, AttributeView> attributes);
        ValidationView GetB2CCustomerRight(LoginView login, B2CCustomerView b2cCustomer, B2CCustomerFunctionEnum function);
        ShortView[] GetListItem(LoginView login, B2CCustomerDataListEnum dataList);
        AvailableProperties4B2CCustomerWindow GetHiddenProperties(LoginView login, B2CCustomerView b2cCustomer);
        AvailableProperties4B2CCustomerWindow GetDisabledProperties(LoginView login, B2CCustomerView b2cCustomer);
        ReportDocument GetSaleHistoryReport(LoginView login, ShortView b2cCustomer);
        ReportDocument GetRideHistoryReport(LoginView login, ShortView b2cCustomer);
        ReportDocument GetOrderHistoryReport(LoginView login, ShortView b2cCustomer);
        ReportDocument GetMilesHistoryReport(LoginView login, ShortView b2cCustomer);
        ReportDocument GetFamilyMembersReport(LoginView login, B2CCustomerView b2cCustomer);
    }
}
