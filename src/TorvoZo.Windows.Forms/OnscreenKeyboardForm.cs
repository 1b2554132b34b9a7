/*
 * A tool window that hosts a KeyboardPad inside an auto-sizing ActionPadGui and opens at the
 * bottom-right of the primary screen's working area. When the pad changes size,
 * KeyboardSizeChanged keeps the form's horizontal center and pushes it back inside the working
 * area of the screen it is on. _size holds the size from the previous change, so each new size is
 * measured against it and then stored.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
  public class OnscreenKeyboardForm : NoActivationForm
  {
    #region Private Fields

    private KeyboardPad _keyboard;
    private ActionPadGui _actionPadGui;
    private System.Drawing.Size _size;
    private System.ComponentModel.IContainer components;

    #endregion Private Fields

    #region Construction, Destruction

    public OnscreenKeyboardForm()
    {
      InitializeComponent();

      _keyboard = new KeyboardPad();
      _keyboard.DynamicDisplay = false;
      _keyboard.Location = new Point(2, 2);
      _keyboard.ShowCloseButton = true;
      _actionPadGui = new ActionPadGui();
      _actionPadGui.AutoSize = true;
      _actionPadGui.AutoSizeMode = AutoSizeMode.GrowAndShrink;
      _actionPadGui.Controls.Add(_keyboard);
      _actionPadGui.Margin = new Padding(2);
      _actionPadGui.SizeChanged += KeyboardSizeChanged;

      this.AutoSize = true;
      this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
      this.Controls.Add(_actionPadGui);
      this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
      // Placed from the form's size at this point; later size changes go through
      // KeyboardSizeChanged.
      this.Location = new Point(
        Screen.PrimaryScreen.WorkingArea.Right - this.Width,
        Screen.PrimaryScreen.WorkingArea.Bottom - this.Height
      );
      this.ShowInTaskbar = true;
      this.StartPosition = FormStartPosition.Manual;
      this.Text = "TORVOZO - OnscreenKeyboard";

      // Baseline for the first KeyboardSizeChanged call.
      _size = this.Size;
    }

    #endregion Construction, Destruction

    #region Private and Protected Methods

    private void KeyboardSizeChanged(object sender, EventArgs e)
    {
      var s = Screen.FromControl(this).WorkingArea;
      // Moves left by half the growth to keep the center; e.g. old width 400 and new width 500
      // give (400 - 500) / 2 = -50.
      this.Left += (_size.Width - this.Width) / 2;
      // Right and bottom are clamped before left and top, so a form larger than the working area
      // ends up aligned to its top-left corner.
      if (this.Right > s.Right)
      {
        this.Left = s.Right - this.Width;
      }
      if (this.Bottom > s.Bottom)
      {
        this.Top = s.Bottom - this.Height;
      }

      if (this.Left < s.Left)
      {
        this.Left = s.Left;
      }
      if (this.Top < s.Top)
      {
        this.Top = s.Top;
      }

      _size = this.Size;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (_actionPadGui != null)
        {
          _actionPadGui.SizeChanged -= KeyboardSizeChanged;
          _actionPadGui.Dispose();
          _actionPadGui = null;
        }
        if (_keyboard != null)
        {
          _keyboard.Dispose();
          _keyboard = null;
        }

        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      this.SuspendLayout();
      // 
      // OnscreenKeyboardForm
      //
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.ClientSize = new System.Drawing.Size(292, 266);
      this.KeyPreview = true;
      this.Name = "OnscreenKeyboardForm";
      this.Text = "OnscreenKeyboardForm";
      this.ResumeLayout(false);

    }

    #endregion Private and Protected Methods
  }
}
