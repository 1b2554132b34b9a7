/*
 * Shows a payment terminal's settings in a dialog and keeps them in step with a manager object.
 * The form fills its checkboxes, text boxes and channel picker from the manager, and writes the
 * user's edits back to it. Setting Manager subscribes to the manager's PropertyChanged and
 * CloseWindowRequired events and replays every property at once, so the controls are filled before
 * the form appears. The edit handlers do nothing until OnShown sets _formLoaded, so the first fill
 * is not written back. UpdateContext enables the dependent controls and toggles the OK action.
 * When the form closes with OK, the manager's validity check can cancel the close and focus the
 * faulty field.
 */
using System;
using System.Windows.Forms;

using Torvozo.Internationalization;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;
using TorvoZo.Windows.Forms.CrystalReportControls;

namespace Torvozo.CashDeskPresentationLayer
{
    public class FormPaymentTerminalConfiguration : SecondaryWindowForm
    {
        /// <summary>
        /// Localization domain passed with each LocalizationEnum value when FindMessage looks up
        /// control text.
        /// </summary>
        private const int _cLocalizationDomain = 35;

        /// <summary>
        /// The numeric values are lookup keys inside domain 35, so renumbering them changes which
        /// text each control shows.
        /// </summary>
        private enum LocalizationEnum
        {
            CommunicationChannel = 0,
            DeviceId = 1,
            chkPaymentTerminalEnabled = 2,
            chkWaitResult = 3,
            chkDoNotCreateOperationInCaseOfError = 4,
        }
        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

       #region Fields

        /// <summary>
        /// Channel list last taken from the manager, kept so the current channel can be selected
        /// again when either the list or the channel changes.
        /// </summary>
        private OneToOneRelationStruct[] _availableCommunicationChannels;
        /// <summary>
        /// False until OnShown; every edit handler checks it, so control changes made while
        /// constructing and filling the form never reach the manager.
        /// </summary>
        private bool _formLoaded;
        private IPaymentTerminalConfigurationWindowManager _manager;

        #endregion Fields

        public FormPaymentTerminalConfiguration()
            : this(new PaymentTerminalConfigurationWindowManager())
        {
        }

        public FormPaymentTerminalConfiguration(IPaymentTerminalConfigurationWindowManager manager)
        {
            InitializeComponent();

            // The combobox panel is placed exactly over the textbox panel; Manager_PropertyChanged
            // keeps only one of the two visible.
            this.panelCommunicationChannelCombobox.Location = this.panelCommunicationChannelTextbox.Location;

            // Localized texts replace the designer texts only at run time, not in the designer.
            if (!this.DesignMode)
            {
                string colon = LocalizedText.Colon;

                this.chkPaymentTerminalEnabled.Text = FindMessage(LocalizationEnum.chkPaymentTerminalEnabled);
                labelCommunicationChannel.Text = FindMessage(LocalizationEnum.CommunicationChannel) + colon;
                labelDeviceId.Text = FindMessage(LocalizationEnum.DeviceId) + colon;
                chkWaitResult.Text = FindMessage(LocalizationEnum.chkWaitResult);
                chkDoNotCreateOperationInCaseOfError.Text = FindMessage(LocalizationEnum.chkDoNotCreateOperationInCaseOfError);
            }

            // Must follow InitializeComponent, because the setter fills the controls at once.
            this.Manager = manager;
        }

