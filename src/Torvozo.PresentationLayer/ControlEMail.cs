/*
 * Builds an e-mail entry field: a text control for the address and a Send button docked to its
 * right inside one capture panel, both driven by an IEMailControlManager. Assigning Manager hands
 * the same manager to the inner text control, subscribes to the manager's PropertyChanged and
 * ValueCheckedFailed events, and replays every property through Manager_PropertyChanged. That
 * handler copies manager state into the label, the text control and the button, and enables Send
 * only when the value passes EMailHelper.IsEmailAddress. A click calls SendEMail on the manager,
 * and Dispose clears Manager so the event subscriptions are removed.
 */
using System;
using System.Windows.Forms;
using Torvozo.Helpers;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// Control E-Mail
    /// </summary>
    public class ControlEMail : ControlBaseCapture
    {
        /// <summary>
        /// Backing field for Manager; every handler below reads it and returns early while it is
        /// null.
        /// </summary>
        private IEMailControlManager _manager;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button buttonSend;
        private ControlString controlString;
        private System.Windows.Forms.Panel panelCapture;

        enum LocalizedTextEnum { Send }
        /// <summary>
        /// Prefix for localization keys; for the Send entry GetLocalizedText builds the key
        /// "ControlEMail_Send".
        /// </summary>
        private static string _localizationPrefix = typeof(ControlEMail).Name + "_";
        private static string GetLocalizedText(LocalizedTextEnum localizedText)
        {
            return GetLocalizedText(localizedText, string.Empty);
        }
        private static string GetLocalizedText(LocalizedTextEnum localizedText, string defaultValue)
        {
            string cultureVariable = _localizationPrefix + localizedText.ToString();
            // If the localization instance has already been disposed, the lookup falls back to the
            // given default instead of throwing.
            try
            {
                return Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, cultureVariable, null, defaultValue);
            }
            catch (System.ObjectDisposedException)
            {
                return defaultValue;
            }
        }


        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        public ControlEMail() : this(null)
        {
        }

        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        /// <param name="manager">Manager</param>
        public ControlEMail(IEMailControlManager manager) : base(manager)
        {
            //>> Designer support

            InitializeComponent();

            // Re-applies layout values after InitializeComponent while layout is suspended, and
            // some of them differ: the button is 41 wide instead of 42, the capture panel is 69
            // wide instead of 70, and the control itself gets a maximum height of 25. A zero width
            // in a MaximumSize means the width has no upper limit.
            this.panelCapture.SuspendLayout();
            this.SuspendLayout();

            // buttonSend
            this.buttonSend.AutoSize = true;
            this.buttonSend.Dock = System.Windows.Forms.DockStyle.Right;
            this.buttonSend.Location = new System.Drawing.Point(28, 0);
            this.buttonSend.Margin = new System.Windows.Forms.Padding(0);
            this.buttonSend.MaximumSize = new System.Drawing.Size(300, 25);
            this.buttonSend.MinimumSize = new System.Drawing.Size(10, 25);
            this.buttonSend.Size = new System.Drawing.Size(41, 25);
            this.buttonSend.TabIndex = 1;
            this.buttonSend.UseVisualStyleBackColor = true;

            // controlString
            this.controlString.AutoSize = true;
            this.controlString.Dock = System.Windows.Forms.DockStyle.Top;
            this.controlString.Location = new System.Drawing.Point(0, 0);
            this.controlString.Manager = null;
            this.controlString.Margin = new System.Windows.Forms.Padding(0);
            this.controlString.MaximumSize = new System.Drawing.Size(0, 25);
            this.controlString.MinimumSize = new System.Drawing.Size(19, 25);
            this.controlString.Padding = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.controlString.Size = new System.Drawing.Size(28, 25);
            this.controlString.SpecificDisplayTextVisible = false;
            this.controlString.TabIndex = 0;

            // panelCapture
            this.panelCapture.AutoSize = true;
            this.panelCapture.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelCapture.Location = new System.Drawing.Point(0, 0);
            this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
            this.panelCapture.MaximumSize = new System.Drawing.Size(0, 25);
            this.panelCapture.MinimumSize = new System.Drawing.Size(69, 25);
            this.panelCapture.Size = new System.Drawing.Size(69, 25);
            this.panelCapture.TabIndex = 2;

            // ControlEMail
            this.MaximumSize = new System.Drawing.Size(0, 25);
            this.MinimumSize = new System.Drawing.Size(67, 25);
            this.Size = new System.Drawing.Size(104, 25);
            this.SpecificCaptureControl = this.panelCapture;

            this.panelCapture.ResumeLayout(false);
            this.panelCapture.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

            // The localized caption replaces the "Send" designer caption only at run time, so the
            // designer keeps showing the literal text.
            if (!this.DesignMode)
            {
                this.buttonSend.Text = GetLocalizedText(LocalizedTextEnum.Send);
            }
            //<< Designer support

            Manager = manager;
        }

        /// <summary>
        /// Manager
        /// </summary>
        public IEMailControlManager Manager
        {
            get
            {
                return this._manager;
            }
            set
            {
                // The getter still returns the previous manager here, so its handlers are detached
                // before the field changes; otherwise the old manager would keep calling into this
                // control.
                if (Manager != null)
                {
                    Manager.ValueCheckedFailed -= Manager_ValueCheckedFailed;
                    Manager.PropertyChanged -= this.Manager_PropertyChanged;
                }

                if (this.controlString.Manager != null)
                {
                    this.controlString.Manager = null;
                }
                this._manager = value;
                base.Manager = this._manager;

                if (Manager != null)
                {
                    this.controlString.Manager = Manager;
                    Manager.ValueCheckedFailed += Manager_ValueCheckedFailed;
                    Manager.PropertyChanged += this.Manager_PropertyChanged;
                    // Replaying "AllProperties" runs every branch of the handler, so the label,
                    // text control, button and sizes match the new manager at once.
                    this.Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }

            // True only when the manager asks for a mandatory display, allows updates and this
            // control is enabled, so a disabled control never counts as mandatory. Only the
            // DisplayAsMandatory branch below uses it.
            bool displayAsMandatory = Manager.DisplayAsMandatory && Manager.AllowUpdate && this.Enabled;

            if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
            {
                this.controlString.Enabled = Manager.AllowUpdate;
            }

            if (e.PropertyName == "DisplayAsMandatory" || e.PropertyName == "AllProperties")
            {
                // The flag is pushed only when the text control holds a manager object other than
                // this one; because the setter gives both the same instance, the shared manager
                // keeps its own flag.
                if (!object.ReferenceEquals(this.controlString.Manager, Manager))
                {
                    this.controlString.Manager.DisplayAsMandatory = displayAsMandatory;
                }
            }

            if (e.PropertyName == "MaxLength" || e.PropertyName == "AllProperties")
            {
                this.controlString.Manager.MaxLength = Manager.MaxLength;
            }

            if (e.PropertyName == "Text" || e.PropertyName == "AllProperties")
            {
                string displayText = Manager.Text;
                if (!string.IsNullOrEmpty(displayText))
                {
                    // A non-empty caption gets the localized colon appended; an empty or null
                    // caption clears the label.
                    baseLabelText.Text = displayText + Internationalization.LocalizedText.Colon;
                }
                else
                {
                    baseLabelText.Text = string.Empty;
                }
            }

            if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
            {
                this.controlString.Manager.Value = Manager.Value;
                object value = this.controlString.Manager.Value;
                // Send is enabled only for a non-null value that EMailHelper.IsEmailAddress
                // accepts; the value is cast to string, so it must be one.
                this.buttonSend.Enabled = value != null && EMailHelper.IsEmailAddress((string)value);
            }

            if (e.PropertyName == "AllProperties" || e.PropertyName == "DisplayAsMandatory")
            {
                // Each limit uses the larger of the text control and the button (height plus
                // vertical margin). With the values set above that is max(25 + 0, 25 + 0) = 25 for
                // both limits, and a width of 0 leaves the width free. The panel then takes its
                // minimum size.
                this.SpecificCaptureControl.MaximumSize = new System.Drawing.Size(0, Math.Max(this.controlString.MaximumSize.Height + this.controlString.Margin.Vertical, this.buttonSend.MaximumSize.Height + this.buttonSend.Margin.Vertical));
                this.SpecificCaptureControl.MinimumSize = new System.Drawing.Size(0, Math.Max(this.controlString.MinimumSize.Height + this.controlString.Margin.Vertical, this.buttonSend.MinimumSize.Height + this.buttonSend.Margin.Vertical));
                this.SpecificCaptureControl.Size = this.SpecificCaptureControl.MinimumSize;
            }
        }

        private void Manager_ValueCheckedFailed(object sender, ValueCheckedFailedEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // Puts the caret in the address box so the user can correct the rejected value.
            this.controlString.textBox.Select();
            this.controlString.textBox.Focus();
        }

        private void buttonSend_Click(object sender, EventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // Sending is left entirely to the manager; this control only forwards the click.
            Manager.SendEMail();
        }

        private void ControlEMail_EnabledChanged(object sender, EventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // Enabled feeds the mandatory flag computed in the handler, so the DisplayAsMandatory
            // branch is re-run, which also resets the capture panel limits.
            this.Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("DisplayAsMandatory"));
        }

        /// <summary>
        /// Release object
        /// </summary>
        /// <param name="disposing">Disposing</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
            // Clearing Manager after base disposal detaches both event handlers and the text
            // control's manager, so the manager no longer holds references to this control.
            Manager = null;
        }

        /// <summary>
        /// Creates the child controls, wires the button's Click and this control's EnabledChanged
        /// handlers, and nests the text control and button in the capture panel; the constructor
        /// then overrides several of these values.
        /// </summary>
        private void InitializeComponent()
        {
            this.buttonSend = new System.Windows.Forms.Button();
            this.controlString = new ControlString();
            this.panelCapture = new System.Windows.Forms.Panel();
            this.panelCapture.SuspendLayout();
            this.SuspendLayout();
            // buttonSend
            this.buttonSend.AutoSize = true;
            this.buttonSend.Dock = System.Windows.Forms.DockStyle.Right;
            this.buttonSend.Location = new System.Drawing.Point(28, 0);
            this.buttonSend.Margin = new System.Windows.Forms.Padding(0);
            this.buttonSend.MaximumSize = new System.Drawing.Size(300, 25);
            this.buttonSend.MinimumSize = new System.Drawing.Size(10, 25);
            this.buttonSend.Name = "buttonSend";
            this.buttonSend.Size = new System.Drawing.Size(42, 25);
            this.buttonSend.TabIndex = 1;
            this.buttonSend.Text = "Send";
            this.buttonSend.UseVisualStyleBackColor = true;
            this.buttonSend.Click += new System.EventHandler(this.buttonSend_Click);
            // controlString
            this.controlString.AutoSize = true;
            this.controlString.BackColor = System.Drawing.SystemColors.Control;
            this.controlString.Dock = System.Windows.Forms.DockStyle.Top;
            this.controlString.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.controlString.Location = new System.Drawing.Point(0, 0);
            this.controlString.Manager = null;
            this.controlString.Margin = new System.Windows.Forms.Padding(0);
            this.controlString.MaximumSize = new System.Drawing.Size(0, 25);
            this.controlString.MinimumSize = new System.Drawing.Size(19, 25);
            this.controlString.Name = "controlString";
            this.controlString.Padding = new System.Windows.Forms.Padding(0, 0, 3, 0);
            this.controlString.Size = new System.Drawing.Size(28, 25);
            this.controlString.SpecificDisplayTextVisible = false;
            this.controlString.SpecificTextWidth = 35;
            this.controlString.TabIndex = 0;
            // panelCapture
            this.panelCapture.AutoSize = true;
            this.panelCapture.Controls.Add(this.controlString);
            this.panelCapture.Controls.Add(this.buttonSend);
            this.panelCapture.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelCapture.Location = new System.Drawing.Point(0, 0);
            this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
            this.panelCapture.MaximumSize = new System.Drawing.Size(0, 25);
            this.panelCapture.MinimumSize = new System.Drawing.Size(69, 25);
            this.panelCapture.Name = "panelCapture";
            this.panelCapture.Size = new System.Drawing.Size(70, 25);
            this.panelCapture.TabIndex = 2;
            // ControlEMail
            this.MinimumSize = new System.Drawing.Size(67, 25);
            this.Name = "ControlEMail";
            this.Size = new System.Drawing.Size(104, 25);
            this.SpecificCaptureControl = this.panelCapture;
            this.EnabledChanged += new System.EventHandler(this.ControlEMail_EnabledChanged);
            this.panelCapture.ResumeLayout(false);
            this.panelCapture.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
