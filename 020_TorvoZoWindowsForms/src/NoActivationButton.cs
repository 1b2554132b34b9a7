using System;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
  /// <summary>
  /// Button that cannot take focus and does not activate its window, so typing or scrolling keeps
  /// going to the active window.
  /// </summary>
  public class NoActivationButton : Button
  {
    #region Construction, Destruction

    public NoActivationButton()
    {
      // Not selectable, so clicks and tabbing never move focus onto it.
      this.SetStyle(ControlStyles.Selectable, false);
      this.UpdateStyles();
      InitializeComponent();

      this.Name = "NoActivationButton";
    }

    #endregion Construction, Destruction

    #region Protected methods

    protected override void WndProc(ref Message m)
    {
      if (m.Msg == (int)Messages.WM_MOUSEACTIVATE)
      {
        // Answer the mouse-activate request with no activation and skip default handling, so the
        // window under the touch stays inactive.
        m.Result = new IntPtr((int)WindowVariations.MA_NOACTIVATE);
        return;
      }

      base.WndProc(ref m);
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #endregion Protected methods

    #region Designer

    private System.ComponentModel.IContainer components;
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
    }

    #endregion Designer
  }
}
