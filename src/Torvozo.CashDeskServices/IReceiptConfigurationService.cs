/*
 * Declares reading, validating and saving the receipt configuration. It also supplies the lists an
 * editor offers for printers, templates, contexts and the addressee and comment capture modes.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.IReceiptConfigurationService --------------------------
	public interface IReceiptConfigurationService
	{
		ReceiptConfigurationView GetReceiptConfiguration();
		/// <summary>
		/// Overload that names the settings level to be updated.
		/// </summary>
		ReceiptConfigurationView GetReceiptConfiguration(Torvozo.Services.SettingsLevelEnum levelToUpdate);
		/// <summary>
		/// Returns a receipt-specific validation view, while SetReceiptConfiguration returns the
		/// general ValidationView.
		/// </summary>
		ReceiptConfigurationValidationView ValidateReceiptConfiguration(ReceiptConfigurationView receiptConfiguration);
		Torvozo.Services.ValidationView SetReceiptConfiguration(ReceiptConfigurationView receiptConfiguration);
		/// <summary>
		/// The only member here that takes a login.
		/// </summary>
		Torvozo.Services.ValidationView IsReceiptConfigurationModificationAllowed(LoginView login);
		ReceiptView GetDefaultReceipt();
		Torvozo.Services.ListItemView[] GetAvailablePrinters();
		Torvozo.Services.ListItemView[] GetAvailableTemplates();
		Torvozo.Services.ListItemView[] GetAvailableContexts();
		Torvozo.Services.ListItemView[] GetAvailableAddresseeCaptureModes();
		Torvozo.Services.ListItemView[] GetAvailableCommentCaptureModes();
	}
}
