/*
 * Edits the customer display configuration of the cash desk. The constructor loads the display
 * types from the service, keeps those that parse to CustomerDisplayTypeEnum, and selects the
 * stored type. Selecting it through the DisplayType override loads the port list, and the stored
 * communication channel is then picked from that list. IsCustomerDisplayConfigurationValid writes
 * the form values into the configuration view held since construction and asks the service to
 * validate them. On a non-valid answer it puts the earlier property values back by reflection. The
 * icon and image are owned by the instance and released in Dispose.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;
using Torvozo.Application;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Services;

namespace Torvozo.CashDeskApplication
{
    /// <summary>
    /// Fills the base window's properties from a CustomerDisplayConfigurationView and later writes
    /// them back into that same object, changing it in place.
    /// </summary>
    public class CustomerDisplayConfigurationWindowManager : Torvozo.CashDeskPresentationLayer.CustomerDisplayConfigurationWindowManager
    {
        #region private members

        #region private const

        /// <summary>
        /// Domain number under which this window's texts are looked up in the localization file.
        /// </summary>
        private const int _cLocalizationDomain = 60;
        /// <summary>
        /// Set only in the constructor; the edited values written into this object stay there
        /// unless the service reports a non-valid result.
        /// </summary>
        private Torvozo.CashDeskServices.CustomerDisplayConfigurationView _customerDisplayConfiguration;
        /// <summary>
        /// The icon and image are created per instance and disposed in Dispose.
        /// </summary>
        private System.Drawing.Icon _defaultIcon = ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Actions.CustomerDisplay-Configuration");
        /// <summary>
        /// Taken from the same resource name as the icon, as a 32 by 32 bitmap.
        /// </summary>
        private System.Drawing.Image _defaultImage = ResourceAccessor.MyInstance.GetBitmap("TorvoZo.Resources.CashDeskServices.Actions.CustomerDisplay-Configuration", 32, 32);

        #endregion private const

        #endregion private members

        #region private types

        #region enums

        #region LocalizationEnum

        /// <summary>
        /// The values are the item numbers FindMessage looks up in domain 60: TitleText is 1, so
        /// DefinitionText is 2.
        /// </summary>
        private enum LocalizationEnum
        {
            TitleText = 1,
            DefinitionText
        }
        
        #endregion

        #endregion enums

        #endregion private types

        #region method FindMessage

        /// <summary>
        /// Find Message for Localization Number
        /// </summary>
        /// <param name="localizationNumber">Namber of localized message</param>
        /// <returns>Localized Message</returns>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // Combines the application's localization file, this class's domain and the enum
            // value; for example, DefinitionText reads item 2 of domain 60.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        #endregion

        #region method CustomerDisplayConfigurationWindowManager

        /// <summary>
        /// Constructor
        /// </summary>
        public CustomerDisplayConfigurationWindowManager()
            : this(null, null)
        {
        }

        #region method CustomerDisplayConfigurationWindowManager

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="customerDisplayConfiguration">Customer display configuration</param>
        /// <param name="additionalInfo">Additional info</param>
        public CustomerDisplayConfigurationWindowManager(Torvozo.CashDeskServices.CustomerDisplayConfigurationView customerDisplayConfiguration, string additionalInfo)
        {
            ValidationView touchScreenRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
            UseTouchScreenExtension = touchScreenRight == null || touchScreenRight.Value;

            // Title, header and definition are set before the null check, so they appear even when
            // there is no configuration to edit.
            TitleIcon = _defaultIcon;
            TitleText = FindMessage(LocalizationEnum.TitleText);
            ControlHeader = string.Empty;
            DefinitionText = FindMessage(LocalizationEnum.DefinitionText);
            DefinitionImage = _defaultImage;
            _customerDisplayConfiguration = customerDisplayConfiguration;


            // With a null configuration, as from the parameterless constructor, no lists or values
            // are loaded and only the texts and the Cancel result are set.
            if (_customerDisplayConfiguration != null)
            {
                // A non-empty additionalInfo replaces the empty header; otherwise the header stays
                // empty.
                if (!string.IsNullOrEmpty(additionalInfo))
                {
                    ControlHeader = additionalInfo;
                }

                List<OneToOneRelationStruct> customerDisplayTypes = new List<OneToOneRelationStruct>();
                ListItemView[] displayTypes = CustomerDisplayConfigurationServiceManager.MyInstance.GetCustomerDisplayTypes();
                if (displayTypes != null)
                {
                    foreach(ListItemView displayType in displayTypes)
                    {
                        // Display types whose Id is not a name of CustomerDisplayTypeEnum are
                        // skipped instead of failing the whole list.
                        CustomerDisplayTypeEnum display;
                        try
                        {
                            // This Enum.Parse overload matches names case-sensitively, and a
                            // numeric string also parses, even to a value the enum does not
                            // define.
                            display = (CustomerDisplayTypeEnum)Enum.Parse(typeof(CustomerDisplayTypeEnum), displayType.Id);
                        }
                        catch
                        {
                            continue;
                        }
                        // RelatedObject holds the enum value, which the DisplayType setter and the
                        // validation method cast back to CustomerDisplayTypeEnum.
                        customerDisplayTypes.Add(new OneToOneRelationStruct(display, displayType.StringRepresentation));
                    }
                }
                // An empty array results when the service returns null or no Id parses.
                AvailableDisplayTypes = customerDisplayTypes.ToArray();
                CustomerDisplayEnabled = _customerDisplayConfiguration.CustomerDisplayEnabled;
                // With no display types, DisplayType is never set, so no ports are loaded here and
                // the channel loop below runs over whatever AvailableCommunicationChannels already
                // holds.
                if (AvailableDisplayTypes.Length > 0)
                {
                    // Setting DisplayType through its override also loads the ports, so the
                    // communication channel lookup below must come after it.
                    OneToOneRelationStruct selectedDisplayType = AvailableDisplayTypes[0];
                    // Falls back to the first entry when the stored type is not listed. For
                    // example, a stored type missing from the list [A, B] selects A.
                    foreach (OneToOneRelationStruct availableDisplayType in AvailableDisplayTypes)
                    {
                        if ((CustomerDisplayTypeEnum)availableDisplayType.RelatedObject == _customerDisplayConfiguration.DisplayType)
                        {
                            selectedDisplayType = availableDisplayType;
                            break;
                        }
                    }
                    DisplayType = selectedDisplayType;
                }
                // Ports are compared by their Id string with ordinal, case-sensitive equality
                // against the stored channel.
                foreach (OneToOneRelationStruct communicationChannel in AvailableCommunicationChannels)
                {
                    // When no port matches the stored channel, CommunicationChannel keeps its
                    // previous value.
                    if ((string)communicationChannel.RelatedObject == _customerDisplayConfiguration.CommunicationChannel)
                    {
                        CommunicationChannel = communicationChannel;
                        break;
                    }
                }
                
                // The message lines and display time are copied unchanged; nothing here checks
                // them.
                EndTransactionMessageLine1 = _customerDisplayConfiguration.EndTransactionMessageLine1;
                EndTransactionMessageLine2 = _customerDisplayConfiguration.EndTransactionMessageLine2;
                DisplayTimeEndTransactionMessage = _customerDisplayConfiguration.DisplayTimeEndTransactionMessage;
            }
            // Cancel is the starting dialog result whether or not a configuration was given.
            DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        #endregion

        #endregion

        #region method Dispose

        /// <summary>
        /// The icon and image are released only when disposing is true, and before the base class
        /// disposes.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Release all really disposable instance variables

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

        #endregion

        #region overrides

        #region method IsCustomerDisplayConfigurationValid

        /// <summary>
        /// Check if customer display configuration view is valid
        /// </summary>
        /// <returns>Returns if customer display configuration view is valid</returns>
        public override CustomerDisplayConfigurationValidityEnum IsCustomerDisplayConfigurationValid()
        {
            // The caller's cursor is saved so that each return path can put it back after the wait
            // cursor.
            System.Windows.Forms.Cursor currentCursor = Cursor;
            Cursor = System.Windows.Forms.Cursors.WaitCursor;
            // Holds a snapshot of every public instance property, keyed by PropertyInfo. It is
            // taken before the form values are written, so a rejected validation can undo them.
            Dictionary<PropertyInfo, object> updatedValues = new Dictionary<PropertyInfo, object>();

            // copy customer display configuration property values
            PropertyInfo[] properties = _customerDisplayConfiguration.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);
            if (properties != null && properties.Length > 0)
            {
                foreach (PropertyInfo property in properties)
                {
                    updatedValues[property] = property.GetValue(_customerDisplayConfiguration, null);
                }
            }

            // The form values overwrite the view. The casts rely on CommunicationChannel holding a
            // port Id string and DisplayType holding an enum value, as set up by the constructor
            // and the DisplayType setter.
            _customerDisplayConfiguration.CustomerDisplayEnabled = CustomerDisplayEnabled;
            _customerDisplayConfiguration.CommunicationChannel = (string)CommunicationChannel.RelatedObject;
            _customerDisplayConfiguration.DisplayType = (CustomerDisplayTypeEnum)DisplayType.RelatedObject;
            _customerDisplayConfiguration.EndTransactionMessageLine1 = EndTransactionMessageLine1;
            _customerDisplayConfiguration.EndTransactionMessageLine2 = EndTransactionMessageLine2;
            _customerDisplayConfiguration.DisplayTimeEndTransactionMessage = DisplayTimeEndTransactionMessage;
            

            // The service validates the view after it has been updated, so it sees the user's
            // values and not the stored ones.
            CustomerDisplayConfigurationValidationView validation = CustomerDisplayConfigurationServiceManager.MyInstance.ValidateCustomerDisplayConfiguration(_customerDisplayConfiguration);

            // A null validation result counts as valid. A non-valid result that is not Invalid
            // still restores the old values and cancels the dialog, but reports
            // ValidConfiguration.
            if (validation != null && validation.Value != CustomerDisplayConfigurationValidationValueEnum.Valid)
            {
                if (properties != null && properties.Length > 0)
                {
                    // restore property values
                    foreach (PropertyInfo property in properties)
                    {
                        // Read-only properties cannot be restored and are skipped.
                        if (property.CanWrite)
                        {
                            // Each writable property gets back the value read before the form
                            // values were written.
                            property.SetValue(_customerDisplayConfiguration, updatedValues[property], null);
                        }
                    }
                }
                // The dialog result becomes Cancel for every non-valid answer, including one that
                // is still returned as ValidConfiguration.
                DialogResult = System.Windows.Forms.DialogResult.Cancel;
                // The error box appears only when the service supplied a message; a non-valid
                // answer without a message is silent.
                if (!string.IsNullOrEmpty(validation.Message))
                {
                    StandardMessageBoxEventArgs messageEventArgsError = HelperClass.GetStandardMessageBoxEventArgs(validation.Message, string.Empty);
                    messageEventArgsError.Parameters.StandardMessageBoxIcon = StandardMessageBoxIcon.Error;
                    messageEventArgsError.Parameters.StandardMessageBoxButtons = StandardMessageBoxButtons.Ok;
                    // The default cursor is shown while the error box is open, then the caller's
                    // cursor is restored.
                    Cursor = System.Windows.Forms.Cursors.Default;
                    PresentationLayerHelper.ShowStandardMessageBox(this, messageEventArgsError);
                    Cursor = currentCursor;
                }
                if (validation.Value == CustomerDisplayConfigurationValidationValueEnum.Invalid)
                {
                    Cursor = currentCursor;
                    return CustomerDisplayConfigurationValidityEnum.InvalidCustomerDisplayConfiguration;
                }                
            }
            // Reached when the result is Valid, when it is null, or when it is a non-valid value
            // other than Invalid.
            Cursor = currentCursor;
            return CustomerDisplayConfigurationValidityEnum.ValidConfiguration;
        }

        #endregion

        #region Properties

        /// <summary>
        /// The override makes every selection, whether from the constructor or from the user, also
        /// refresh the port list.
        /// </summary>
        public override OneToOneRelationStruct DisplayType
        {
            get
            {
                return base.DisplayType;
            }
            set
            {
                // The base value is set first, so the getter already returns the new type while
                // the ports load.
                base.DisplayType = value;
                // Changing the display type reloads the available ports; when the service returns
                // null the previous port list is kept.
                CustomerDisplayTypeEnum displayType = (CustomerDisplayTypeEnum)value.RelatedObject;
                // Ports are requested for the newly selected display type only.
                ListItemView[] ports = CustomerDisplayConfigurationServiceManager.MyInstance.GetCustomerDisplayConfigurationPorts(displayType);
                if (ports != null)
                {
                    List<OneToOneRelationStruct> portRelations = new List<OneToOneRelationStruct>();
                    foreach (ListItemView port in ports)
                    {
                        // The port Id becomes RelatedObject. That is the string the constructor
                        // compares with the stored channel and the validation method casts back.
                        portRelations.Add(new OneToOneRelationStruct(port.Id, port.StringRepresentation));
                    }
                    // Replacing the list does not select a channel here; in the constructor, the
                    // loop that follows chooses one.
                    AvailableCommunicationChannels = portRelations.ToArray();
                }
            }
        }

        #endregion

        #endregion
    }
}
