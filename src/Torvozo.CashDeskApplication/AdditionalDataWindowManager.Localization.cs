/*
 * Declares, for the additional-data window manager, a set of numbered text keys: a window title
 * and a definition text for each kind of data entry it handles, plus a header for transaction
 * attributes and an error message for a missing mandatory value.
 */
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
	internal partial class AdditionalDataWindowManager : Torvozo.PresentationLayer.AdditionalDataWindowManager
	{
		#region Constants
		/// <summary>
		/// Each title has an even number and its definition text the next odd number, except 16 and
		/// 17, which hold the header and the error message.
		/// </summary>
		private enum LocalizationEnum
		{
			WindowTitleAdditionalProduct = 0,
			DefinitionTextAdditionalProduct = 1,
			WindowTitleVariableUnitPrice = 2,
			DefinitionTextVariableUnitPrice = 3,
			WindowTitleManualCancellationAttribute = 4,
			DefinitionTextManualCancellationAttribute = 5,
			WindowTitleAttributeTransaction = 6,
			DefinitionTextAttributeTransaction = 7,
			WindowTitleAttributeProduct = 8,
			DefinitionTextAttributeProduct = 9,
			WindowTitleAttributePayment = 10,
			DefinitionTextAttributePayment = 11,
			WindowTitleAttributeB2BCustomer = 12,
			DefinitionTextAttributeB2BCustomer = 13,
			WindowTitleAttributeCancellation = 14,
			DefinitionTextAttributeCancellation = 15,
			HeaderTransactionAttribute = 16,
			AttributeErrorMandatoryValue = 17,
			WindowTitleSaleAttribute = 18,
			DefinitionTextSaleAttribute = 19,
			WindowTitleVariableUnitPriceMilesDiscount = 20,
			DefinitionTextVariableUnitPriceMilesDiscount = 21,
			WindowTitlePackageProduct = 22,
			DefinitionTextPackageProduct = 23,
			WindowTitleVariableAmount = 24,
			DefinitionTextVariableAmount = 25,
		}
		#endregion
	}
}
