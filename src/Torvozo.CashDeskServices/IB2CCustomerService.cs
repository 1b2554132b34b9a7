/*
 * Contract for private customer access: lookup by id in full or short form, listing and preferred
 * choice within a transaction context, validation, a report, preferred family and e-mail.
 * GetB2CCustomerReport hands back a Crystal Reports ReportDocument, which is why the file
 * references that engine. Preferred family is read and set per customer, the setter taking only a
 * family id.
 */
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	public interface IB2CCustomerService
	{
		B2CCustomerView GetB2CCustomer(LoginView login, string b2CCustomerId);
		ShortView GetB2CCustomerShortView(LoginView login, string b2CCustomerId);
		B2CCustomerView[] GetB2CCustomers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		B2CCustomerView GetPreferredB2CCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		ListAttributeTypeView GetTransactionB2CCustomers(LoginView login, ShiftView shift, TransactionView transaction);
		ValidationView ValidateB2CCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2CCustomerView b2cCustomer);
		ReportDocument GetB2CCustomerReport(LoginView login, string b2cCustomerId);
		FamilyView GetPreferredFamily(LoginView login, B2CCustomerView b2cCustomer);
		ValidationView SetPreferredFamily(LoginView login, B2CCustomerView b2cCustomer, string familyId);
		EMailView GetB2CMail(LoginView login, string b2cCustomerId);
	}
}
