/*
 * Property sheet for a payment type, bound to the payment type service and the payment-type
 * display. InitializeComponent places the content panel 34 pixels from the top at 512 by 350, and
 * enables the previous and next buttons.
 */
using Torvozo.Services;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using TorvoZo.Windows.Forms;

namespace Torvozo.ConfiguratorApplication
{
    internal class PropertySheetPaymentType : Torvozo.Application.PropertySheetControl
    {
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Runs only the layout setup, without the login, service or type display that the public
        /// constructor passes to the base.
        /// </summary>
        protected PropertySheetPaymentType()
        {
            InitializeComponent();
        }

        public PropertySheetPaymentType(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation) : 
            base(login, PaymentTypeServiceManager.MyInstance, HelperClass.PaymentTypeTypeDisplay) {
            InitializeComponent();
        }

        // Clean up any resources being used.
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only on an explicit dispose, before the base
            // cleanup.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        // Required method for Designer support - do not modify
        // the contents of this method with the code editor.
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // panelUserControl
            // 
            this.panelUserControl.Location = new System.Drawing.Point(0, 34);
            this.panelUserControl.Size = new System.Drawing.Size(512, 350);
            // 
            // PropertySheetPaymentType
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.NextEnabled = true;
            this.Name = "PropertySheetPaymentType";
            this.PreviousEnabled = true;
            this.ResumeLayout(false);
        }
        #endregion
    }
}
