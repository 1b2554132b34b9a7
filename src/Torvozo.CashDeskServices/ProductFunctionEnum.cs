/*
 * Product functions whose right is asked through IProductOperationService.GetProductRight. Values
 * 0 to 4 are explicit, and FirstQuantity to IsOpen follow as 5 to 10.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- ProductFunctionEnum --------------------------
	public enum ProductFunctionEnum
	{
		PriceCategorySelection = 0,
		DepositSelection = 1,
		AdditionalProductQuantitySelection = 2,
		AdditionalProductQuantityModification = 3,
		AdditionalProductUnitPriceSelection = 4,
		FirstQuantity,
		SecondQuantity,
		UnitPriceVariation,
		Deposit,
		OutOfValidityProductsSale,
		IsOpen,
	} //ProductFunctionEnum
}
