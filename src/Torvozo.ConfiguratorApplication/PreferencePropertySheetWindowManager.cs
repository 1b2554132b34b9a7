/*
 * Opens the property sheet for the current preference. The constructor fetches it from the
 * preference service and wraps it in the Preference subclass for its settings level. That object
 * becomes the only selected object, and a preference sheet is created from its short view,
 * honouring forceReadOnly. If the service returns no preference, nothing is selected and no sheet
 * is created. The sheet created here is disposed with the manager.
 */
using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;

namespace Torvozo.ConfiguratorApplication
{
    /// <summary>
    /// Specify Window Manager for Properties Sheets displayed in Preference Window Manager.
    /// </summary>
    public class PreferencePropertySheetWindowManager : Torvozo.Application.PropertySheetWindowManager
    {
        private PropertySheetPreference _propertySheetControl;

        public PreferencePropertySheetWindowManager(LoginView login, bool forceReadOnly) : base(login, HelperClass.PreferenceSecondaryWindowManager)
        {
            PreferenceView pView = PreferenceServiceManager.MyInstance.GetCurrentPreference(login);
            if (pView != null)
            {
                Preference mPref = null;

                // Cash desk, sale profile and user levels each map to their own Preference
                // subclass.
                switch (pView.Level)
                {
                    case SettingsLevelEnum.CashDesk:
                        mPref = new PreferenceCashDesk(this, login, pView);
                        break;
                    case SettingsLevelEnum.SaleProfile:
                        mPref = new PreferenceSaleProfile(this, login, pView);
                        break;
                    case SettingsLevelEnum.User:
                        mPref = new PreferenceUser(this, login, pView);
                        break;
                }

                SelectedObjects = new IStorableObject[] { mPref };

                // The last argument is passed as false, as the payment-type pad does when
                // navigation is off.
                _propertySheetControl = HelperClass.CreatePropertySheetPreference(this, login, Preference.PreferenceToShortView(mPref), forceReadOnly, false);
                PropertySheetControl = _propertySheetControl;
            }
        }

        protected override void Dispose(bool disposing)
        {
            // The sheet is disposed once, and only on an explicit dispose.
            if (!Disposed && disposing)
            {
                if (_propertySheetControl != null)
                {
                    _propertySheetControl.Dispose();
                }
            }
            base.Dispose(disposing);
        }

    }
}
