using Torvozo.ConfiguratorPresentationLayer.PreferenceManagement;
using Torvozo.ConfiguratorServices;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.ConfiguratorPresentationLayer.CashDeskManagement;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using Torvozo.ConfiguratorPresentationLayer.SharedPropertyPads;
using System.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.ConfiguratorApplication
{
    /// <summary>
    /// Rappresenta una Preference di livello Utente.
    /// </summary>
    internal class PreferenceUser : Preference
    {
        /// <summary>
        /// Inizializza una nuova instanza.
        /// </summary>
        /// <param name="windowManagerOwner">Window manager owner</param>
        /// <param name="login">Login</param>
        /// <param name="preferenceView">PreferenceView</param>
        public PreferenceUser(
            IWindowManager windowManagerOwner,
            LoginView login,
            PreferenceView preferenceView) : base(windowManagerOwner, login, preferenceView)
        { }

        /// <summary>
        /// Definisce il Livello al quale fa riferimento la Preference.
        /// </summary>
        public SettingsLevelEnum Level
        {
            // Always User. This must agree with SettingsLevelEnum.User, the level GetObject checks
            // to pick this class, and with CreateNewUserPreference in AddNewObject.
            get { return SettingsLevelEnum.User; }
        }
    }
}