        /// <summary>
        /// Gets or sets the manager.
        /// </summary>
        /// <value>The manager.</value>
        public IPaymentTerminalConfigurationWindowManager Manager
        {
            get
            {
                return this._manager;
            }

            // Detaches from the previous manager before the swap, so it no longer drives this
            // form; assigning null, as Dispose does, only detaches.
            set
            {
                if (this.Manager != null)
                {
                    this.Manager.CloseWindowRequired -= new EventHandler(this.Manager_CloseWindowRequired);
                    this.Manager.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(this.Manager_PropertyChanged);
                }

                this._manager = value;
                // The base form is also given the manager, since this property hides
                // SecondaryWindowForm.Manager.
                base.Manager = this._manager;

                if (this.Manager != null)
                {
                    this.Manager.CloseWindowRequired += new EventHandler(this.Manager_CloseWindowRequired);
                    this.Manager.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(this.Manager_PropertyChanged);

                    // The "AllProperties" name makes every block in Manager_PropertyChanged run,
                    // so the controls match the new manager immediately.
                    Manager_PropertyChanged(this.Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        /// <summary>
        /// _formLoaded is set only after focus is placed, and then UpdateContext works out the
        /// enabled states and OK availability from the values already loaded.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);

            if (this.chkPaymentTerminalEnabled.CanSelect)
            {
                this.chkPaymentTerminalEnabled.Select();
            }

            if (this.chkPaymentTerminalEnabled.CanFocus)
            {
                this.chkPaymentTerminalEnabled.Focus();
            }

            this._formLoaded = true;

            this.UpdateContext();
        }

        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            base.OnClosing(e);

            if (this.Manager != null)
            {
                // The manager receives the dialog result before validation, whatever the result
                // is.
                this.Manager.DialogResult = this.DialogResult;
            }

            // Validation runs only for OK; any other result closes the form without checks.
            if (this.Manager != null && this.Manager.DialogResult == System.Windows.Forms.DialogResult.OK)
            {
                Cursor oldCursor = this.Cursor;
                this.Cursor = Cursors.WaitCursor;

                // An invalid channel or device id focuses the matching text box and sets e.Cancel
                // so the form stays open; any other result lets it close.
                switch (this.Manager.IsPaymentTerminalConfigurationValid())
                {
                    case (PaymentTerminalConfigurationValidityEnum.CommunicationChannelIsNotValid):
                        if (this.textBoxCommunicationChannel.CanSelect)
                        {
                            this.textBoxCommunicationChannel.Select();
                        }

                        if (this.textBoxCommunicationChannel.CanFocus)
                        {
                            this.textBoxCommunicationChannel.Focus();
                        }

                        e.Cancel = true;

                        break;

                    case (PaymentTerminalConfigurationValidityEnum.DeviceIdIsNotValid):
                        if (this.textBoxDeviceId.CanSelect)
                        {
                            this.textBoxDeviceId.Select();
                        }

                        if (this.textBoxDeviceId.CanFocus)
                        {
                            this.textBoxDeviceId.Focus();
                        }

                        e.Cancel = true;

                        break;

                    default:
                        e.Cancel = false;
                        break;
                }

                // The previous cursor is restored whether or not the close was cancelled.
                this.Cursor = oldCursor;
            }
        }

        /// <summary>
        /// Lets the manager close the dialog through its CloseWindowRequired event.
        /// </summary>
        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Selects the entry whose RelatedObject, cast to string, equals the manager's
        /// CommunicationChannel using case-sensitive string equality. If the list is null or no
        /// entry matches, the current selection is left as it is.
        /// </summary>
        private void SelectOneToOneCommunicationChannel()
        {
            if (this._availableCommunicationChannels != null)
            {
                foreach (OneToOneRelationStruct currCommunicationChannel in this._availableCommunicationChannels)
                {
                    if ((string)currCommunicationChannel.RelatedObject == this.Manager.CommunicationChannel)
                    {
                        this.oneToOneCommunicationChannel.SelectedObject = currCommunicationChannel;
                        break;
                    }
                }
            }

            return;
        }

        /// <summary>
        /// Each block handles one property name, and "AllProperties" runs them all in order.
        /// Manager-to-control updates made here before _formLoaded is set do not come back as
        /// edits, because the handlers return early.
        /// </summary>
        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "PaymentTerminalEnabled" ||
                e.PropertyName == "AllProperties")
            {
                this.chkPaymentTerminalEnabled.Checked = Manager.PaymentTerminalEnabled;
            }

            if (e.PropertyName == "CommunicationChannel" ||
                e.PropertyName == "AllProperties")
            {
                // In list mode the channel is shown as a selection in the picker; otherwise it is
                // shown as free text.
                if (this.Manager.UseAvailableCommunicationChannels)
                {
                    SelectOneToOneCommunicationChannel();
                }
                else
                {
                    this.textBoxCommunicationChannel.Text = Manager.CommunicationChannel;
                }
            }

            if (e.PropertyName == "UseAvailableCommunicationChannels" ||
                e.PropertyName == "AllProperties")
            {
                // Shows exactly one of the two stacked channel panels.
                this.panelCommunicationChannelCombobox.Visible = this.Manager.UseAvailableCommunicationChannels;
                this.panelCommunicationChannelTextbox.Visible = !this.Manager.UseAvailableCommunicationChannels;
            }

            if (e.PropertyName == "AvailableCommunicationChannels" ||
                e.PropertyName == "AllProperties")
            {
                // A null list keeps the previous list and picker entries.
                if (Manager.AvailableCommunicationChannels != null)
                {
                    this._availableCommunicationChannels = Manager.AvailableCommunicationChannels;
                    this.oneToOneCommunicationChannel.FillValuesList(this._availableCommunicationChannels);

                    // Selects again after refilling, because the new list may contain the current
                    // channel.
                    SelectOneToOneCommunicationChannel();
                }
            }

            if (e.PropertyName == "DeviceId" ||
                e.PropertyName == "AllProperties")
            {
                this.textBoxDeviceId.Text = Manager.DeviceId;
            }

            if (e.PropertyName == "WaitResult" ||
                e.PropertyName == "AllProperties")
            {
                this.chkWaitResult.Checked = Manager.WaitResult;
            }

            if (e.PropertyName == "DoNotCreateOperationInCaseOfError" ||
                e.PropertyName == "AllProperties")
            {
                this.chkDoNotCreateOperationInCaseOfError.Checked = Manager.DoNotCreateOperationInCaseOfError;
            }

           #region Touch

            if (e.PropertyName == "UseTouchScreenExtension" ||
                e.PropertyName == "AllProperties")
            {
                // UseTouchScreenExtension is read through the IWindowManager interface, so the
                // manager is cast to it.
                IWindowManager manager = (IWindowManager)Manager;
                if (manager.UseTouchScreenExtension)
                {
                    // associo le textbox all'estensione del touch screen
                    TouchScreenExtension.Add(this.textBoxCommunicationChannel, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.textBoxDeviceId, PresentationLayerHelper.PadKeyboard);
                    TouchScreenExtension.Add(this.oneToOneCommunicationChannel);
                }
                else
                {
                    // rimuovo le textbox dall'estensione del touch screen
                    TouchScreenExtension.Remove(this.textBoxCommunicationChannel);
                    TouchScreenExtension.Remove(this.textBoxDeviceId);
                    TouchScreenExtension.Remove(this.oneToOneCommunicationChannel);
                }
            }

           #endregion Touch
        }

