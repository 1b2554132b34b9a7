/*
 * Holds the localization identifiers for the order property sheet, which is declared as a partial
 * class. The enum numbers category captions, property captions, button tooltips, status and
 * delivery mode labels, and marks an error with -1.
 */
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.CRMServices;
using Torvozo.Internationalization;
using Torvozo.Helpers;
namespace Torvozo.CRMApplication
{
	/// <summary>
	/// Manages the property sheet controls for orders, delivers different types of instances
	/// </summary>
	internal partial class PropertySheetOrder : Torvozo.Application.PropertySheetControl
	{
		#region LocalizationEnum
		/// <summary>
		/// Every member has an explicit value, so inserting a member does not renumber the others;
		/// categories take 0 to 7, and properties and texts start at 8.
		/// </summary>
		private enum LocalizationEnum {
			Error = -1,
			//categories
			Features = 0,
            Operations = 1,
			Identification = 2, 
			OrderStatus = 3, 
			OrderDelivery = 4, 
			B2CCustomer = 5,
			B2BCustomer = 6,
			Voucher = 7,
			//properties
			OrderId = 8,
			ExternalRef = 9,
			OrderSource = 10,
			OrderDate = 11,
			RegistrationDate = 12,
			Status = 13,
			Comment = 14,
			ReasonRejection = 15,
			IssuingDate = 16,
			DeliveryDate = 17,
			DeliveryDateUnknown = 18,
			Location = 19,
			Contact = 20,
			HomeAddress = 21,
			ZipCode = 22,
			Town = 23,
			Country = 24,
			ButtonEditOperationsToolTipText = 25,
			ButtonEditB2CCustomerToolTipText = 26,
			ButtonSetConformityToolTipText = 27,
			/// <summary>
			/// 28 is not used; values continue at 29.
			/// </summary>
			AmountTaxFree = 29,
			TaxAmount = 30,
			AmountWithTax = 31,
			StatusPending = 32,
			StatusClosed = 33,
			StatusArchived = 34,
			ConformityStatus = 35,
			DeliveryMode = 36,
			DeliveryModeHome = 37,
			DeliveryModeUndefined = 38,
			DeliveryModePickup = 39,
			ConformityGlossaryDefinition = 40,
			ButtonSetConformityCheckedToolTipText = 41,
			ButtonSetConformityUnCheckedToolTipText = 42,
			ButtonSetConformityBlockedToolTipText = 43
		}
		#endregion
    }
}
