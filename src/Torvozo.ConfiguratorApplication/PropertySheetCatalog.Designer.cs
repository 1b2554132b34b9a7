using Torvozo.Application;
using Torvozo.ConfiguratorServices;

namespace Torvozo.ConfiguratorApplication
{
  internal class PropertySheetCatalog : PropertySheetControl
  {
    private System.ComponentModel.IContainer components = null;

    protected PropertySheetCatalog()
    {
      InitializeComponent();
    }

    public PropertySheetCatalog(TorvoZo.Windows.Forms.IWindowManager windowManagerOwner, Torvozo.Services.LoginView login, bool isReadOnly, bool allowNavigation)
      : base(login, CatalogServiceManager.MyInstance, HelperClass.CatalogTypeDisplay)
    {
      InitializeComponent();
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      this.SuspendLayout();
      this.panelUserControl.Location = new System.Drawing.Point(0, 34);
      this.panelUserControl.Size = new System.Drawing.Size(512, 350);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
      this.Name = "PropertySheetCatalog";
      this.NextEnabled = true;
      this.PreviousEnabled = true;
      this.ResumeLayout(false);
    }
  }
}