        /// <summary>
        /// Same pattern as the other edit handlers: ignore changes before load, push the value to
        /// the manager, then refresh enabled states and OK availability.
        /// </summary>
        private void chkPaymentTerminalEnabled_CheckedChanged(object sender, EventArgs e)
        {
            if (!this._formLoaded)
            {
                return;
            }

            Manager.PaymentTerminalEnabled = this.chkPaymentTerminalEnabled.Checked;

            UpdateContext();
        }

        private void textBoxCommunicationChannel_TextChanged(object sender, EventArgs e)
        {
            if (!this._formLoaded)
            {
                return;
            }

            Manager.CommunicationChannel = this.textBoxCommunicationChannel.Text;

            UpdateContext();
        }

        /// <summary>
        /// The selected entry's RelatedObject, cast to string, becomes the manager's channel.
        /// </summary>
        private void oneToOneCommunicationChannel_SelectedObjectChanged(object sender, EventArgs e)
        {
            if (!this._formLoaded)
            {
                return;
            }

            OneToOneRelationStruct oneToOneCommunicationChannelStruct;
            oneToOneCommunicationChannelStruct = (OneToOneRelationStruct)this.oneToOneCommunicationChannel.SelectedObject;
            Manager.CommunicationChannel = (string)(oneToOneCommunicationChannelStruct.RelatedObject);

            UpdateContext();
        }

