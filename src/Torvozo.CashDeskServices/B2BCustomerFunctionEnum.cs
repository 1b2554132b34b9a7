/*
 * Lists the B2B customer functions whose rights can be queried, with some names sharing one
 * numeric value.
 */
namespace Torvozo.CashDeskServices
{
	public enum B2BCustomerFunctionEnum
	{
		/// <summary>
		/// Functions whose rights are queried through GetB2BCustomerRight.
		/// </summary>
		B2BCustomerIsMandatory,
		B2BCustomerSelection,
		B2BCustomerModification,
		B2BCustomerSalesReport,
		B2BCustomerPaymentsOnCreditReport,
		/// <summary>
		/// Shares value 0 with B2BCustomerIsMandatory, so the members after it count on again from
		/// 1.
		/// </summary>
		B2BCustomerMandatory = B2BCustomerIsMandatory,
		B2BCustomer,
		ApplyToTransaction,
		B2BCustomerByCustomerNumber,
		B2BCustomerObjectPad,
		B2BCustomerAdministration,
		B2CCustomerChangeAfterward,
		Create,
	}
}
