/*
 * Shows read-only, multiline text supplied by an IInformationDataWindowManager, with a check box
 * that toggles word wrapping. Assigning Manager subscribes to its PropertyChanged and
 * CloseWindowRequired events and replays an "AllProperties" change. That replay copies
 * InformationText into the text box and adds or removes the touch screen keyboard extension
 * according to UseTouchScreenExtension. The manager closes the window by raising
 * CloseWindowRequired.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    public class FormInformationData : TorvoZo.Windows.Forms.SecondaryWindowForm
    {
        # region Localization
        /// <summary>
        /// This domain is passed together with the enum's integer value to GetLocalizedText, so
        /// WordWrap looks up entry 0 in domain 40.
        /// </summary>
        private const int _cLocalizationDomain = 40;

        internal enum LocalizationEnum
        {
            WordWrap
        }

        internal static string FindMessage(LocalizationEnum localizationNumber)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
                                                                                           _cLocalizationDomain,
                                                                                           (int) localizationNumber);
        }
        # endregion

        private IInformationDataWindowManager _manager = null;
        /// <summary>
        /// Unhooks the old manager, stores the new one and forwards it to the base form, then hooks
        /// the new manager and replays all properties so the text box and touch screen state match
        /// it.
        /// </summary>
        public IInformationDataWindowManager Manager
        {
            get { return _manager; }
            set
            {
                if (Manager != null)
                {
                    Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }

                _manager = value;
                base.Manager = _manager;

                if (Manager != null)
                {
                    Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
                    Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        /// <summary>
        /// Delegates with a null manager, which leaves the text box empty until Manager is
        /// assigned.
        /// </summary>
        public FormInformationData()
            : this(null)
        {
        }

        public FormInformationData(IInformationDataWindowManager manager)
        {
            InitializeComponent();
            // Replaces the designer's default caption with localized text before any manager is
            // attached.
            checkBoxWordWrap.Text = FindMessage(LocalizationEnum.WordWrap);
            Manager = manager;
        }

        protected override void OnShown(System.EventArgs e)
        {
            base.OnShown(e);
            // Once the window is visible, moves the caret to the end of the text with an empty
            // selection.
            textBox.Select(textBox.Text.Length, 0);
        }

        private void Manager_CloseWindowRequired(object sender, System.EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Manager is read without a null check. In this code the handler runs only from the
        /// Manager setter or from the manager's own events, and both cases have a non-null manager.
        /// </summary>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "InformationText" || e.PropertyName == "AllProperties")
            {
                textBox.Text = Manager.InformationText;
            }

            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(textBox, Torvozo.PresentationLayer.PresentationLayerHelper.PadKeyboard);
                }
                else
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBox);
                }
            }
        }

        private void checkBoxWordwrap_CheckedChanged(object sender, System.EventArgs e)
        {
            // The designer starts the check box checked, which matches the TextBox default of
            // WordWrap = true.
            textBox.WordWrap = checkBoxWordWrap.Checked;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Removes the touch screen extension from the text box while the text box is still
                // valid.
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(textBox);
                if (components != null) { components.Dispose(); }
            }
            base.Dispose(disposing);

            // Clearing Manager after base disposal unhooks the manager's events from this form.
            Manager = null;
        }

        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TextBox textBox;
        private System.Windows.Forms.CheckBox checkBoxWordWrap;

        #region InitializeComponent()
        private void InitializeComponent()
        {
			this.textBox = new System.Windows.Forms.TextBox();
			this.checkBoxWordWrap = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(592, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(592, 301);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.checkBoxWordWrap);
			this.panelUserControl.Controls.Add(this.textBox);
			// 
			// textBox
			// 
			this.textBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBox.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.textBox.Location = new System.Drawing.Point(12, 29);
			this.textBox.Multiline = true;
			this.textBox.Name = "textBox";
			this.textBox.ReadOnly = true;
			this.textBox.ScrollBars = System.Windows.Forms.ScrollBars.Both;
			this.textBox.Size = new System.Drawing.Size(568, 248);
			this.textBox.TabIndex = 1;
			// 
			// checkBoxWordWrap
			// 
			this.checkBoxWordWrap.AutoSize = true;
			this.checkBoxWordWrap.Checked = true;
			this.checkBoxWordWrap.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBoxWordWrap.Location = new System.Drawing.Point(12, 6);
			this.checkBoxWordWrap.Name = "checkBoxWordWrap";
			this.checkBoxWordWrap.Size = new System.Drawing.Size(81, 17);
			this.checkBoxWordWrap.TabIndex = 0;
			this.checkBoxWordWrap.Text = "Word Wrap";
			this.checkBoxWordWrap.UseVisualStyleBackColor = true;
			this.checkBoxWordWrap.CheckedChanged += new System.EventHandler(this.checkBoxWordwrap_CheckedChanged);
			// 
			// FormInformationData
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(592, 366);
			this.Name = "FormInformationData";
			this.Text = "FormInformationData";
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.panelUserControl.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

        }
        #endregion
        #endregion

    }
}
