/*
 * Contract for reading, validating, adding and removing attributes of a business customer. Most
 * methods take login, shift, transaction and product operation as context alongside the B2B
 * customer; only the single attribute type lookup works from login and an id alone. Validation,
 * add and remove each report through a ValidationView.
 */
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	public interface IB2BCustomerAdditionalDataService
	{
		AttributeTypeView[] GetB2BCustomerAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer);
		AttributeTypeView GetB2BCustomerAttributeType(LoginView login, string attributeTypeId);
		/// <summary>
		/// Shares the parameter list of AddB2BCustomerAttribute, so the same attribute can be
		/// checked before it is added.
		/// </summary>
		ValidationView ValidateB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute);
		ValidationView AddB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute);
		ValidationView RemoveB2BCustomerAttribute(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer, AttributeView attribute);
		AttributeView[] GetB2BCustomerAttributes(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer);
	}
}
