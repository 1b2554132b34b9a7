/*
 * Lets the user edit the trace level of a trace configuration view in a localized dialog. The
 * constructor fills the window's title, description, icon and image from resources and copies the
 * view's current trace level into the window. IsTraceConfigurationValid writes the edited level
 * back into the view and asks the trace service to validate it. If the service rejects it, the
 * method restores the view's writable properties, sets the result to Cancel and shows the
 * service's message.
 */
namespace Torvozo.CashDeskApplication
{
    using System.Collections.Generic;
    using System.Drawing;
    using System.Reflection;
    using TorvoZo.Windows.Forms;
    using Torvozo.Application;
    using Torvozo.CashDeskServices;
    using Torvozo.Internationalization;
    using Torvozo.PresentationLayer;
    using Torvozo.Services;


    using TorvoZo.Resources.CashDeskServices;


    public class TraceConfigurationWindowManager : Torvozo.CashDeskPresentationLayer.TraceConfigurationWindowManager
    {
        #region Constants
        /// <summary>
        /// Text domain that FindMessage passes with each LocalizationEnum value when it looks up
        /// this window's texts.
        /// </summary>
        private const int _cLocalizationDomain = 53;
        #endregion

        #region Instance fields
        private Torvozo.CashDeskServices.TraceConfigurationView _traceConfiguration;
        #endregion

        #region Localization
        private enum LocalizationEnum
        {
      TitleText,
      DefinitionText
        }

        /// <summary>
        /// The enum value cast to int is the message index within domain 53. TitleText is 0 and
        /// DefinitionText is 1, so reordering the enum changes which texts are loaded.
        /// </summary>
        private static string FindMessage(TraceConfigurationWindowManager.LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }
        #endregion

        #region Properties
        /// <summary>
        /// Field initializers run before the constructor body, so the icon and the 32x32 image are
        /// already loaded when the constructor assigns them.
        /// </summary>
        private Icon _defaultIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.Assistance-Configuration");
        private Image _defaultImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.Assistance-Configuration", 32, 32);
        #endregion

        #region Constructors
        public TraceConfigurationWindowManager(Torvozo.CashDeskServices.TraceConfigurationView traceConfiguration)
        {
            ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            // The touch extension is off only when a right is returned and its Value is false. A
            // null right turns it on.
            this.UseTouchScreenExtension = (touchScreenRight == null || touchScreenRight.Value);
            this.TitleIcon = this._defaultIcon;
            this.TitleText = FindMessage(LocalizationEnum.TitleText);
            this.ControlHeader = string.Empty;

            this.DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            this.DefinitionImage = this._defaultImage;

            _traceConfiguration = traceConfiguration;
            // Without a view, the header stays empty and TraceLevel keeps its default.
            if (_traceConfiguration != null) {
                this.ControlHeader = HelperClass.FormatLocalConfigurationHeader();
                this.TraceLevel = _traceConfiguration.TraceLevel;
            }

            // The result starts as Cancel and is reset to Cancel whenever validation fails.
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }
        #endregion

        /// <summary>
        /// Releases the icon and image this instance loaded, and only on explicit disposal. The
        /// base class then finishes cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_defaultIcon != null) { _defaultIcon.Dispose(); }
                if (_defaultImage != null) { _defaultImage.Dispose(); }
            }
            base.Dispose(disposing);
        }

        #region IWindowManager implementation
        public override bool IsTraceConfigurationValid()
        {
            System.Windows.Forms.Cursor cursor = Cursor;
            Cursor = System.Windows.Forms.Cursors.WaitCursor;
            // Snapshot of every public instance property value, taken before the view is modified
            // so a rejected edit can be rolled back.
            Dictionary<PropertyInfo, object> dictTraceConfiguration = new Dictionary<PropertyInfo, object>();
            PropertyInfo[] propTraceConfiguration = _traceConfiguration.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public);
            if (propTraceConfiguration != null && propTraceConfiguration.Length > 0)
            {
                foreach (PropertyInfo property in propTraceConfiguration)
                {
                    dictTraceConfiguration[property] = property.GetValue(_traceConfiguration, null);
                }
            }

            // The edited level is written into the shared view itself, so it has to be validated,
            // and undone if rejected.
            _traceConfiguration.TraceLevel = this.TraceLevel;
            TraceConfigurationValidationView validationView = TraceServiceManager.MyInstance.ValidateTraceConfiguration(_traceConfiguration);
            // A null validation result is treated the same as Ok.
            if (validationView != null &&
                validationView.Value != TraceConfigurationValidationValueEnum.Ok)
            {
                if (propTraceConfiguration != null && propTraceConfiguration.Length > 0)
                {
                    foreach (PropertyInfo property in propTraceConfiguration)
                    {
                        // Read-only properties cannot be set back, so they keep whatever state
                        // validation left them in.
                        if (property.CanWrite)
                        {
                            property.SetValue(_traceConfiguration, dictTraceConfiguration[property], null);
                        }
                    }
                }
                this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
                if (!string.IsNullOrEmpty(validationView.Message))
                {
                    StandardMessageBoxEventArgs eventArgs = HelperClass.GetStandardMessageBoxEventArgs(validationView.Message, string.Empty);
                    eventArgs.Parameters.StandardMessageBoxIcon = TorvoZo.Windows.Forms.StandardMessageBoxIcon.Information;
                    eventArgs.Parameters.StandardMessageBoxButtons = TorvoZo.Windows.Forms.StandardMessageBoxButtons.Ok;
                    // The wait cursor is swapped for the default one while the message box waits
                    // for the user.
                    Cursor = System.Windows.Forms.Cursors.Default;
                    PresentationLayerHelper.ShowStandardMessageBox(this, eventArgs);
                    Cursor = cursor;
                }
                Cursor = cursor;
                return false;
            }
            // The saved cursor is restored on each return path.
            Cursor = cursor;
            return true;
        }
        #endregion
    }
}
