/*
 * A column of touch buttons that page-scrolls another control, ControlToBeFed, by sending it
 * scroll messages. Setting that control, and each click, runs UpdateButtonStates, which reads the
 * target's scroll bars through User32, shows only the pairs for visible bars, enables each button
 * by scroll position, stacks the visible buttons top-down and pads the column with disabled filler
 * buttons up to SideBar.ButtonCount. A click sends WM_VSCROLL or WM_HSCROLL with the page code
 * stored in the button's Tag. Holding a button starts timerClick, which repeats the click at an
 * interval shrinking to 50 ms until the mouse is released or the button becomes disabled.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Forms;
using TorvoZo.Resources;
using TorvoZo.Drawing;

namespace TorvoZo.Windows.Forms
{
  public class ScrollPad : UserControl, ITouchScreenControl
  {
    #region Private Fields

    /// <summary>
    /// Repeat timer: NavigateMouseDown starts it; mouse-up, a visibility change and ClickTick stop
    /// it.
    /// </summary>
    protected Timer timerClick;
    protected NoActivationActionButton buttonScrollUp;
    protected NoActivationActionButton buttonScrollDown;
    private ActionButton _buttonRepeat;
    protected NoActivationActionButton buttonScrollRight;
    protected NoActivationActionButton buttonScrollLeft;
    /// <summary>ScrollInfo Struktur.</summary>
    /// <remarks>Die Struktur wird über <see cref="UpdateButtonStates"/>
    /// mit Daten gefüllt.</remarks>
    protected User32.SCROLLINFO _scrollInfo;
    /// <summary>ScrollBarInfo Struktur.</summary>
    /// <remarks>Die Struktur wird über <see cref="UpdateButtonStates"/>
    /// mit Daten gefüllt.</remarks>
    protected User32.SCROLLBARINFO _scrollBarInfo;
    private Control _controlToBeFed;
    private IContainer components;
    private bool _customLocation = true;

    #endregion Private Fields

    #region Construction, Destruction

    public ScrollPad()
    {
      InitializeComponent();

      AddRemoveEventHandlers(true);

      this.Font = Fonts.DefaultFont;
      this.BackColor = Colors.Anthracite;

      // store common properties
      buttonScrollDown.Tag = 3u; // SB_PAGEDOWN
      buttonScrollUp.Tag = 2u; // SB_PAGEUP
      buttonScrollRight.Tag = 3u; // SB_PAGERIGHT
      buttonScrollLeft.Tag = 2u; // SB_PAGELEFT

      _scrollBarInfo = new User32.SCROLLBARINFO();
      // GetScrollBarInfo and GetScrollInfo require cbSize to hold the structure size, so it is set
      // once here and kept for every call.
      _scrollBarInfo.cbSize = (UInt32)Marshal.SizeOf(_scrollBarInfo);

      _scrollInfo = new User32.SCROLLINFO();
      _scrollInfo.cbSize = (uint)Marshal.SizeOf(_scrollInfo);
      _scrollInfo.fMask = 0x17u; // SIF_RANGE | SIF_PAGE | SIF_POS | SIF_TRACKPOS
    }

    #endregion Construction, Destruction

    #region Public and Internal Methods

    /// <summary>
    /// Called with true in the constructor and false in Dispose; both branches must list the same
    /// handlers so every subscription is removed.
    /// </summary>
    private void AddRemoveEventHandlers(bool add)
    {
      if (add)
      {
        // NavigateButtonClick
        buttonScrollUp.Click += NavigateClick;
        buttonScrollUp.MouseDown += NavigateMouseDown;
        buttonScrollUp.MouseUp += NavigateMouseUp;
        buttonScrollDown.Click += NavigateClick;
        buttonScrollDown.MouseDown += NavigateMouseDown;
        buttonScrollDown.MouseUp += NavigateMouseUp;
        buttonScrollRight.Click += NavigateClick;
        buttonScrollRight.MouseDown += NavigateMouseDown;
        buttonScrollRight.MouseUp += NavigateMouseUp;
        buttonScrollLeft.Click += NavigateClick;
        buttonScrollLeft.MouseDown += NavigateMouseDown;
        buttonScrollLeft.MouseUp += NavigateMouseUp;

        timerClick.Tick += ClickTick;
      }
      else
      {
        buttonScrollUp.Click -= NavigateClick;
        buttonScrollUp.MouseDown -= NavigateMouseDown;
        buttonScrollUp.MouseUp -= NavigateMouseUp;
        buttonScrollDown.Click -= NavigateClick;
        buttonScrollDown.MouseDown -= NavigateMouseDown;
        buttonScrollDown.MouseUp -= NavigateMouseUp;
        buttonScrollRight.Click -= NavigateClick;
        buttonScrollRight.MouseDown -= NavigateMouseDown;
        buttonScrollRight.MouseUp -= NavigateMouseUp;
        buttonScrollLeft.Click -= NavigateClick;
        buttonScrollLeft.MouseDown -= NavigateMouseDown;
        buttonScrollLeft.MouseUp -= NavigateMouseUp;
        timerClick.Tick -= ClickTick;
      }
    }

    protected override void OnVisibleChanged(EventArgs e)
    {
      base.OnVisibleChanged(e);
      // Stopping here keeps a held repeat from scrolling on while the pad is hidden.
      timerClick.Stop();
    }

    protected virtual void UpdateButtonStates()
    {
      // With no live target the buttons keep their last state and height.
      if (ControlToBeFed == null || ControlToBeFed.IsDisposed) return;

      // y is the bottom of the last placed control and becomes the pad's height.
      int y = 0; 
      int buttonCount = 0;
      
      bool shouldShowVertical;

      User32.GetScrollBarInfo(ControlToBeFed.Handle, 0xFFFFFFFBu /*OBJID_VSCROLL*/, ref _scrollBarInfo);
      // rgState[0] is the state of the bar itself; only a bar flagged invisible (0x8000) hides its
      // pair.
      shouldShowVertical = (_scrollBarInfo.rgState[0] != 0x00008000);
      // invisible state -> do not show

      buttonScrollUp.Visible = buttonScrollDown.Visible = shouldShowVertical;
      if (shouldShowVertical)
      {
        buttonCount += PlaceButton(buttonScrollUp, ref y);
        buttonCount += PlaceButton(buttonScrollDown, ref y);
      }

      // The same _scrollInfo is filled for the vertical bar here and overwritten by the horizontal
      // read below.
      User32.GetScrollInfo(ControlToBeFed.Handle, 1 /*SB_VERT*/, ref _scrollInfo);
      buttonScrollUp.Enabled = shouldShowVertical && (_scrollInfo.nPos > _scrollInfo.nMin);
      // Down stays enabled while nPos + nPage <= nMax; e.g. nMin 0, nMax 99, nPage 20: nPos 79
      // gives 99 and is enabled, nPos 80 gives 100 and is disabled.
      buttonScrollDown.Enabled = shouldShowVertical && (_scrollInfo.nPos + _scrollInfo.nPage <= _scrollInfo.nMax);

      {
        User32.GetScrollBarInfo(ControlToBeFed.Handle, 0xFFFFFFFAu /*OBJID_HSCROLL*/, ref _scrollBarInfo);
        bool shouldShowHorizontal = (_scrollBarInfo.rgState[0] != 0x00008000);
        // invisible state -> do not show

        buttonScrollLeft.Visible = buttonScrollRight.Visible = shouldShowHorizontal;
        if (shouldShowHorizontal)
        {
          // Stacking order follows these calls, so Right sits above Left whatever the designer
          // locations are.
          buttonCount += PlaceButton(buttonScrollRight, ref y);
          buttonCount += PlaceButton(buttonScrollLeft, ref y);
        }

        User32.GetScrollInfo(ControlToBeFed.Handle, 0 /*SB_HORZ*/, ref _scrollInfo);
        buttonScrollLeft.Enabled = shouldShowHorizontal && (_scrollInfo.nPos > _scrollInfo.nMin);
        buttonScrollRight.Enabled = shouldShowHorizontal && (_scrollInfo.nPos + _scrollInfo.nPage <= _scrollInfo.nMax);
      }

      UpdateFiller(buttonCount, this, ref y);

      // The pad takes the height of the stacked buttons plus fillers.
      Height = y;
    }

    /// <summary>
    /// Puts the control directly below the previous one and returns 1 so callers can count placed
    /// controls; it does not check Visible.
    /// </summary>
    internal static int PlaceButton(Control button, ref int y)
    {
      button.Top = y;
      y = button.Bottom;
      return 1;
    }

    internal static void UpdateFiller(int buttonCount, Control control, ref int y)
    {
      Size defaultFillerSize = Size.Empty;
      // The size of the last non-filler child in Controls order wins.
      foreach (Control c in control.Controls)
      {
        if (!c.Name.StartsWith("Filler"))
        {
          defaultFillerSize = c.Size;
        }
      }
      // Reached only when every child is a filler or there are none; 48 is scaled, e.g. a factor
      // of 1.5 gives 72.
      if (defaultFillerSize.IsEmpty)
      {
        int w = (int)Math.Ceiling(48f * UniversalResourceAccessor.ScalingFactor.Width);
        int h = (int)Math.Ceiling(48f * UniversalResourceAccessor.ScalingFactor.Height);
        defaultFillerSize = new Size(w, h);
      }

      // add fillers when less buttons are around
      // remove them if things are good again
      for (int i = 0; i >= 0; )
      {
        String key = "Filler" + (++i).ToString();
        // Fillers are named Filler1, Filler2 and so on; while fewer than SideBar.ButtonCount
        // controls are placed, one is reused or created disabled and placed. E.g. 2 buttons with
        // ButtonCount 5 place Filler1 to Filler3; from Filler4 on, existing fillers are removed
        // until the first missing name sets i to -1 and ends the loop.
        if (buttonCount < SideBar.ButtonCount)
        {
          // add items
          bool exists = control.Controls.ContainsKey(key);
          Control c = exists ? control.Controls[key] : new NoActivationActionButton();
          if (!exists)
          {
            c.Name = key;
            c.Enabled = false;
            c.Size = defaultFillerSize;
            control.Controls.Add(c);
          }
          buttonCount += PlaceButton(c, ref y);
        }
        else
        {
          // remove items
          if (control.Controls.ContainsKey(key))
          {
            control.Controls.RemoveByKey(key);
          }
          else
          {
            i = -1;
          }
        }
      }
    }

    #endregion Public and Internal Methods

    #region Event Handling

    private void NavigateMouseDown(object sender, MouseEventArgs e)
    {
      // tell the timer which button is pressed & start it
      timerClick.Interval = 300;
      // The first repeat comes 300 ms after the press.
      timerClick.Start();
      // Read by the repeat timer, which clicks this button while it stays pressed.
      _buttonRepeat = sender as ActionButton;
    }

    private void NavigateMouseUp(object sender, MouseEventArgs e)
    {
      timerClick.Stop();
    }

    private void NavigateClick(object sender, EventArgs e)
    {
      uint uMsg = 0;

      // The cast to uint unboxes Tag, so Tag must hold a boxed uint page code or the click throws
      // InvalidCastException.
      ActionButton button = sender as ActionButton;
      if(button==buttonScrollLeft || button==buttonScrollRight)
        uMsg = (uint)Messages.WM_HSCROLL;
      else
        uMsg = (uint)Messages.WM_VSCROLL;

      // wParam
      UIntPtr wParam = new UIntPtr((uint)(button.Tag));

      // SendMessage returns only after the target has handled the message, so UpdateButtonStates
      // reads the new position.
      User32.SendMessage(_controlToBeFed.Handle, uMsg, wParam, IntPtr.Zero);

      UpdateButtonStates();
    }

    private void ClickTick(object sender, EventArgs e)
    {
      // as soon as the mouse is no longer down, stop generating events
      if (Control.MouseButtons != 0)
      {
        // Each tick repeats the click and cuts the interval by 50 ms: 300, 250, 200 and so on down
        // to a floor of 50.
        NavigateClick(_buttonRepeat, EventArgs.Empty);

        // speed up down to 50ms
        timerClick.Interval = (timerClick.Interval > 50) ? timerClick.Interval - 50 : 50;

        // when the button becomes disabled, stop repeating!
        if (!_buttonRepeat.Enabled)
        {
          timerClick.Stop();
        }
      }
    }

    #endregion Event Handling

    #region Resource Disposal

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        AddRemoveEventHandlers(false);

        // Assigning null goes through the setter, whose UpdateButtonStates call returns at once on
        // null.
        if (this.ControlToBeFed != null)
        {
          this.ControlToBeFed = null;
        }

        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    #endregion Resource Disposal

    #region Designer

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ScrollPad));
      this.buttonScrollUp = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonScrollDown = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.timerClick = new System.Windows.Forms.Timer(this.components);
      this.buttonScrollRight = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.buttonScrollLeft = new TorvoZo.Windows.Forms.NoActivationActionButton();
      this.SuspendLayout();
      // 
      // buttonScrollUp
      // 
      this.buttonScrollUp.AutoCloseDropDown = true;
      this.buttonScrollUp.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      this.buttonScrollUp.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollUp.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollUp.Image")));
      this.buttonScrollUp.Location = new System.Drawing.Point(0, 0);
      this.buttonScrollUp.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollUp.Name = "buttonScrollUp";
      this.buttonScrollUp.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollUp.TabIndex = 93;
      this.buttonScrollUp.UseVisualStyleBackColor = true;
      // 
      // buttonScrollDown
      // 
      this.buttonScrollDown.AutoCloseDropDown = true;
      this.buttonScrollDown.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      this.buttonScrollDown.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollDown.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollDown.Image")));
      this.buttonScrollDown.Location = new System.Drawing.Point(0, 48);
      this.buttonScrollDown.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollDown.Name = "buttonScrollDown";
      this.buttonScrollDown.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollDown.TabIndex = 92;
      this.buttonScrollDown.UseVisualStyleBackColor = true;
      // 
      // timerClick
      // 
      this.timerClick.Interval = 300;
      // 
      // buttonScrollRight
      // 
      this.buttonScrollRight.AutoCloseDropDown = true;
      this.buttonScrollRight.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      this.buttonScrollRight.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollRight.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollRight.Image")));
      this.buttonScrollRight.Location = new System.Drawing.Point(0, 96);
      this.buttonScrollRight.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollRight.Name = "buttonScrollRight";
      this.buttonScrollRight.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollRight.TabIndex = 96;
      this.buttonScrollRight.UseVisualStyleBackColor = true;
      // 
      // buttonScrollLeft
      // 
      this.buttonScrollLeft.AutoCloseDropDown = true;
      this.buttonScrollLeft.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(96)))), ((int)(((byte)(106)))), ((int)(((byte)(116)))));
      this.buttonScrollLeft.ForeColor = System.Drawing.Color.Black;
      this.buttonScrollLeft.Image = ((System.Drawing.Image)(resources.GetObject("buttonScrollLeft.Image")));
      this.buttonScrollLeft.Location = new System.Drawing.Point(0, 144);
      this.buttonScrollLeft.MinimumSize = new System.Drawing.Size(48, 48);
      this.buttonScrollLeft.Name = "buttonScrollLeft";
      this.buttonScrollLeft.Size = new System.Drawing.Size(48, 48);
      this.buttonScrollLeft.TabIndex = 97;
      this.buttonScrollLeft.UseVisualStyleBackColor = true;
      // 
      // ScrollPad
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F,96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.Controls.Add(this.buttonScrollLeft);
      this.Controls.Add(this.buttonScrollRight);
      this.Controls.Add(this.buttonScrollDown);
      this.Controls.Add(this.buttonScrollUp);
      this.Name = "ScrollPad";
      this.Size = new System.Drawing.Size(48, 192);
      this.ResumeLayout(false);

    }

    #endregion Designer

    #region ITouchScreenControl Members

    /// <summary>
    /// The setter refreshes the buttons at once so they match the new target.
    /// </summary>
    public Control ControlToBeFed
    {
      get
      {
        return _controlToBeFed;
      }
      set
      {
        _controlToBeFed = value;
        UpdateButtonStates();
      }
    }

    /// <summary>
    /// Always false for this pad.
    /// </summary>
    public bool MayOverlay { get { return false; } }

    public bool CustomLocation { get { return _customLocation; } set { _customLocation = value; } }
    /// <summary>
    /// Positioning is left to TouchScreenExtension, which aligns the pad bottom-right outside its
    /// form.
    /// </summary>
    public void ApplyCustomLocation() { TouchScreenExtension.AlignTouchscreenExtensionFormBottomRightOutside(this); }
    #endregion ITouchScreenControl Members
  }
}
