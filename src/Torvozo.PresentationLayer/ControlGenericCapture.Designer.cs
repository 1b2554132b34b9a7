namespace Torvozo.PresentationLayer
{
  partial class ControlGenericCapture
  {
    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    private System.Windows.Forms.TableLayoutPanel tableLayoutPanelControls;
    private Torvozo.PresentationLayer.ControlBoolean controlBoolean;
    private System.Windows.Forms.Panel panelCapture;


  }
}
