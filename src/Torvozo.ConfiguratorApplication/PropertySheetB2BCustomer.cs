/*
 * Property sheet control for B2B customers. The public constructor binds the base sheet to the
 * B2BCustomerServiceManager singleton and the B2B customer display type from HelperClass, using
 * the given login. InitializeComponent only adjusts the inherited panel's position and size, the
 * scaling mode and the control name. Dispose releases the components container before the base
 * control.
 */
using System;
using System.ComponentModel;

using TorvoZo.Windows.Forms;

using Torvozo.Services;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.PresentationLayer;
using PropertySheetControl = Torvozo.Application.PropertySheetControl;


namespace Torvozo.ConfiguratorApplication
{
    internal class PropertySheetB2BCustomer : PropertySheetControl
    {
        /// <summary>
        /// This constructor only lays out the control and does not pass a login or service to the
        /// base.
        /// </summary>
        protected PropertySheetB2BCustomer()
        {
            this.InitializeComponent();
        }

        public PropertySheetB2BCustomer(IWindowManager windowManagerOwner, LoginView login, Boolean isReadOnly, Boolean allowNavigation)
            : base(login, B2BCustomerServiceManager.MyInstance, HelperClass.B2BCustomerTypeDisplay)
        {
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// panelUserControl is declared by the base; here it is placed 34 pixels down at 512×350.
        /// </summary>
        void InitializeComponent()
        {
            this.SuspendLayout();
            this.panelUserControl.Location = new System.Drawing.Point(0, 34);
            this.panelUserControl.Size = new System.Drawing.Size(512, 350);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Name = "PropertySheetB2BCustomer";
            this.ResumeLayout(false);
        }

        #endregion

        System.ComponentModel.IContainer components = null;
    }
}
