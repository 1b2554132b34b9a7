/*
 * Edits the connection settings of one or more online services through a working copy. The
 * constructor seeds the copy from the first service in the array and fills the controls. Each
 * control's change handler writes its value into the copy and rebuilds the full-address preview
 * through the manager. On OK, OnClosing asks the manager to validate the copy and keeps the dialog
 * open on failure. OnClosed then writes the settings into every service in the array. Touch-screen
 * keyboards are attached or detached whenever the Manager reports a change to its touch-screen
 * setting.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer {
    internal partial class FormOnLineService : TorvoZo.Windows.Forms.SecondaryWindowForm {
        /// <summary>
        /// Each value is the text number looked up inside _cLocalizationDomain, so renumbering a
        /// member changes which localized string a control shows.
        /// </summary>
        private enum LocalizationEnum: int {
            Server = 0,
            UseSecuredProtocol = 1,
            PortNumber = 2,
            ServiceAddress = 3,
            Timeout = 4,
            FullAddress = 5
        }
        private const int _cLocalizationDomain = 24;
        /// <summary>
        /// Resolves a caption from the localization file by domain and text number.
        /// </summary>
        private static string FindMessage(LocalizationEnum localizationNumber) {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        /// <summary>
        /// May be null, as with the parameterless constructor; then no validation happens on OK and
        /// the full-address preview stays empty.
        /// </summary>
        private IOnLineConfigurationWindowManager _manager = null;
        /// <summary>
        /// The caller's objects; they are written only in OnClosed and only when the dialog ends
        /// with OK, so Cancel leaves them unchanged.
        /// </summary>
        private OnLineService[] _onLineServicesToUpdate;
        /// <summary>
        /// Working copy edited by the change handlers, keeping the caller's services untouched
        /// until the dialog is confirmed.
        /// </summary>
        private OnLineService _localOnLineService = new OnLineService();

        /// <summary>
        /// Gives a form with no manager and no services, so the controls show the defaults of a new
        /// OnLineService.
        /// </summary>
        public FormOnLineService()
            : this(null, null) {
        }

        public FormOnLineService(IOnLineConfigurationWindowManager manager, OnLineService[] onLineService) {
            InitializeComponent();
            if (!this.DesignMode) {
                // Runtime captions replace the designer texts; field labels get the localized
                // colon appended, while the check box and group box do not.
                this.labelServer.Text = FindMessage(LocalizationEnum.Server) + Torvozo.Internationalization.LocalizedText.Colon;
                this.checkBoxUseSecuredProtocol.Text = FindMessage(LocalizationEnum.UseSecuredProtocol);
                this.labelPortNumber.Text = FindMessage(LocalizationEnum.PortNumber) + Torvozo.Internationalization.LocalizedText.Colon;
                this.labelServiceAddress.Text = FindMessage(LocalizationEnum.ServiceAddress) +  Torvozo.Internationalization.LocalizedText.Colon;
                this.labelTimeout.Text = FindMessage(LocalizationEnum.Timeout) + Torvozo.Internationalization.LocalizedText.Colon;                
                this.groupBoxFullAddress.Text = FindMessage(LocalizationEnum.FullAddress);
            }
            // Subscribed before the manager settings are copied below, so a
            // UseTouchScreenExtension change notification raised by those assignments reaches the
            // handler. The matching unsubscribe is in Dispose.
            this.Manager.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler(this.Manager_PropertyChanged);

            _manager = manager;
            if (_manager != null) {
                this.Manager.DefinitionImage = _manager.DefinitionImage;
                this.Manager.DefinitionText = _manager.DefinitionText;
                this.Manager.TitleIcon = _manager.TitleIcon;
                this.Manager.TitleText = _manager.TitleText;
                this.Manager.UseTouchScreenExtension = _manager.UseTouchScreenExtension;
            }

            _onLineServicesToUpdate = onLineService;
            this.labelFullAddress.Text = string.Empty;
            // Only the first element seeds the form; all elements later receive the same edited
            // values. A null or empty array keeps the defaults.
            if ((_onLineServicesToUpdate != null) && (_onLineServicesToUpdate.Length > 0)) {
                _localOnLineService.Id = _onLineServicesToUpdate[0].Id;
                _localOnLineService.Name = _onLineServicesToUpdate[0].Name;
                _localOnLineService.Server = _onLineServicesToUpdate[0].Server;
                _localOnLineService.UseSecuredProtocol = _onLineServicesToUpdate[0].UseSecuredProtocol;
                _localOnLineService.PortNumber = _onLineServicesToUpdate[0].PortNumber;
                _localOnLineService.ServiceAddress = _onLineServicesToUpdate[0].ServiceAddress;
                _localOnLineService.TimeoutInSeconds = _onLineServicesToUpdate[0].TimeoutInSeconds;
            }

            this.UserControlHeader = _localOnLineService.Name;
            // Each assignment raises the control's change handler, which writes the same value
            // back into the working copy and recomputes the preview; for example, PortNumber 8080
            // becomes the text "8080" and parses back to 8080.
            this.textBoxServer.Text = _localOnLineService.Server;
            this.maskedTextBoxPortNumber.Text = _localOnLineService.PortNumber.ToString();
            this.checkBoxUseSecuredProtocol.Checked = _localOnLineService.UseSecuredProtocol;
            this.textBoxServiceAddress.Text = _localOnLineService.ServiceAddress;
            this.maskedTextBoxTimeout.Text = _localOnLineService.TimeoutInSeconds.ToString();
            this.UpdateFullAddress();
        }

        /// <summary>
        /// Puts the caret in the server field once the form is visible, since focus requests made
        /// before showing have no effect.
        /// </summary>
        protected override void OnShown(EventArgs e) {
            base.OnShown(e);
            if (this.textBoxServer.CanSelect) {
                this.textBoxServer.Select();
            }
            if (this.textBoxServer.CanFocus) {
                this.textBoxServer.Focus();
            }
        }

        /// <summary>
        /// Runs validation only when closing with OK and a manager is present. Any other close
        /// proceeds without checks.
        /// </summary>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e) {
            base.OnClosing(e);
            if (!e.Cancel) {
                if (this.DialogResult == System.Windows.Forms.DialogResult.OK) {
                    if (_manager != null) {
                        System.Windows.Forms.Cursor savedCursor = this.Cursor;
                        this.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                        // The wait cursor covers this call, which is where validation happens.
                        OnLineServiceValidityEnum isOnLineServiceValid = _manager.IsOnLineServiceValid(_localOnLineService);
                        System.Windows.Forms.Control currentControl = null;
                        // Maps the reported field to its input control; an unlisted non-OK result
                        // still cancels the close but moves focus nowhere.
                        switch (isOnLineServiceValid) {
                            case OnLineServiceValidityEnum.ServerIsNotValid: currentControl = this.textBoxServer; break;
                            case OnLineServiceValidityEnum.PortNumberIsNotValid: currentControl = this.maskedTextBoxPortNumber; break;
                            case OnLineServiceValidityEnum.UseSecuredProtocolIsNotValid: currentControl = this.checkBoxUseSecuredProtocol; break;
                            case OnLineServiceValidityEnum.ServiceAddressIsNotValid: currentControl = this.textBoxServiceAddress; break;
                            case OnLineServiceValidityEnum.TimeoutInSecondsIsNotValid: currentControl = this.maskedTextBoxTimeout; break;
                        }
                        if (currentControl != null) {
                            if (currentControl.CanSelect && currentControl.CanFocus) {
                                currentControl.Select();
                                currentControl.Focus();
                            }
                            else {
                                // When the faulty control cannot take focus, focus moves to the
                                // next tab stop after it, wrapping around and including nested
                                // controls.
                                SelectNextControl(currentControl, true, true, true, true);
                            }
                        }
                        // Keeps the dialog open for any result other than AllIsOK, so OnClosed
                        // does not copy invalid settings.
                        e.Cancel = (isOnLineServiceValid != OnLineServiceValidityEnum.AllIsOK);

                        this.Cursor = savedCursor;
                    }
                }
            }
        }

        /// <summary>
        /// Copies the five connection fields into every service in the array; Id and Name are never
        /// overwritten.
        /// </summary>
        protected override void OnClosed(EventArgs e) {
            base.OnClosed(e);
            if ((this.DialogResult == System.Windows.Forms.DialogResult.OK) && (_onLineServicesToUpdate != null)) {
                foreach (OnLineService onLineService in _onLineServicesToUpdate) {
                    onLineService.Server = _localOnLineService.Server;
                    onLineService.UseSecuredProtocol = _localOnLineService.UseSecuredProtocol;
                    onLineService.PortNumber = _localOnLineService.PortNumber;
                    onLineService.ServiceAddress = _localOnLineService.ServiceAddress;
                    onLineService.TimeoutInSeconds = _localOnLineService.TimeoutInSeconds;
                }
            }
        }

        void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e) {
            // "AllProperties" is treated as a change to every property, so a bulk notification
            // also refreshes the keyboards.
            if ((e.PropertyName == "UseTouchScreenExtension") || (e.PropertyName == "AllProperties")) {
                if (this.Manager.UseTouchScreenExtension) {
                    // Numeric fields get the numeric pad, and the free-text fields get the full
                    // pad keyboard.
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.textBoxServer, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.maskedTextBoxPortNumber, Torvozo.PresentationLayer.PresentationLayerHelper.NumericPadKeyboard);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.textBoxServiceAddress, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.maskedTextBoxTimeout, Torvozo.PresentationLayer.PresentationLayerHelper.NumericPadKeyboard);
                }
                else {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxServer);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.maskedTextBoxPortNumber);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.textBoxServiceAddress);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(this.maskedTextBoxTimeout);
                }
            }
        }

        /// <summary>
        /// The manager builds the address text from the working copy; without a manager the preview
        /// is blank.
        /// </summary>
        private void UpdateFullAddress() {
            if (_manager != null) {
                this.labelFullAddress.Text = _manager.GetOnLineServiceFullAddress(_localOnLineService);
            }
            else {
                this.labelFullAddress.Text = string.Empty;
            }
        }

        private void textBoxServer_TextChanged(object sender, EventArgs e) {
            _localOnLineService.Server = this.textBoxServer.Text;
            this.UpdateFullAddress();
        }

        private void maskedTextBoxPortNumber_TextChanged(object sender, EventArgs e) {
            // Spaces from the space prompt character are stripped before parsing, so " 443"
            // becomes 443, and an empty box becomes 0.
            _localOnLineService.PortNumber = (!string.IsNullOrEmpty(this.maskedTextBoxPortNumber.Text) ? int.Parse(this.maskedTextBoxPortNumber.Text.Replace(" ", "")) : 0);
            this.UpdateFullAddress();
        }

        private void checkBoxUseSecuredProtocol_CheckedChanged(object sender, EventArgs e) {
            _localOnLineService.UseSecuredProtocol = this.checkBoxUseSecuredProtocol.Checked;
            this.UpdateFullAddress();
        }

        private void textBoxServiceAddress_TextChanged(object sender, EventArgs e) {
            _localOnLineService.ServiceAddress = this.textBoxServiceAddress.Text;
            this.UpdateFullAddress();
        }

        private void maskedTextBoxTimeout_TextChanged(object sender, EventArgs e) {
            // Parsed the same way as the port number; the six-digit mask limits the value to at
            // most 999999 seconds.
            _localOnLineService.TimeoutInSeconds = (!string.IsNullOrEmpty(this.maskedTextBoxTimeout.Text) ? int.Parse(this.maskedTextBoxTimeout.Text.Replace(" ", "")) : 0);
            this.UpdateFullAddress();
        }
    }
}
