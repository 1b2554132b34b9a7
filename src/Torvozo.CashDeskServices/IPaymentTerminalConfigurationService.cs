/*
 * Declares reading, validating and saving the payment terminal configuration, with a getter
 * overload that takes a SettingsLevelEnum. The modification check is the only member that takes a
 * login, and the ports are listed as ListItemView entries.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IPaymentTerminalConfigurationService {
        Torvozo.CashDeskServices.PaymentTerminalConfigurationView GetPaymentTerminalConfiguration();
        Torvozo.CashDeskServices.PaymentTerminalConfigurationView GetPaymentTerminalConfiguration(Torvozo.Services.SettingsLevelEnum levelToUpdate);
        Torvozo.CashDeskServices.PaymentTerminalConfigurationValidationView ValidatePaymentTerminalConfiguration(Torvozo.CashDeskServices.PaymentTerminalConfigurationView PaymentTerminalConfiguration);
        Torvozo.Services.ValidationView SetPaymentTerminalConfiguration(Torvozo.CashDeskServices.PaymentTerminalConfigurationView PaymentTerminalConfiguration);
        Torvozo.Services.ValidationView IsPaymentTerminalConfigurationModificationAllowed(Torvozo.CashDeskServices.LoginView login);
        Torvozo.Services.ListItemView[] GetPaymentTerminalConfigurationPorts();
    }
}
