/*
 * Shows a price category in the standard property sheet, giving the base control the login,
 * PriceCategoryServiceManager.MyInstance and the price category type display.
 */
using TorvoZo.Windows.Forms;
using Torvozo.Services;
using Torvozo.ConfiguratorPresentationLayer;
using Torvozo.Application;
using Torvozo.ConfiguratorServices;
using TorvoZo.Resources;

namespace Torvozo.ConfiguratorApplication
{
   internal class PropertySheetPriceCategory : Torvozo.Application.PropertySheetControl
   {
      private System.ComponentModel.IContainer components;

      protected PropertySheetPriceCategory()
      {
         InitializeComponent();
      }

      public PropertySheetPriceCategory(IWindowManager windowManagerOwner, LoginView login, bool isReadOnly, bool allowNavigation): base(login, PriceCategoryServiceManager.MyInstance, HelperClass.PriceCategoryTypeDisplay)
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
      /// Places the content panel 34 pixels down at 512 by 350 and turns on next and previous
      /// navigation.
      /// </summary>
      private void InitializeComponent()
      {
         this.SuspendLayout();
         //
         // PropertySheetPriceCategory
         //
         this.panelUserControl.Location = new System.Drawing.Point(0, 34);
         this.panelUserControl.Size = new System.Drawing.Size(512, 350);
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
         this.Name = "PropertySheetPriceCategory";
         NextEnabled = true;
         PreviousEnabled = true;
         this.ResumeLayout(false);
      }
   }
}
