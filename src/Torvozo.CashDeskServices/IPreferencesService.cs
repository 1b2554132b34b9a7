/*
 * Declares reading, validating and saving preferences, with a SettingsLevelEnum overload of the
 * getter. The rights check and the modification check take a login, while get, validate and set
 * take none.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IPreferencesService {
        Torvozo.Services.ValidationView GetPreferencesRight(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.PreferencesFunctionEnum function);
        Torvozo.CashDeskServices.PreferencesView GetPreferences();
        Torvozo.CashDeskServices.PreferencesView GetPreferences(Torvozo.Services.SettingsLevelEnum levelToUpdate);
        Torvozo.CashDeskServices.PreferencesValidationView ValidatePreferences(Torvozo.CashDeskServices.PreferencesView preferences);
        Torvozo.Services.ValidationView SetPreferences(Torvozo.CashDeskServices.PreferencesView preferences);
        Torvozo.Services.ValidationView IsPreferencesModificationAllowed(Torvozo.CashDeskServices.LoginView login);
    }
}
