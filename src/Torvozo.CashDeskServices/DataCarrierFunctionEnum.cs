/*
 * Two data carrier functions: recycling carriers, or modifying at transaction or operation level.
 */
namespace Torvozo.CashDeskServices
{
	public enum DataCarrierFunctionEnum
	{
		RecycleDataCarriers,
		ModifyOnTransactionOrOperationLevel,
	}
}
