/*
 * Shows a product in the standard property sheet, giving the base control the login,
 * ProductServiceManager.MyInstance and the product type display.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using TorvoZo.Resources;

namespace Torvozo.ConfiguratorApplication
{
   internal class PropertySheetProduct : Torvozo.Application.PropertySheetControl
   {
      private System.ComponentModel.IContainer components;

      protected PropertySheetProduct()
      {
         InitializeComponent();
      }

      public PropertySheetProduct(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation): base(login, ProductServiceManager.MyInstance, HelperClass.ProductTypeDisplay)
      {
         InitializeComponent();
      }

      protected override void Dispose(bool disposing)
      {
         if (disposing && components != null)
            components.Dispose();
         base.Dispose(disposing);
      }

      /// <summary>
      /// Moves the content panel 34 pixels down, sizes it to 512 by 350 and enables next and
      /// previous navigation.
      /// </summary>
      private void InitializeComponent()
      {
         this.SuspendLayout();
         //
         // PropertSheetProduct
         //
         this.panelUserControl.Location = new System.Drawing.Point(0, 34);
         this.panelUserControl.Size = new System.Drawing.Size(512, 350);
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
         this.Name = "PropertSheetProduct";
         NextEnabled = true;
         PreviousEnabled = true;
         this.ResumeLayout(false);
      }
   }
}
