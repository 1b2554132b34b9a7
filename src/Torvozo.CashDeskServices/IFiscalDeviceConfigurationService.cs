/*
 * Declares reading, validating and saving the fiscal device configuration, plus device setup
 * calls. The getter has an overload that takes a SettingsLevelEnum, and validate and set take the
 * same configuration view. None of these take a login, while InitializeFiscalDevice and the
 * modification check do.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IFiscalDeviceConfigurationService {
        Torvozo.CashDeskServices.FiscalDeviceConfigurationView GetFiscalDeviceConfiguration();
        Torvozo.CashDeskServices.FiscalDeviceConfigurationView GetFiscalDeviceConfiguration(Torvozo.Services.SettingsLevelEnum levelToUpdate);
        Torvozo.CashDeskServices.FiscalDeviceConfigurationValidationView ValidateFiscalDeviceConfiguration(Torvozo.CashDeskServices.FiscalDeviceConfigurationView FiscalDeviceConfiguration);
        Torvozo.Services.ValidationView SetFiscalDeviceConfiguration(Torvozo.CashDeskServices.FiscalDeviceConfigurationView FiscalDeviceConfiguration);
        Torvozo.Services.ValidationView InitializeFiscalDevice(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.FiscalDeviceConfigurationView FiscalDeviceConfiguration);
        Torvozo.Services.ValidationView IsFiscalDeviceConfigurationModificationAllowed(Torvozo.CashDeskServices.LoginView login);
        /// <summary>
        /// Takes a raw native window handle, the only member here tied to a window.
        /// </summary>
        Torvozo.Services.ValidationView ShowServiceDialog(System.IntPtr windowHandle);
        Torvozo.Services.ListItemView[] GetFiscalDeviceConfigurationPorts();
    }
}
