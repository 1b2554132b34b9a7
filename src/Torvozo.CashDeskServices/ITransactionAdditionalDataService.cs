/*
 * Declares the additional data attached to a transaction as typed attributes. Callers can list the
 * allowed attribute types, look one up by id, and validate, add, remove and list the attributes
 * themselves.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.ITransactionAdditionalDataService --------------------------
	public interface ITransactionAdditionalDataService
	{
		Torvozo.Services.AttributeTypeView[] GetTransactionAttributeTypes(LoginView login, ShiftView shift, TransactionView transaction);
		/// <summary>
		/// Lookup by id with only the login, unlike the other members, which need the shift and
		/// transaction.
		/// </summary>
		Torvozo.Services.AttributeTypeView GetTransactionAttributeType(LoginView login, string attributeTypeId);
		/// <summary>
		/// Checks one attribute; AddTransactionAttribute and RemoveTransactionAttribute take the
		/// same arguments and also answer with a ValidationView.
		/// </summary>
		Torvozo.Services.ValidationView ValidateTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, Torvozo.Services.AttributeView attribute);
		Torvozo.Services.ValidationView AddTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, Torvozo.Services.AttributeView attribute);
		Torvozo.Services.ValidationView RemoveTransactionAttribute(LoginView login, ShiftView shift, TransactionView transaction, Torvozo.Services.AttributeView attribute);
		Torvozo.Services.AttributeView[] GetTransactionAttributes(LoginView login, ShiftView shift, TransactionView transaction);
	}
}
