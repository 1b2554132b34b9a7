/*
 * A Button that cannot take focus by mouse and does not activate its window when clicked, and that
 * can paint itself from per-state images instead of the standard face. The mouse overrides keep
 * hover and press flags and invalidate the control. OnPaint picks an image from those flags,
 * Enabled and Focused, stretches it to the control in nine pieces and draws the text on top.
 * WndProc answers the mouse-activate message with no-activate.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
  public class NoActivationButton : Button
  {
    #region Construction, Destruction

    public NoActivationButton()
    {
      // Turning off Selectable keeps a click from moving focus to the button; UpdateStyles
      // reapplies the changed style to the control.
      this.SetStyle(ControlStyles.Selectable, false);
      this.UpdateStyles();
      InitializeComponent();

      this.Name = "NoActivationButton";
    }

    #endregion Construction, Destruction

    #region State images

    private bool _mouseOver;
    private bool _mouseDown;

    /// <summary>Images drawn instead of the button face in each state; null falls back to BackgroundImageNormal.</summary>
    public Image BackgroundImageNormal { get; set; }
    public Image BackgroundImageMouseOver { get; set; }
    public Image BackgroundImageClick { get; set; }
    public Image BackgroundImageFocus { get; set; }
    public Image BackgroundImageDisabled { get; set; }

    /// <summary>Width and height of the image borders kept unscaled when the image is stretched to the button.</summary>
    public int CutHorizontal { get; set; }
    public int CutVertical { get; set; }

    protected override void OnMouseEnter(EventArgs e) { _mouseOver = true; Invalidate(); base.OnMouseEnter(e); }
    protected override void OnMouseLeave(EventArgs e) { _mouseOver = false; Invalidate(); base.OnMouseLeave(e); }
    protected override void OnMouseDown(MouseEventArgs e) { _mouseDown = true; Invalidate(); base.OnMouseDown(e); }
    protected override void OnMouseUp(MouseEventArgs e) { _mouseDown = false; Invalidate(); base.OnMouseUp(e); }

    protected override void OnPaint(PaintEventArgs e)
    {
      // Priority is disabled, then pressed, then hover, then focused; with none of these the
      // result is null, which the next line replaces with the normal image.
      Image image = !Enabled ? BackgroundImageDisabled : _mouseDown ? BackgroundImageClick : _mouseOver ? BackgroundImageMouseOver : Focused ? BackgroundImageFocus : null;
      image = image ?? BackgroundImageNormal;
      if (image == null)
      {
        base.OnPaint(e);
        return;
      }
      // The base painting is skipped when an image exists, so the area is first filled with the
      // parent's back color and transparent image pixels show that color.
      if (Parent != null)
      {
        using (SolidBrush brush = new SolidBrush(Parent.BackColor)) e.Graphics.FillRectangle(brush, ClientRectangle);
      }
      // Nine parts: the corners keep their size, edges stretch one way, the middle both ways.
      int cx = Math.Min(CutHorizontal, Math.Min(image.Width, Width) / 2);
      // Each cut is clamped to half the smaller of image and control size so opposite corners
      // never overlap; e.g. CutHorizontal 20, image 30 wide and button 100 wide gives cx = min(20,
      // 15) = 15.
      int cy = Math.Min(CutVertical, Math.Min(image.Height, Height) / 2);
      // Four boundaries per axis split source and target into three columns and rows; with image
      // width 30 and cx 15, sx is {0, 15, 15, 30}, so the middle column is zero wide.
      int[] sx = { 0, cx, image.Width - cx, image.Width };
      int[] sy = { 0, cy, image.Height - cy, image.Height };
      int[] dx = { 0, cx, Width - cx, Width };
      int[] dy = { 0, cy, Height - cy, Height };
      for (int i = 0; i < 3; i++)
      {
        for (int j = 0; j < 3; j++)
        {
          Rectangle source = Rectangle.FromLTRB(sx[i], sy[j], sx[i + 1], sy[j + 1]);
          Rectangle target = Rectangle.FromLTRB(dx[i], dy[j], dx[i + 1], dy[j + 1]);
          // Empty pieces such as that zero-wide middle column are skipped rather than drawn.
          if (source.Width > 0 && source.Height > 0 && target.Width > 0 && target.Height > 0)
          {
            e.Graphics.DrawImage(image, target, source, GraphicsUnit.Pixel);
          }
        }
      }
      // Text is drawn after every image piece so it stays on top, centered in the client area.
      TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
    }

    #endregion State images

    #region Protected methods

    protected override void WndProc(ref Message m)
    {
      // Returning MA_NOACTIVATE without calling the base handler keeps the click from activating
      // the window that holds the button.
      if (m.Msg == (int)Messages.WM_MOUSEACTIVATE)
      {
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
