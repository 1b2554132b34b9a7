/*
 * Contract for business customer handling at the cash desk: checking rights, listing and choosing
 * customers, attaching one to a transaction and changing a transaction's customer. Rights and
 * validations answer with ValidationView, while ModifyTransactionB2BCustomer returns a
 * TransactionView. Customer lookup by id needs only the login; the rest also take shift and
 * transaction context.
 */
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	public interface IB2BCustomerService
	{
		ValidationView GetB2BCustomerRight(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerFunctionEnum function);
		B2BCustomerView[] GetB2BCustomers(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		B2BCustomerView GetPreferredB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation);
		B2BCustomerView GetB2BCustomer(LoginView login, string b2bCustomerId);
		ValidationView ValidateB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer);
		ValidationView SetTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, ProductOperationView productOperation, B2BCustomerView b2bCustomer);
		ValidationView GetTransactionPriceCategoryModificationRight(LoginView login, ShiftView shift, TransactionView transaction);
		ValidationView ValidateTransactionB2BCustomerModification(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer);
		/// <summary>
		/// Overload that also carries a price category and a voucher string alongside the new
		/// customer.
		/// </summary>
		ValidationView ValidateTransactionB2BCustomerModification(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer, PriceCategoryView priceCategory, string voucher);
		TransactionView ModifyTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer);
		/// <summary>
		/// Same extension as the validation overload: price category and voucher travel with the
		/// customer.
		/// </summary>
		TransactionView ModifyTransactionB2BCustomer(LoginView login, ShiftView shift, TransactionView transaction, B2BCustomerView b2bCustomer, PriceCategoryView priceCategory, string voucher);
		AttributeTypeView[] GetTransactionB2BCustomerModificationAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToModify);
		/// <summary>
		/// Takes both the current transaction and the one being modified, and answers with an
		/// attribute type array rather than a validation.
		/// </summary>
		AttributeTypeView[] SetTransactionB2BCustomerModificationAttribute(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToModify, AttributeView attribute);
	}
}
