/*
 * Shows a property sheet window driven by an IPropertySheetWindowManager. Assigning Manager hands
 * it to the base form and subscribes to its close, secondary-window and property-change events. It
 * also pulls SelectedObjects and PropertySheetControl into the form at once. When the window
 * closes, its DialogResult is copied back to the manager so the caller can read the outcome there.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    public class FormPropertySheet : TorvoZo.Windows.Forms.PropertySheetForm
    {
        // Private members

        private IPropertySheetWindowManager _manager;

        // Constructor

        public FormPropertySheet() : this(new PropertySheetWindowManager()) {}

        /// <summary>
        /// Size and location are assigned after the manager is attached. StartPosition must be
        /// Manual or the form ignores Location, which defaults to the top-left corner from
        /// PresentationLayerHelper.
        /// </summary>
        public FormPropertySheet(IPropertySheetWindowManager manager)
        {
            this.InitializeComponent();

            this.Manager = manager;

            this.Size = PresentationLayerHelper.cStandardWindowSize;
            this.StartPosition = FormStartPosition.Manual;
            this.Location = PresentationLayerHelper.cStandardWindowLocation;
        }

        #region Public Properties

        public IPropertySheetWindowManager Manager
        {
            get
            {
                return this._manager;
            }
            set
            {
                if (this.Manager != null)
                {
                    this.Manager.CloseWindowRequired -= new EventHandler(Manager_CloseWindowRequired);
                    this.Manager.SecondaryWindowRequired -= new TorvoZo.Windows.Forms.SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
                    this.Manager.PropertyChanged -= new PropertyChangedEventHandler(Manager_PropertyChanged);
                }

                this._manager = value;

                // Kept in step with the field so that the base form works on the same manager.
                base.Manager = this._manager;

                if (this.Manager != null)
                {
                    this.Manager.CloseWindowRequired += new EventHandler(Manager_CloseWindowRequired);
                    this.Manager.SecondaryWindowRequired += new TorvoZo.Windows.Forms.SecondaryWindowEventHandler(Manager_SecondaryWindowRequired);
                    this.Manager.PropertyChanged += new PropertyChangedEventHandler(Manager_PropertyChanged);

                    // Refreshes both bound values in one call through the "AllProperties" name.
                    this.Manager_PropertyChanged(this.Manager,
                        new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion

        #region Protected Methods

        /// <summary>
        /// The result is copied after the base handlers run, including when one of them cancels the
        /// close.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);

            if (this.Manager != null)
            {
                this.Manager.DialogResult = this.DialogResult;
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// This runs only while a manager is attached: the handler is subscribed only to a non-null
        /// manager and detached before that manager is replaced.
        /// </summary>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "SelectedObjects" ||
                e.PropertyName == "AllProperties")
            {
                this.BoundObjects = this.Manager.SelectedObjects;
            }

            if (e.PropertyName == "PropertySheetControl" ||
                e.PropertyName == "AllProperties")
            {
                this.PropertySheetControl = this.Manager.PropertySheetControl;
            }
        }

        private void Manager_CloseWindowRequired(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Secondary window requests are forwarded to the shared helper, with this form as the
        /// first argument.
        /// </summary>
        private void Manager_SecondaryWindowRequired(object sender, TorvoZo.Windows.Forms.SecondaryWindowEventArgs e)
        {
            PresentationLayerHelper.OnSecondaryWindowRequired(this, e);
        }
        #endregion

        #region Dispose

        protected override void Dispose(bool disposing)
        {
            if (disposing &&
                this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
            // Setting Manager to null detaches all three handlers and also clears base.Manager.
            this.Manager = null;
        }
        #endregion

        #region Windows Forms Designer generated code

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// ValidationButtons shows Cancel, Ok and Apply. The header and picture controls touched
        /// here are inherited from the base form.
        /// </summary>
        private void InitializeComponent()
        {
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
            this.panelHeader.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelGlossaryDefinition
            // 
            this.labelGlossaryDefinition.Size = new System.Drawing.Size(279, 52);
            // 
            // FormPropertySheet
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(592, 366);
            this.Name = "FormPropertySheet";
            this.Text = "FormPropertySheet";
            this.ValidationButtons = TorvoZo.Windows.Forms.SecondaryWindowForm.ValidationButtonsEnum.Cancel | TorvoZo.Windows.Forms.SecondaryWindowForm.ValidationButtonsEnum.Ok | TorvoZo.Windows.Forms.SecondaryWindowForm.ValidationButtonsEnum.Apply;
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
            this.panelHeader.ResumeLayout(false);
            this.panelHeader.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
