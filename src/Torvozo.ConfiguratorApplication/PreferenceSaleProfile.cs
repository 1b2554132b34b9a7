using Torvozo.ConfiguratorPresentationLayer.PreferenceManagement;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using System.Windows.Forms;
using Torvozo.ConfiguratorPresentationLayer.SharedPropertyPads;
using Torvozo.PresentationLayer;

namespace Torvozo.ConfiguratorApplication
{
    /// <summary>
    /// Rappresenta una Preference di livello SaleProfile.
    /// </summary>
    internal class PreferenceSaleProfile : Preference
    {

        /// <summary>
        /// All state is held by the Preference base class. Only the level is fixed here.
        /// </summary>
        public PreferenceSaleProfile(
            IWindowManager windowManagerOwner,
            LoginView login,
            PreferenceView preferenceView) : base(windowManagerOwner, login, preferenceView)
        { }

        /// <summary>
        /// Definisce il Livello al quale fa riferimento la Preference.
        /// </summary>
        public SettingsLevelEnum Level
        {
            // Always SaleProfile. This must match the level that GetObject checks before it builds
            // this type.
            get { return SettingsLevelEnum.SaleProfile; }
        }
    }
}
