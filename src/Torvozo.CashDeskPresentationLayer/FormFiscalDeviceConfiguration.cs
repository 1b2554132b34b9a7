/*
 * Edits a fiscal device's communication channel and device ID and keeps the controls in step with
 * a manager object in both directions: manager PropertyChanged events fill the controls, and
 * control change handlers write user edits back to the manager. Assigning Manager moves the event
 * subscriptions and replays every property under the name "AllProperties". Write-back stays off
 * until OnShown sets _formLoaded, after which each edit also runs UpdateContext to enable or
 * disable OK and the service button. The channel is entered either as free text or picked from a
 * list, chosen by UseAvailableCommunicationChannels. Closing with OK asks the manager to validate,
 * and the close is cancelled on an invalid field.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using Torvozo.Internationalization;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Form to configure a fiscal device.
    /// </summary>
    public partial class FormFiscalDeviceConfiguration : SecondaryWindowForm
    {
        /// <summary>
        /// Localization information - strings.
        /// </summary>
        private enum LocalizationEnum
        {
            /// <summary>
            /// Members are cast to int and used as message numbers in the localization domain, so
            /// reordering or inserting members changes which text each control gets; this one and
            /// the next get a colon appended.
            /// </summary>
            CommunicationChannel,

            /// <summary>
            /// Caption of the device ID label.
            /// </summary>
            DeviceId,

            /// <summary>
            /// Button caption.
            /// </summary>
            ServiceDialog,
        }


        /// <summary>
        /// Local domain ID for localization.
        /// </summary>
        private const int _cLocalizationDomain = 33;


        /// <summary>
        /// Copy of the manager's channel list, taken only when the manager reports a non-null list;
        /// the selector is filled from it, and SelectOneToOneCommunicationChannel searches it.
        /// </summary>
        private OneToOneRelationStruct[] _availableCommunicationChannels;

        /// <summary>
        /// False until the form is shown; while false, the change handlers return early, so the
        /// texts set during construction and the initial property replay are not written back to
        /// the manager.
        /// </summary>
        private bool _formLoaded;

        /// <summary>
        /// Change this only through the Manager setter, which also moves the event subscriptions
        /// and updates base.Manager.
        /// </summary>
        private IFiscalDeviceConfigurationWindowManager _manager;


        /// <summary>
        /// Locates one message by using its unique number.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            // Looks up the text by this form's domain number and the enum value, so DeviceId asks
            // for message 1 of domain 33.
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// Initializes a new instance of <see cref="FormFiscalDeviceConfiguration" /> class.
        /// </summary>
        public FormFiscalDeviceConfiguration()
            : this((IFiscalDeviceConfigurationWindowManager)new FiscalDeviceConfigurationWindowManager())
        {
        }

        /// <summary>
        /// Initializes a new instance of <see cref="FormFiscalDeviceConfiguration" /> class.
        /// </summary>
        public FormFiscalDeviceConfiguration(IFiscalDeviceConfigurationWindowManager manager)
        {
            InitializeComponent();
            // Both channel panels sit at the same spot; Manager_PropertyChanged keeps exactly one
            // of them visible.
            panelCommunicationChannelCombobox.Location = panelCommunicationChannelTextbox.Location;

            // Localized captions are loaded only at run time, so the designer shows the
            // design-time texts.
            if (!DesignMode)
            {
                string head = LocalizedText.Colon;
                labelCommunicationChannel.Text = FindMessage(LocalizationEnum.CommunicationChannel)
                    + head;
                labelDeviceId.Text = FindMessage(LocalizationEnum.DeviceId) + head;
                btnServiceDialog.Text = FindMessage(LocalizationEnum.ServiceDialog);
            }

            // Assigned after the controls exist, because the setter immediately copies the
            // manager's state into them.
            Manager = manager;
        }

        /// <summary>
        /// Gets or sets the manager who controls this form.
        /// </summary>
        public new IFiscalDeviceConfigurationWindowManager Manager
        {
            get { return _manager; }
            set
            {
                // Handlers are removed from the old manager first, so a replaced manager can no
                // longer update or close this form.
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }

                _manager = value;
                // The base class gets the same instance, so its own behaviour follows this typed
                // property.
                base.Manager = _manager;

                if (Manager != null)
                {
                    Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);

                    // "AllProperties" matches every branch of Manager_PropertyChanged, so the new
                    // manager's full state reaches the controls at once.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        /// <summary>
        /// Raises the Shown event.
        /// </summary>
        /// <param name="e">The EventArgs that contains the event data.</param>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            // The checks skip a text box that cannot take focus, for example when its panel is
            // hidden because the channel list is in use.
            if (textBoxCommunicationChannel.CanSelect)
            {
                textBoxCommunicationChannel.Select();
            }
            if (textBoxCommunicationChannel.CanFocus)
            {
                textBoxCommunicationChannel.Focus();
            }

            // Only from here do edits reach the manager; UpdateContext runs once so OK and the
            // service button reflect the values that were loaded.
            _formLoaded = true;
            UpdateContext();
        }

        /// <summary>
        /// Raises the Closing event.
        /// </summary>
        /// <param name="e">The EventArgs that contains the event data.</param>
        protected override void OnClosing(CancelEventArgs e)
        {
            // The dialog result of the manager has to follow the dialog result of the form.
            base.OnClosing(e);

            if (Manager != null)
            {
                // The form's result is copied before validation, so the manager knows how the form
                // is being closed.
                Manager.DialogResult = DialogResult;
            }

            if (Manager != null)
            {
                // Only an OK close is validated; any other result closes without checks.
                if (Manager.DialogResult == DialogResult.OK)
                {
                    // The wait cursor stays up during validation; every branch of the switch falls
                    // through to the line that restores the earlier cursor.
                    Cursor prev = this.Cursor;
                    this.Cursor = Cursors.WaitCursor;
                    // An invalid channel or device ID focuses that field and cancels the close so
                    // the user can correct it; any other result lets the form close.
                    // FiscalDeviceConfigurationWindowManager's own implementation always reports
                    // valid.
                    switch (Manager.IsFiscalDeviceConfigurationValid())
                    {
                        case FiscalDeviceConfigurationValidityEnum.CommunicationChannelIsNotValid:
                            if (textBoxCommunicationChannel.CanSelect)
                            {
                                textBoxCommunicationChannel.Select();
                            }
                            if (textBoxCommunicationChannel.CanFocus)
                            {
                                textBoxCommunicationChannel.Focus();
                            }
                            e.Cancel = true;
                            break;
                        case FiscalDeviceConfigurationValidityEnum.DeviceIdIsNotValid:
                            if (textBoxDeviceId.CanSelect)
                            {
                                textBoxDeviceId.Select();
                            }
                            if (textBoxDeviceId.CanFocus)
                            {
                                textBoxDeviceId.Focus();
                            }
                            e.Cancel = true;
                            break;
                        default:
                            e.Cancel = false;
                            break;
                    }

                    this.Cursor = prev;
                }
            }
        }


        /// <summary>
        /// Is invoked when should close the window.
        /// </summary>
        private void Manager_CloseWindowRequired(object sender, EventArgs e) => Close();

        /// <summary>
        /// Selects the available communication channel that matches the one of the manager.
        /// </summary>
        private void SelectOneToOneCommunicationChannel()
        {
            // Selects the first entry whose related string equals the manager's channel. A null
            // list or no match leaves the current selection as it is, and each entry's
            // RelatedObject must be a string for the cast.
            if (_availableCommunicationChannels != null)
            {
                foreach (OneToOneRelationStruct oTORS in _availableCommunicationChannels)
                {
                    if ((string)oTORS.RelatedObject == Manager.CommunicationChannel)
                    {
                        oneToOneCommunicationChannel.SelectedObject = oTORS;
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Is invoked when a property of the manager changes.
        /// </summary>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // The channel goes to whichever input is active; in list mode the text box is not
            // updated.
            if (e.PropertyName == "CommunicationChannel" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseAvailableCommunicationChannels)
                {
                    SelectOneToOneCommunicationChannel();
                }
                else
                {
                    textBoxCommunicationChannel.Text = Manager.CommunicationChannel;
                }
            }

            if (e.PropertyName == "UseAvailableCommunicationChannels"
                || e.PropertyName == "AllProperties")
            {
                // The two panels always show opposite visibility.
                panelCommunicationChannelCombobox.Visible = Manager.UseAvailableCommunicationChannels;
                panelCommunicationChannelTextbox.Visible = !Manager.UseAvailableCommunicationChannels;
            }

            if (e.PropertyName == "AvailableCommunicationChannels"
                || e.PropertyName == "AllProperties")
            {
                // A null list is ignored, so the previous list and its filled values stay in the
                // selector.
                if (Manager.AvailableCommunicationChannels != null)
                {
                    // After refilling, the selection is matched again against the manager's
                    // current channel.
                    _availableCommunicationChannels = Manager.AvailableCommunicationChannels;
                    oneToOneCommunicationChannel.FillValuesList(_availableCommunicationChannels);
                    SelectOneToOneCommunicationChannel();
                }
            }

            if (e.PropertyName == "DeviceId" || e.PropertyName == "AllProperties")
            {
                textBoxDeviceId.Text = Manager.DeviceId;
            }

            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                // Touch mode attaches the pad keyboard to both text boxes and touch support to the
                // selector; otherwise all three are detached.
                if (Manager.UseTouchScreenExtension)
                {
                    TouchScreenExtension.Add(textBoxCommunicationChannel,
                        Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(textBoxDeviceId,
                        Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(oneToOneCommunicationChannel);
                }
                else
                {
                    TouchScreenExtension.Remove(textBoxCommunicationChannel);
                    TouchScreenExtension.Remove(textBoxDeviceId);
                    TouchScreenExtension.Remove(oneToOneCommunicationChannel);
                }
            }
        }

        /// <summary>
        /// Is invoked when the content of the communication channel changes.
        /// </summary>
        private void textBoxCommunicationChannel_TextChanged(object sender, EventArgs e)
        {
            // Text set before the form is shown comes from the manager itself and must not be
            // echoed back.
            if (!_formLoaded)
            {
                return;
            }

            Manager.CommunicationChannel = textBoxCommunicationChannel.Text;
            UpdateContext();
        }

        /// <summary>
        /// Is invoked when the communication channel changes.
        /// </summary>
        private void oneToOneCommunicationChannel_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (!_formLoaded)
            {
                return;
            }

            // The selected entry's related string becomes the manager's channel.
            OneToOneRelationStruct oRS = (OneToOneRelationStruct)oneToOneCommunicationChannel.SelectedObject;
            Manager.CommunicationChannel = (string)oRS.RelatedObject;
            UpdateContext();
        }

        /// <summary>
        /// Is invoked when the content of the device id field changes.
        /// </summary>
        private void textBoxDeviceId_TextChanged(object sender, EventArgs e)
        {
            if (!_formLoaded)
            {
                return;
            }

            Manager.DeviceId = textBoxDeviceId.Text;
            UpdateContext();
        }

        /// <summary>
        /// Updates the UI depending on some conditions but always checks if the screen can be exited.
        /// </summary>
        private void UpdateContext()
        {
            // Without a manager there is no action set to update.
            if (Manager == null)
            {
                return;
            }

            // Starts true and is cleared by any empty field; a device ID of "  " trims to length
            // 0, so OK stays disabled even with a channel filled in.
            bool mandatoryFieldsAreFilled = true;

            mandatoryFieldsAreFilled &= textBoxDeviceId.Text.Trim().Length > 0;

            // The visible panel decides which channel input counts. In list mode, no selection, or
            // a selection whose related string is null or empty, counts as unfilled.
            if (panelCommunicationChannelCombobox.Visible)
            {
                if (oneToOneCommunicationChannel != null && oneToOneCommunicationChannel.SelectedObject != null)
                {
                    OneToOneRelationStruct oTORStruct = (OneToOneRelationStruct)oneToOneCommunicationChannel.SelectedObject;

                    mandatoryFieldsAreFilled &= !string.IsNullOrEmpty((string)oTORStruct.RelatedObject);
                }
                else
                {
                    mandatoryFieldsAreFilled = false;
                }
            }
            else
            {
                mandatoryFieldsAreFilled &= textBoxCommunicationChannel.Text.Trim().Length > 0;
            }

            // The service button and the OK action share the same condition.
            btnServiceDialog.Enabled = mandatoryFieldsAreFilled;

            if (mandatoryFieldsAreFilled)
            {
                // Only the OK bit is set or cleared; other action flags keep their values.
                Manager.AvailableActions |= SecondaryWindowForm.EnabledActionsEnum.ActionOKEnabled;
            }
            else
            {
                Manager.AvailableActions &= ~SecondaryWindowForm.EnabledActionsEnum.ActionOKEnabled;
            }
        }

        /// <summary>
        /// Is invoked when the service dialog button is pressed.
        /// </summary>
        private void btnServiceDialog_Click(object sender, EventArgs e)
        {
            if (Manager != null)
            {
                // The form's window handle is passed as the parent of the service dialog.
                Manager.OnFiscalDeviceServiceDialogRequired(this.Handle);
            }
        }

        /// <summary>
        /// Overriding of base class, internal disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Touch support is detached from the controls before the container disposes them.
                TouchScreenExtension.Remove(textBoxCommunicationChannel);
                TouchScreenExtension.Remove(textBoxDeviceId);
                TouchScreenExtension.Remove(oneToOneCommunicationChannel);

                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
            // Clearing the manager after base disposal unhooks this form's handlers from the
            // manager's events.
            Manager = null;
        }
    }
}