        private void textBoxDeviceId_TextChanged(object sender, EventArgs e)
        {
            if (!this._formLoaded)
            {
                return;
            }

            Manager.DeviceId = this.textBoxDeviceId.Text;

            UpdateContext();
        }

        /// <summary>
        /// UpdateContext is needed here because the wait option controls whether
        /// chkDoNotCreateOperationInCaseOfError is enabled.
        /// </summary>
        private void chkWaitResult_CheckedChanged(object sender, EventArgs e)
        {
            if (!this._formLoaded)
            {
                return;
            }

            Manager.WaitResult = this.chkWaitResult.Checked;

            this.UpdateContext();
        }

        /// <summary>
        /// No UpdateContext call is made, since this option affects neither any enabled state nor
        /// OK availability.
        /// </summary>
        private void chkDoNotCreateOperationInCaseOfError_CheckedChanged(object sender, EventArgs e)
        {
            if (!this._formLoaded)
            {
                return;
            }

            this.Manager.DoNotCreateOperationInCaseOfError = this.chkDoNotCreateOperationInCaseOfError.Checked;
        }

        /// <summary>
        /// Works out control enabling and OK availability from the control values, not from the
        /// manager's stored values.
        /// </summary>
        private void UpdateContext()
        {
            bool enabled = this.chkPaymentTerminalEnabled.Checked;

            this.panelComm.Enabled = enabled;
            this.chkWaitResult.Enabled = enabled;
            // The error option is usable only when the terminal is enabled and the wait option is
            // checked.
            this.chkDoNotCreateOperationInCaseOfError.Enabled = (enabled & chkWaitResult.Checked);

            if (this.Manager != null)
            {
                // deviceId
                bool deviceIdIsValid = (textBoxDeviceId.Text.Trim().Length > 0);

                // controllo se il communicationChannel e' valido: devo verificare sia quello proveniente dal combobox che quello dalla casella di testo
                if (this.panelCommunicationChannelCombobox.Visible)
                {
                    if (this.oneToOneCommunicationChannel != null && this.oneToOneCommunicationChannel.SelectedObject != null)
                    {
                        OneToOneRelationStruct oneToOneCommunicationChannelStruct = (OneToOneRelationStruct)this.oneToOneCommunicationChannel.SelectedObject;
                        deviceIdIsValid &= (!string.IsNullOrEmpty((string)oneToOneCommunicationChannelStruct.RelatedObject));
                    }
                    else
                    {
                        deviceIdIsValid = false;
                    }
                }
                else
                {
                    deviceIdIsValid &= (textBoxCommunicationChannel.Text.Trim().Length > 0);
                }

                // OK stays available whenever the terminal is disabled, whatever the fields hold.
                // For example, with the terminal enabled, device id "  " and any channel, the
                // check fails and the OK flag is cleared.
                if (!enabled || deviceIdIsValid)
                {
                    this.Manager.AvailableActions |= SecondaryWindowForm.EnabledActionsEnum.OK;
                }
                else
                {
                    this.Manager.AvailableActions &= (~SecondaryWindowForm.EnabledActionsEnum.OK);
                }
            }
        }

        /// <summary>
        /// Removes the touch-screen registrations for the inputs, then disposes, then assigns a
        /// null Manager, which unsubscribes from the manager's events.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                TouchScreenExtension.Remove(this.textBoxCommunicationChannel);
                TouchScreenExtension.Remove(this.textBoxDeviceId);
                TouchScreenExtension.Remove(this.oneToOneCommunicationChannel);

                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);

