/*
 * Edits three cash-desk preferences: the online-status check interval and the deadline before
 * production, both in minutes, and dynamic pricing. The constructor copies them from a
 * PreferencesView into the window. IsPreferencesValid writes the edited values back into that same
 * view through GetUpdatedPreferencesView before the preferences service checks it. There is no
 * rollback, so the caller's view holds the edited values whether or not validation succeeds.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    public class PreferencesWindowManager : CashDeskPresentationLayer.PreferencesWindowManager
    {
        #region Constructors

        public PreferencesWindowManager()
            : this(null)
        {
        }

        public PreferencesWindowManager(PreferencesView preferences)
        {
            // Touch mode is enabled unless the service returns a right whose value is false; a
            // null right counts as allowed.
            var validationView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();

            UseTouchScreenExtension = validationView == null || validationView.Value;
            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            ControlHeader = string.Empty;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            DefinitionImage = _defaultImage;

            // Without a view the three inputs keep their base class defaults, and
            // GetUpdatedPreferencesView later returns null.
            _preferencesView = preferences;
            if (_preferencesView != null)
            {
                CheckOnLineStatusInMinutes = _preferencesView.CheckOnLineStatusInMinutes;
                DeadlineBeforeProductionInMinutes = _preferencesView.DeadlineBeforeProductionInMinutes;
                IsDynamicPricing = _preferencesView.IsDynamicPricing;
            }

            DialogResult = DialogResult.Cancel;
        }

        #endregion

        #region Private Methods

        private enum LocalizationEnum
        {
            TitleText = 1,
            DefinitionText = 2
        }

        private readonly Icon _defaultIcon = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences");
        private readonly Image _defaultImage = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CashDeskPreferences", 32, 32);
        private const int _cLocalizationDomain = 66;
        private readonly PreferencesView _preferencesView;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_defaultIcon != null)
                {
                    _defaultIcon.Dispose();
                }

                if (_defaultImage != null)
                {
                    _defaultImage.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #endregion Private Methods

        #region Internal Methods

        public override PreferencesValidityEnum IsPreferencesValid()
        {
            if (Disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }

            // The view is updated in place before validation, so even a rejected attempt leaves
            // the new values in it.
            var validationView = PreferencesServiceManager.MyInstance.ValidatePreferences(GetUpdatedPreferencesView());
            if (validationView != null && validationView.Value != PreferencesValidationValueEnum.Valid)
            {
                // The message is raised for any non-Valid result, with the window title as
                // caption, but only InvalidValues changes the value returned.
                OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(validationView.Message, TitleText, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.ExclamationMark));
            }

            // A null validation result means success. Any failure value other than InvalidValues
            // also returns Valid once its message has been raised.
            if (validationView == null)
            {
                return PreferencesValidityEnum.Valid;
            }

            var validationValue = validationView.Value;

            if (validationValue == PreferencesValidationValueEnum.InvalidValues)
            {
                return PreferencesValidityEnum.InvalidValues;
            }

            return PreferencesValidityEnum.Valid;
        }

        /// <summary>
        /// Pushes the three current inputs into the view held since construction and returns that
        /// same object, not a new one; returns null if the window was created without a view.
        /// </summary>
        public PreferencesView GetUpdatedPreferencesView()
        {
            if (_preferencesView == null)
            {
                return null;
            }

            _preferencesView.CheckOnLineStatusInMinutes = CheckOnLineStatusInMinutes;
            _preferencesView.DeadlineBeforeProductionInMinutes = DeadlineBeforeProductionInMinutes;
            _preferencesView.IsDynamicPricing = IsDynamicPricing;
            
            return _preferencesView;
        }

        #endregion Internal Methods
    }
}
