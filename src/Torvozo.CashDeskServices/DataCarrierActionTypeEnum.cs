/*
 * Six action kinds for a data carrier, valued zero to five in order.
 */
namespace Torvozo.CashDeskServices
{
	public enum DataCarrierActionTypeEnum
	{
		Immediate,
		ProductOperationWizard,
		ImmediateNoConfirmationNoReload,
		NoOperation,
		NonTransactioned,
		OperationMacro,
	}
}
