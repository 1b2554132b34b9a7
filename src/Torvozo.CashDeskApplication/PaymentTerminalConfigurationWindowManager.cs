/*
 * Builds and validates the settings window for a payment terminal attached to the cash desk. The
 * constructor fills the window from a PaymentTerminalConfigurationView, adds the ports the
 * terminal service offers, and starts with DialogResult set to Cancel. When the window asks
 * whether its input is acceptable, IsPaymentTerminalConfigurationValid copies the edited values
 * into that same view and has the service check them. On rejection it puts every writable property
 * of the view back as it was and shows the service's message. The view object is shared with
 * whoever created the window, so the values it holds after validation are the ones the caller
 * sees.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

using Torvozo.Application;
using Torvozo.CashDeskServices;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.Services;
using Torvozo.CashDeskPresentationLayer;

namespace Torvozo.CashDeskApplication
{
    public class PaymentTerminalConfigurationWindowManager : CashDeskPresentationLayer.PaymentTerminalConfigurationWindowManager
    {
        #region Constructors

        public PaymentTerminalConfigurationWindowManager()
            : this(null, null)
        {
        }

        public PaymentTerminalConfigurationWindowManager(PaymentTerminalConfigurationView paymentTerminalConfiguration, string additionalInfo)
        {
            // A null answer from the touch-screen service counts as permission, so the touch
            // extension is on unless the service returns a right whose value is false.
            var validationView = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();

            UseTouchScreenExtension = validationView == null || validationView.Value;
            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            ControlHeader = string.Empty;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            DefinitionImage = _defaultImage;

            // The port list and the inputs below are filled only when a view was given; the
            // parameterless constructor passes null and leaves them at the base class defaults.
            _paymentTerminalConfiguration = paymentTerminalConfiguration;
            if (_paymentTerminalConfiguration != null)
            {
                if (!string.IsNullOrEmpty(additionalInfo))
                {
                    ControlHeader = additionalInfo;
                }

                // Each port becomes an id/text pair for the channel picker. A null result switches
                // the picker off instead of showing it empty, while an empty but non-null
                // collection still turns it on with no entries.
                var ports = PaymentTerminalConfigurationServiceManager.MyInstance.GetPaymentTerminalConfigurationPorts();
                if (ports!=null)
                {
                    var availableCommunicationChannels = new List<OneToOneRelationStruct>();
                    foreach (var port in ports)
                    {
                        availableCommunicationChannels.Add(new OneToOneRelationStruct(port.Id, port.StringRepresentation));
                    }
                    AvailableCommunicationChannels = availableCommunicationChannels.ToArray();
                    UseAvailableCommunicationChannels = true;
                }
                else
                {
                    UseAvailableCommunicationChannels = false;
                }
                
                PaymentTerminalEnabled = _paymentTerminalConfiguration.PaymentTerminalEnabled;
                CommunicationChannel = _paymentTerminalConfiguration.CommunicationChannel;
                DeviceId = _paymentTerminalConfiguration.DeviceId;
                WaitResult = _paymentTerminalConfiguration.WaitResult;
                DoNotCreateOperationInCaseOfError = _paymentTerminalConfiguration.DoNotCreateOperationInCaseOfError;
            }

            // Starts as Cancel so that closing the window before a successful accept reports
            // Cancel.
            DialogResult = DialogResult.Cancel;
        }

        #endregion

        #region Private Methods

        private enum LocalizationEnum
        {
            TitleText = 1,
            DefinitionText = 2
        }

        private readonly Icon _defaultIcon = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.PaymentTerminal-Configuration");
        private readonly Image _defaultImage = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.PaymentTerminal-Configuration", 32, 32);
        /// <summary>
        /// Domain number passed with each LocalizationEnum value to look up this window's texts;
        /// TitleText is entry 1 and DefinitionText entry 2 of the domain.
        /// </summary>
        private const int _cLocalizationDomain = 61;
        private PaymentTerminalConfigurationView _paymentTerminalConfiguration;

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Releases the icon and bitmap this instance loaded in its field initializers, only on
        /// explicit disposal, before the base class cleans up.
        /// </summary>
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

        /// <summary>
        /// Expects the view given at construction, since the snapshot reads its type. Order
        /// matters: all public instance properties are read into _oldValues before any form value
        /// is written, so a rejected attempt can be undone.
        /// </summary>
        public override PaymentTerminalConfigurationValidityEnum IsPaymentTerminalConfigurationValid()
        {
            var cursor = Cursor;
            Cursor = Cursors.WaitCursor;

            Dictionary<System.Reflection.PropertyInfo, object> _oldValues = new Dictionary<System.Reflection.PropertyInfo, object>();

            var properties = _paymentTerminalConfiguration.GetType().GetProperties(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public);
            if (properties!=null && properties.Length > 0)
            {
                foreach (var property in properties)
                {
                    _oldValues[property] = property.GetValue(_paymentTerminalConfiguration, null); // retrieves the value
                }
            }

            _paymentTerminalConfiguration.PaymentTerminalEnabled = PaymentTerminalEnabled;
            _paymentTerminalConfiguration.CommunicationChannel = CommunicationChannel;
            _paymentTerminalConfiguration.DeviceId = DeviceId;
            _paymentTerminalConfiguration.WaitResult = WaitResult;
            _paymentTerminalConfiguration.DoNotCreateOperationInCaseOfError = DoNotCreateOperationInCaseOfError;

            // A null result is treated as success: the failure block is skipped and Valid is
            // returned with the new values kept in the view.
            var validation = PaymentTerminalConfigurationServiceManager.MyInstance.ValidatePaymentTerminalConfiguration(_paymentTerminalConfiguration);
            if (validation != null && validation.Value != PaymentTerminalConfigurationValidationValueEnum.Valid)
            {
                // Rollback restores only properties that have a setter. Values are reassigned
                // exactly as captured, so a reference-typed property gets back the same object it
                // held before.
                if (properties != null && properties.Length > 0)
                {
                    foreach (var property in properties)
                    {
                        if (property.CanWrite)
                        {
                            property.SetValue(_paymentTerminalConfiguration, _oldValues[property], null);
                        }
                    }
                }

                DialogResult = DialogResult.Cancel;
                // The box is shown only when the service supplied text, with the default cursor
                // while it is open so the wait cursor does not stay over the dialog; a rejection
                // without text shows nothing.
                if (!string.IsNullOrEmpty(validation.Message))
                {
                    var standardMessageBoxEventArgs = Torvozo.Application.HelperClass.GetStandardMessageBoxEventArgs(validation.Message, string.Empty);
                    standardMessageBoxEventArgs.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.ExclamationMark;
                    standardMessageBoxEventArgs.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.OK;

                    Cursor = Cursors.Default;
                    PresentationLayerHelper.ShowStandardMessageBox(this, standardMessageBoxEventArgs);
                    Cursor = cursor;
                }

                Cursor = cursor;

                // Only two failure kinds get their own result; any other non-Valid value leaves
                // the switch and reaches the final return Valid, after the view has been rolled
                // back.
                switch (validation.Value)
                {
                    case PaymentTerminalConfigurationValidationValueEnum.InvalidValues:
                        return PaymentTerminalConfigurationValidityEnum.InvalidValues;
                    case PaymentTerminalConfigurationValidationValueEnum.ConfigurationModificationRefused:
                        return PaymentTerminalConfigurationValidityEnum.ConfigurationModificationRefused;
                }
            }

            Cursor = cursor;
            return PaymentTerminalConfigurationValidityEnum.Valid;
        }
        #endregion Internal Methods
    }
}
