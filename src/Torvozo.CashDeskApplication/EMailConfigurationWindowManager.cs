/*
 * Sets up the e-mail configuration dialog from a configuration view and checks the values the user
 * entered before they are kept. The constructor chooses the touch-screen mode, loads the localized
 * title and definition texts and this instance's icon and image, and copies the seven mail
 * settings from the view into the window. IsEMailConfigurationValid writes the window's values
 * back into that same view and has the e-mail service validate it. On failure it restores every
 * writable property from a reflection snapshot, raises the service's message and maps the failure
 * to the presentation layer's result.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using Object = System.Object;

namespace Torvozo.CashDeskApplication
{
    #region Enums ***************************************************************

    #endregion

    #region Classes =============================================================

    #region EMailConfigurationWindowManager -----------------------------------------

    public class EMailConfigurationWindowManager : PresentationLayer.EMailConfigurationWindowManager
    {
        #region Consts ------------------------------------------------------------

        /// <summary>
        /// Text domain passed to every lookup in FindMessage; the enum value supplies the text
        /// number inside it.
        /// </summary>
        private const int _cLocalizationDomain = 58;

        #endregion

        #region Fields ------------------------------------------------------------

        /// <summary>
        /// The same view object the caller passed in, so values written into it during a successful
        /// validation stay visible to the caller.
        /// </summary>
        private readonly EMailConfigurationView _eMailConfigurationView;

        #endregion

        #region Business Methods --------------------------------------------------

        /// <summary>
        /// Casts the enum to its text number, e.g. TitleText reads number 0 and DefinitionText
        /// number 1 in domain 58.
        /// </summary>
        private static String FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (Int32)localizationNumber);
        }

        #region Enums -------------------------------------------------------------

        /// <summary>
        /// Members use the default numbering from 0, so their order decides which stored text each
        /// reads; reordering them changes every lookup.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText,
            DefinitionText,
            EMailConfigurationIsWrong
        }

        #endregion

        #endregion

        #region Constructors and Destructor ---------------------------------------

        /// <summary>
        /// Field initializers run before the base constructor and the constructor body, so both
        /// resources exist when the body assigns them; Dispose releases them.
        /// </summary>
        private Icon _defaultIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.At-Configuration");
        private Image _defaultImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.At-Configuration", 32, 32);

        /// <summary>
        /// Builds the window with no view and no extra header, so none of the mail fields is filled
        /// in.
        /// </summary>
        public EMailConfigurationWindowManager() : this(null, null) { }

        public EMailConfigurationWindowManager(EMailConfigurationView eMailConfigurationView, String additionalInfo)
            : base()
        {
            ValidationView touchScreenRightsView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // Touch-screen support is on when the service returns no right at all or a right whose
            // Value is true; only an explicit false turns it off.
            this.UseTouchScreenExtension = touchScreenRightsView == null || touchScreenRightsView.Value;

            this.TitleIcon = this._defaultIcon;
            this.TitleText = FindMessage(LocalizationEnum.TitleText);
            // The header stays empty unless a view is given and additionalInfo is neither null nor
            // empty.
            this.ControlHeader = String.Empty;
            this.DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            this.DefinitionImage = _defaultImage;

            this._eMailConfigurationView = eMailConfigurationView;
            if (this._eMailConfigurationView != null)
            {
                if (!String.IsNullOrEmpty(additionalInfo))
                {
                    this.ControlHeader = additionalInfo;
                }

                // Loads the stored settings into the window so the user edits the existing values.
                this.ShipperAddress = this._eMailConfigurationView.ShipperAddress;
                this.SMTPServerAddress = this._eMailConfigurationView.SMTPServerAddress;
                this.SMTPPortNumber = this._eMailConfigurationView.SMTPPortNumber;
                this.Login = this._eMailConfigurationView.Login;
                this.Password = this._eMailConfigurationView.Password;
                this.UseSSLEncryption = this._eMailConfigurationView.UseSSLEncryption;
                this.FeedbackEMailAddress = this._eMailConfigurationView.FeedbackEMailAddress;
            }

            // The dialog reports Cancel unless something sets another result later.
            this.DialogResult = DialogResult.Cancel;
        }

        protected override void Dispose(Boolean disposing)
        {
            if (disposing)
            {
                if (this._defaultIcon != null)
                {
                    this._defaultIcon.Dispose();
                }
				if (this._defaultImage != null)
				{
					this._defaultImage.Dispose();
				}
			}
			base.Dispose(disposing);
		}

        #endregion

        #region Methods -----------------------------------------------------------

        public override EMailConfigurationValidityEnum IsEMailConfigurationValid()
        {
            // The caller's cursor is kept so each exit path can put it back after the wait cursor.
            Cursor currentCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            Dictionary<PropertyInfo, Object> currentValues = new Dictionary<PropertyInfo, Object>();
            // Snapshot of every public instance property of the view's runtime type, used to roll
            // the view back if validation fails.
            PropertyInfo[] properties = this._eMailConfigurationView.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);

            if ((properties != null) && (properties.Length > 0))
            {
                foreach (PropertyInfo property in properties)
                {
                    currentValues[property] = property.GetValue(this._eMailConfigurationView, null);
                }
            }

            // The window's values go into the shared view because the service validates the view
            // object, not the window.
            this._eMailConfigurationView.ShipperAddress = this.ShipperAddress;
            this._eMailConfigurationView.SMTPServerAddress = this.SMTPServerAddress;
            this._eMailConfigurationView.SMTPPortNumber = this.SMTPPortNumber;
            this._eMailConfigurationView.Login = this.Login;
            this._eMailConfigurationView.Password = this.Password;
            this._eMailConfigurationView.UseSSLEncryption = this.UseSSLEncryption;
            this._eMailConfigurationView.FeedbackEMailAddress = this.FeedbackEMailAddress;   

            EMailConfigurationValidationView missigFillValidationView = EMailServiceManager.MyInstance.ValidateEMailConfiguration(_eMailConfigurationView);
            // A null result from the service is handled the same as Valid.
            if (missigFillValidationView != null && missigFillValidationView.Value != EMailConfigurationValidationValueEnum.Valid)
            {
                if ((properties != null) && (properties.Length > 0))
                {
                    foreach (PropertyInfo property in properties)
                    {
                        // Read-only properties were captured but cannot be written back, so they
                        // are skipped.
                        if (property.CanWrite)
                        {
                            property.SetValue(this._eMailConfigurationView, currentValues[property], null);
                        }
                    }
                }

                // The view is rolled back and the cursor reset before the message request is
                // raised, so the message appears with the normal cursor.
                this.DialogResult = DialogResult.Cancel;
                this.Cursor = currentCursor;
                this.OnStandardMessageBoxRequired(new StandardMessageBoxEventArgs(missigFillValidationView.Message, this.TitleText, StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Error));

                // Maps each service failure onto the matching value of the presentation layer's
                // enum.
                switch (missigFillValidationView.Value)
                {
                    case EMailConfigurationValidationValueEnum.MissingEMailAddressFeedback:
                        return EMailConfigurationValidityEnum.MissingEMailAddressFeedback;
                    case EMailConfigurationValidationValueEnum.MissingEMailAddressShipper:
                        return EMailConfigurationValidityEnum.MissingEMailAddressShipper;
                    case EMailConfigurationValidationValueEnum.MissingLogin:
                        return EMailConfigurationValidityEnum.MissingLogin;
                    case EMailConfigurationValidationValueEnum.MissingPassword:
                        return EMailConfigurationValidityEnum.MissingPassword;
                    case EMailConfigurationValidationValueEnum.MissingPort:
                        return EMailConfigurationValidityEnum.MissingPort;
                    case EMailConfigurationValidationValueEnum.MissingSMTPServer:
                        return EMailConfigurationValidityEnum.MissingSMTPServer;
                }
            }

            this.Cursor = currentCursor;
            return EMailConfigurationValidityEnum.Valid;
        }

        #endregion
    }

    #endregion

    #endregion
}
