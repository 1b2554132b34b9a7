/*
 * Contract for customer display setup: reading the configuration, optionally for a given settings
 * level, validating it, storing it, initialising the display, and listing types and ports. Ports
 * are requested per display type. Validation returns its own
 * CustomerDisplayConfigurationValidationView, while set, initialise and permission checks use
 * ValidationView.
 */
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
    /// <summary>
	/// ICustomerDisplayConfigurationService.
	/// </summary>
	public interface ICustomerDisplayConfigurationService
    {
        CustomerDisplayConfigurationView GetCustomerDisplayConfiguration();
        CustomerDisplayConfigurationView GetCustomerDisplayConfiguration(SettingsLevelEnum levelToUpdate);
        CustomerDisplayConfigurationValidationView ValidateCustomerDisplayConfiguration(CustomerDisplayConfigurationView CustomerDisplayConfiguration);
        ValidationView SetCustomerDisplayConfiguration(CustomerDisplayConfigurationView CustomerDisplayConfiguration);
        ValidationView InitializeCustomerDisplay(LoginView login, CustomerDisplayConfigurationView CustomerDisplayConfiguration);
        ListItemView[] GetCustomerDisplayConfigurationPorts(CustomerDisplayTypeEnum DisplayType);
        ListItemView[] GetCustomerDisplayTypes();
        ValidationView IsCustomerDisplayConfigurationModificationAllowed(LoginView login);
    }
}