            this.Manager = null;
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPaymentTerminalConfiguration));
            this.labelDeviceId = new System.Windows.Forms.Label();
            this.textBoxDeviceId = new System.Windows.Forms.TextBox();
            this.labelCommunicationChannel = new System.Windows.Forms.Label();
            this.textBoxCommunicationChannel = new System.Windows.Forms.TextBox();
            this.chkPaymentTerminalEnabled = new System.Windows.Forms.CheckBox();
            this.chkWaitResult = new System.Windows.Forms.CheckBox();
            this.chkDoNotCreateOperationInCaseOfError = new System.Windows.Forms.CheckBox();
            this.panelComm = new System.Windows.Forms.Panel();
            this.panelCommunicationChannelCombobox = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.oneToOneCommunicationChannel = new TorvoZo.Windows.Forms.OneToOneRelation();
            this.mandatoryPanel2 = new TorvoZo.Windows.Forms.MandatoryPanel();
            this.panelCommunicationChannelTextbox = new TorvoZo.Windows.Forms.MandatoryPanel();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.panelUserControl.SuspendLayout();
            this.panelComm.SuspendLayout();
            this.panelCommunicationChannelCombobox.SuspendLayout();
            this.mandatoryPanel2.SuspendLayout();
            this.panelCommunicationChannelTextbox.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 251);
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(270, 52);
            // 
            // pictureBoxObjectImage
            // 
            this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 258);
            // 
            // panelHeader
            // 
            this.panelHeader.Size = new System.Drawing.Size(502, 26);
            this.panelHeader.TabIndex = 0;
            // 
            // panelMain
            // 
            this.panelMain.Size = new System.Drawing.Size(502, 247);
            // 
            // panelUserControl
            // 
            this.panelUserControl.Controls.Add(this.chkDoNotCreateOperationInCaseOfError);
            this.panelUserControl.Controls.Add(this.chkWaitResult);
            this.panelUserControl.Controls.Add(this.chkPaymentTerminalEnabled);
            this.panelUserControl.Controls.Add(this.panelComm);
            this.panelUserControl.Size = new System.Drawing.Size(502, 221);
            // 
            // labelDeviceId
            // 
            this.labelDeviceId.AutoSize = true;
            this.labelDeviceId.Location = new System.Drawing.Point(5, 36);
            this.labelDeviceId.Name = "labelDeviceId";
            this.labelDeviceId.Size = new System.Drawing.Size(56, 13);
            this.labelDeviceId.TabIndex = 3;
            this.labelDeviceId.Text = "Device Id:";
            // 
            // textBoxDeviceId
            // 
            this.textBoxDeviceId.Dock = System.Windows.Forms.DockStyle.Top;
            this.textBoxDeviceId.Location = new System.Drawing.Point(2, 2);
            this.textBoxDeviceId.Name = "textBoxDeviceId";
            this.textBoxDeviceId.Size = new System.Drawing.Size(310, 21);
            this.textBoxDeviceId.TabIndex = 0;
            this.textBoxDeviceId.TextChanged += new System.EventHandler(this.textBoxDeviceId_TextChanged);
            // 
            // labelCommunicationChannel
            // 
            this.labelCommunicationChannel.AutoSize = true;
            this.labelCommunicationChannel.Location = new System.Drawing.Point(5, 8);
            this.labelCommunicationChannel.Name = "labelCommunicationChannel";
            this.labelCommunicationChannel.Size = new System.Drawing.Size(125, 13);
            this.labelCommunicationChannel.TabIndex = 0;
            this.labelCommunicationChannel.Text = "Communication Channel:";
            // 
            // textBoxCommunicationChannel
            // 
            this.textBoxCommunicationChannel.Dock = System.Windows.Forms.DockStyle.Top;
            this.textBoxCommunicationChannel.Location = new System.Drawing.Point(2, 2);
            this.textBoxCommunicationChannel.Name = "textBoxCommunicationChannel";
            this.textBoxCommunicationChannel.Size = new System.Drawing.Size(310, 21);
            this.textBoxCommunicationChannel.TabIndex = 0;
            this.textBoxCommunicationChannel.TextChanged += new System.EventHandler(this.textBoxCommunicationChannel_TextChanged);
            // 
            // chkPaymentTerminalEnabled
            // 
            this.chkPaymentTerminalEnabled.AutoSize = true;
            this.chkPaymentTerminalEnabled.Location = new System.Drawing.Point(3, 6);
            this.chkPaymentTerminalEnabled.Name = "chkPaymentTerminalEnabled";
            this.chkPaymentTerminalEnabled.Size = new System.Drawing.Size(162, 17);
            this.chkPaymentTerminalEnabled.TabIndex = 0;
            this.chkPaymentTerminalEnabled.Text = "chkPaymentTerminalEnabled";
            this.chkPaymentTerminalEnabled.UseVisualStyleBackColor = true;
            this.chkPaymentTerminalEnabled.CheckedChanged += new System.EventHandler(this.chkPaymentTerminalEnabled_CheckedChanged);
            // 
            // chkWaitResult
            // 
            this.chkWaitResult.AutoSize = true;
            this.chkWaitResult.Location = new System.Drawing.Point(3, 97);
            this.chkWaitResult.Name = "chkWaitResult";
            this.chkWaitResult.Size = new System.Drawing.Size(94, 17);
            this.chkWaitResult.TabIndex = 2;
            this.chkWaitResult.Text = "chkWaitResult";
            this.chkWaitResult.UseVisualStyleBackColor = true;
            this.chkWaitResult.CheckedChanged += new System.EventHandler(this.chkWaitResult_CheckedChanged);
            // 
            // chkDoNotCreateOperationInCaseOfError
            // 
            this.chkDoNotCreateOperationInCaseOfError.AutoSize = true;
            this.chkDoNotCreateOperationInCaseOfError.Location = new System.Drawing.Point(3, 120);
            this.chkDoNotCreateOperationInCaseOfError.Name = "chkDoNotCreateOperationInCaseOfError";
            this.chkDoNotCreateOperationInCaseOfError.Size = new System.Drawing.Size(223, 17);
            this.chkDoNotCreateOperationInCaseOfError.TabIndex = 3;
            this.chkDoNotCreateOperationInCaseOfError.Text = "chkDoNotCreateOperationInCaseOfError";
            this.chkDoNotCreateOperationInCaseOfError.UseVisualStyleBackColor = true;
            this.chkDoNotCreateOperationInCaseOfError.CheckedChanged += new System.EventHandler(this.chkDoNotCreateOperationInCaseOfError_CheckedChanged);
            // 
            // panelComm
            // 
            this.panelComm.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.panelComm.Controls.Add(this.panelCommunicationChannelCombobox);
            this.panelComm.Controls.Add(this.mandatoryPanel2);
            this.panelComm.Controls.Add(this.panelCommunicationChannelTextbox);
            this.panelComm.Controls.Add(this.labelCommunicationChannel);
            this.panelComm.Controls.Add(this.labelDeviceId);
            this.panelComm.Location = new System.Drawing.Point(0, 29);
            this.panelComm.Name = "panelComm";
            this.panelComm.Size = new System.Drawing.Size(502, 62);
            this.panelComm.TabIndex = 1;
            // 
            // panelCommunicationChannelCombobox
            // 
            this.panelCommunicationChannelCombobox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.panelCommunicationChannelCombobox.Controls.Add(this.oneToOneCommunicationChannel);
            this.panelCommunicationChannelCombobox.Location = new System.Drawing.Point(180, 3);
            this.panelCommunicationChannelCombobox.Name = "panelCommunicationChannelCombobox";
            this.panelCommunicationChannelCombobox.Padding = new System.Windows.Forms.Padding(2);
            this.panelCommunicationChannelCombobox.Size = new System.Drawing.Size(314, 25);
            this.panelCommunicationChannelCombobox.TabIndex = 2;
            // 
            // oneToOneCommunicationChannel
            // 
            this.oneToOneCommunicationChannel.ButtonBrowseImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommunicationChannel.ButtonBrowseImage")));
            this.oneToOneCommunicationChannel.ButtonBrowseVisible = false;
            this.oneToOneCommunicationChannel.ButtonEditImage = ((System.Drawing.Image)(resources.GetObject("oneToOneCommunicationChannel.ButtonEditImage")));
            this.oneToOneCommunicationChannel.ButtonEditVisible = false;
            this.oneToOneCommunicationChannel.Dock = System.Windows.Forms.DockStyle.Top;
            this.oneToOneCommunicationChannel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.oneToOneCommunicationChannel.Location = new System.Drawing.Point(2, 2);
            this.oneToOneCommunicationChannel.Name = "oneToOneCommunicationChannel";
            this.oneToOneCommunicationChannel.SelectedObject = null;
            this.oneToOneCommunicationChannel.Size = new System.Drawing.Size(310, 21);
            this.oneToOneCommunicationChannel.Sorted = false;
            this.oneToOneCommunicationChannel.TabIndex = 0;
            this.oneToOneCommunicationChannel.WithNullObject = false;
            this.oneToOneCommunicationChannel.SelectedObjectChanged += new System.EventHandler(this.oneToOneCommunicationChannel_SelectedObjectChanged);
            // 
            // mandatoryPanel2
            // 
            this.mandatoryPanel2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.mandatoryPanel2.Controls.Add(this.textBoxDeviceId);
            this.mandatoryPanel2.Location = new System.Drawing.Point(180, 34);
            this.mandatoryPanel2.Name = "mandatoryPanel2";
            this.mandatoryPanel2.Padding = new System.Windows.Forms.Padding(2);
            this.mandatoryPanel2.Size = new System.Drawing.Size(314, 25);
            this.mandatoryPanel2.TabIndex = 4;
            // 
            // panelCommunicationChannelTextbox
            // 
            this.panelCommunicationChannelTextbox.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            this.panelCommunicationChannelTextbox.Controls.Add(this.textBoxCommunicationChannel);
            this.panelCommunicationChannelTextbox.Location = new System.Drawing.Point(180, 3);
            this.panelCommunicationChannelTextbox.Name = "panelCommunicationChannelTextbox";
            this.panelCommunicationChannelTextbox.Padding = new System.Windows.Forms.Padding(2);
            this.panelCommunicationChannelTextbox.Size = new System.Drawing.Size(314, 25);
            this.panelCommunicationChannelTextbox.TabIndex = 1;
            // 
            // FormPaymentTerminalConfiguration
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(502, 307);
            this.MinimumSize = new System.Drawing.Size(241, 260);
            this.Name = "FormPaymentTerminalConfiguration";
            this.Text = "FormPaymentTerminalConfiguration";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelUserControl.ResumeLayout(false);
            this.panelUserControl.PerformLayout();
            this.panelComm.ResumeLayout(false);
            this.panelComm.PerformLayout();
            this.panelCommunicationChannelCombobox.ResumeLayout(false);
            this.mandatoryPanel2.ResumeLayout(false);
            this.mandatoryPanel2.PerformLayout();
            this.panelCommunicationChannelTextbox.ResumeLayout(false);
            this.panelCommunicationChannelTextbox.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion Windows Form Designer generated code

        #region containers
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelDeviceId;
        private System.Windows.Forms.TextBox textBoxDeviceId;
        private System.Windows.Forms.Label labelCommunicationChannel;
        private System.Windows.Forms.TextBox textBoxCommunicationChannel;
        private System.Windows.Forms.CheckBox chkPaymentTerminalEnabled;
        private System.Windows.Forms.CheckBox chkWaitResult;
        private System.Windows.Forms.CheckBox chkDoNotCreateOperationInCaseOfError;
        private System.Windows.Forms.Panel panelComm;
        private MandatoryPanel panelCommunicationChannelTextbox;
        private MandatoryPanel mandatoryPanel2;
        private MandatoryPanel panelCommunicationChannelCombobox;
        /// <summary>
        /// Channel picker filled from the manager's list; its SelectedObject is a
        /// OneToOneRelationStruct whose RelatedObject holds the channel string.
        /// </summary>
        private OneToOneRelation oneToOneCommunicationChannel;
        #endregion containers
    }
}
