/*
 * A touch-friendly side pad for a TreeView that stacks scroll, expand/collapse and check buttons
 * in one 48-pixel column and shows only those the attached tree's state calls for. Assigning
 * ControlToBeFed subscribes to the tree's after-check, after-collapse, after-expand and
 * after-select events, and each of them re-runs UpdateButtonStates to place, enable and re-image
 * the buttons and resize the pad. Scroll buttons send window scroll messages to the tree's handle
 * and then refresh the layout. Holding a scroll button starts a timer that repeats the scroll at a
 * shrinking interval. Disposing detaches both the button handlers and the tree subscriptions.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Windows;
using TorvoZo.Drawing;
using TorvoZo.Resources;

namespace TorvoZo.Windows.Forms
{
  public partial class TreeViewPad : UserControl, ITouchScreenControl
  {
    #region Variables

    /// <summary>
    /// Starts true and is exposed read-write through CustomLocation; ApplyCustomLocation is the
    /// alignment used for the custom case.
    /// </summary>
    private bool _customLocation = true;

    #region Frequently used Images

    /// <summary>
    /// Static, so the four bitmaps are loaded once at 32x32 and shared by every pad;
    /// UpdateButtonStates swaps between them on the toggle and check buttons.
    /// </summary>
    static Image _imageChecked = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Checked", 32, 32);
    static Image _imageUnchecked = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Status.Unchecked", 32, 32);
    static Image _imageExpand = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Expand", 32, 32);
    static Image _imageCollapse = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Collapse", 32, 32);

    #endregion

    #region Referenced controls and structs


    /// <summary>
    /// The fed touchControl 
    /// </summary>
    private TreeView _treeView;

    /// <summary>
    /// Put together current button state information.
    /// </summary>
    private User32.SCROLLINFO _scrollInfo;
    /// <summary>
    /// Both structs are reused for every scroll query, so each GetScrollBarInfo or GetScrollInfo
    /// call overwrites what the previous one wrote.
    /// </summary>
    private User32.SCROLLBARINFO _scrollBarInfo;
    /// <summary>
    /// The button whose MouseDown started the repeat timer; ClickTick re-sends its scroll on every
    /// tick.
    /// </summary>
    private ActionButton _buttonRepeat;

    #endregion
    #endregion

    #region Constructor

    /// <summary>
    /// Constructor of the tree view pad
    /// </summary>
    public TreeViewPad()
    {
      this.InitializeComponent();
      // Handlers can only be attached after InitializeComponent, because the buttons are created
      // there.
      this.AddRemoveEventHandlers(true);

      this.Font = Fonts.DefaultFont;
      this.BackColor = Colors.Anthracite;

      // Initialize ActionButton Parameters
      buttonScrollDown.Tag = 3u;   // SB_PAGEDOWN
      // The Tag holds the scroll request code that NavigateClick sends as wParam, and it is
      // unboxed there as uint, so the u suffix is required: a boxed int would throw on that cast.
      // The same codes serve both axes, and the message type chooses the axis.
      buttonScrollUp.Tag = 2u;     // SB_PAGEUP
      buttonScrollRight.Tag = 3u;  // SB_PAGERIGHT
      buttonScrollLeft.Tag = 2u;   // SB_PAGELEFT

      _scrollBarInfo = new User32.SCROLLBARINFO();
      // Marshal.SizeOf yields the unmanaged struct size, which the Win32 scroll functions expect
      // in cbSize.
      _scrollBarInfo.cbSize = (uint)Marshal.SizeOf(_scrollBarInfo);

      _scrollInfo = new User32.SCROLLINFO();
      _scrollInfo.cbSize = (uint)Marshal.SizeOf(_scrollInfo);

      // The mask makes GetScrollInfo fill page, position, range and track position, which the
      // enable checks in UpdateButtonStates read.
      _scrollInfo.fMask = (uint)(User32.SCROLLINFOMask.SIF_PAGE | User32.SCROLLINFOMask.SIF_POS | 
                          User32.SCROLLINFOMask.SIF_RANGE | User32.SCROLLINFOMask.SIF_TRACKPOS);
    }

    /// <summary>
    /// Method for attaching and detaching events
    /// </summary>
    private void AddRemoveEventHandlers(bool add)
    {
      // The add and remove branches mirror each other. Removing with a new delegate works because
      // delegates compare equal by target and method.
      if (add)
      {
        this.buttonCheck.Click += new EventHandler(this.CheckClick);
        this.buttonToggleNode.Click += new EventHandler(this.ToggleNodeClick);
        this.buttonScrollLeft.Click += new EventHandler(this.NavigateClick);
        this.buttonScrollLeft.MouseDown += new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollLeft.MouseUp += new MouseEventHandler(this.NavigateMouseUp);
        this.buttonScrollRight.Click += new EventHandler(this.NavigateClick);
        this.buttonScrollRight.MouseDown += new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollRight.MouseUp += new MouseEventHandler(this.NavigateMouseUp);
        this.buttonScrollDown.Click += new EventHandler(this.NavigateClick);
        this.buttonScrollDown.MouseDown += new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollDown.MouseUp += new MouseEventHandler(this.NavigateMouseUp);
        this.buttonScrollUp.Click += new EventHandler(this.NavigateClick);
        this.buttonScrollUp.MouseDown += new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollUp.MouseUp += new MouseEventHandler(this.NavigateMouseUp);
        this.timerClick.Tick += new EventHandler(this.ClickTick);
      }
      else
      {
        this.buttonCheck.Click -= new EventHandler(this.CheckClick);
        this.buttonToggleNode.Click -= new EventHandler(this.ToggleNodeClick);
        this.buttonScrollLeft.Click -= new EventHandler(this.NavigateClick);
        this.buttonScrollLeft.MouseDown -= new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollLeft.MouseUp -= new MouseEventHandler(this.NavigateMouseUp);
        this.buttonScrollRight.Click -= new EventHandler(this.NavigateClick);
        this.buttonScrollRight.MouseDown -= new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollRight.MouseUp -= new MouseEventHandler(this.NavigateMouseUp);
        this.buttonScrollDown.Click -= new EventHandler(this.NavigateClick);
        this.buttonScrollDown.MouseDown -= new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollDown.MouseUp -= new MouseEventHandler(this.NavigateMouseUp);
        this.buttonScrollUp.Click -= new EventHandler(this.NavigateClick);
        this.buttonScrollUp.MouseDown -= new MouseEventHandler(this.NavigateMouseDown);
        this.buttonScrollUp.MouseUp -= new MouseEventHandler(this.NavigateMouseUp);
        this.timerClick.Tick -= new EventHandler(this.ClickTick);
      }
    }

    protected override void OnVisibleChanged(EventArgs e)
    {
      base.OnVisibleChanged(e);
      // Stopping the timer here keeps a pad that was hidden mid-hold from continuing to scroll.
      this.timerClick.Stop();
    }

    /// <summary>
    /// Applies button dependent logic.
    /// </summary>
    private void UpdateButtonStates()
    {
      // Without a tree there is nothing to measure, and reading Handle on a disposed control would
      // throw.
      if (_treeView == null || _treeView.IsDisposed)
      {
        return;
      }

      // Position buttons one below each other
      Int32 topPosition = 0;
      // topPosition is passed by reference through each placement call, and its final value
      // becomes the pad height.
      Int32 usedButtons = 0;

      #region Position of the scroll buttons
      User32.GetScrollBarInfo(_treeView.Handle, (uint)Win32Command.OBJID_VSCROLL, ref _scrollBarInfo);
      // rgState[0] describes the scroll bar as a whole; the bar counts as present whenever its
      // invisible flag is clear.
      bool verticalScrollExists = ((_scrollBarInfo.rgState[0] & User32.ScrollBarStates.STATE_SYSTEM_INVISIBLE) !=
                                   User32.ScrollBarStates.STATE_SYSTEM_INVISIBLE);
      buttonScrollUp.Visible = buttonScrollDown.Visible = verticalScrollExists;

      if (verticalScrollExists)
      {
        usedButtons += ScrollPad.PlaceButton(buttonScrollUp, ref topPosition);
        usedButtons += ScrollPad.PlaceButton(buttonScrollDown, ref topPosition);
      }

      // Determine whether it's possible to scroll up or down
      User32.GetScrollInfo(_treeView.Handle, (int)SBConstant.SB_VERT, ref _scrollInfo);
      buttonScrollUp.Enabled = verticalScrollExists && (_scrollInfo.nPos > _scrollInfo.nMin);
      // Down stays enabled while nPos + nPage does not exceed nMax. For example, with nMin 0, nMax
      // 99 and nPage 20, it is enabled at nPos 79 (79+20=99) and disabled at nPos 80 (100 > 99).
      buttonScrollDown.Enabled = verticalScrollExists && (!(_scrollInfo.nPos + _scrollInfo.nPage > _scrollInfo.nMax));

      #endregion

      #region Position of the navigation buttons
      // Reuses the same struct, replacing the vertical result with the horizontal one.
      User32.GetScrollBarInfo(_treeView.Handle, (uint)Win32Command.OBJID_HSCROLL, ref _scrollBarInfo);
      bool horizontalScrollExists = ((_scrollBarInfo.rgState[0] & User32.ScrollBarStates.STATE_SYSTEM_INVISIBLE) !=
                                  User32.ScrollBarStates.STATE_SYSTEM_INVISIBLE);
      buttonScrollLeft.Visible = buttonScrollRight.Visible = horizontalScrollExists;

      if (horizontalScrollExists)
      {
        // The placement order up, down, right, left, toggle, check gives the top-to-bottom
        // stacking of whichever buttons are visible.
        usedButtons += ScrollPad.PlaceButton(buttonScrollRight, ref topPosition);
        usedButtons += ScrollPad.PlaceButton(buttonScrollLeft, ref topPosition);
      }

      // Determine whether it's possible to scroll left or right
      User32.GetScrollInfo(_treeView.Handle, (int)SBConstant.SB_HORZ, ref _scrollInfo);
      buttonScrollLeft.Enabled = horizontalScrollExists && (_scrollInfo.nPos > _scrollInfo.nMin);
      buttonScrollRight.Enabled = horizontalScrollExists && (!(_scrollInfo.nPos + _scrollInfo.nPage > _scrollInfo.nMax));

      #endregion

      // May be null; both the toggle and the check button are then disabled.
      TreeNode selectedNode = _treeView.SelectedNode;

      #region Position of the toggle node button, if node is selectable
      buttonToggleNode.Visible = _treeView.ShowPlusMinus;

      if (_treeView.ShowPlusMinus)
      {
        usedButtons += ScrollPad.PlaceButton(buttonToggleNode, ref topPosition);
        // The image shows the action a press would take: collapse for an expanded node, expand
        // otherwise.
        buttonToggleNode.Image = selectedNode != null && selectedNode.IsExpanded ? _imageCollapse : _imageExpand;
        // Enabled only when the selected node has children to expand or collapse.
        buttonToggleNode.Enabled = selectedNode != null && selectedNode.Nodes.Count > 0;
      }
      #endregion

      #region Positions of the check box button, if node has one
      buttonCheck.Visible = _treeView.CheckBoxes;

      if (_treeView.CheckBoxes)
      {
        usedButtons += ScrollPad.PlaceButton(buttonCheck, ref topPosition);
        buttonCheck.Image = selectedNode != null && selectedNode.Checked ? _imageChecked : _imageUnchecked;
        buttonCheck.Enabled = selectedNode != null;
      }
      #endregion

      #region Position of the filler panel

      // The filler update receives the button count and may move topPosition further before it
      // becomes the height.
      ScrollPad.UpdateFiller(usedButtons, this, ref topPosition);
      #endregion

      this.Height = topPosition;
    }

    #endregion

    #region Navigation methods

    private void NavigateMouseDown(object sender, MouseEventArgs e)
    {
      // Resetting to 300 ms makes every new press start slowly, regardless of how far a previous
      // hold sped up.
      this.timerClick.Interval = 300;
      this.timerClick.Start();
      this._buttonRepeat = sender as ActionButton;
    }

    private void NavigateMouseUp(object sender, MouseEventArgs e)
    {
      this.timerClick.Stop();
    }

    private void NavigateClick(object sender, EventArgs e)
    {
      // The direction comes from the button passed as sender.
      ActionButton button = sender as ActionButton;
      // The left and right buttons send WM_HSCROLL and all others WM_VSCROLL. A zero lParam
      // addresses the tree's own standard scroll bar.
      uint Message = button == this.buttonScrollLeft || button == this.buttonScrollRight
                       ? (uint)Win32Command.WM_HSCROLL
                       : (uint)Win32Command.WM_VSCROLL;
      UIntPtr uMessage = new UIntPtr((uint)button.Tag);

      User32.SendMessage(this._treeView.Handle, Message, uMessage, IntPtr.Zero);

      // Refreshing after each scroll disables a button once its limit is reached, which is also
      // what ends a held repeat.
      UpdateButtonStates();
    }

    private void ClickTick(object sender, EventArgs e)
    {
      // A repeat happens only while some mouse button is still held down.
      if (Control.MouseButtons != 0)
      {
        this.NavigateClick(this._buttonRepeat, EventArgs.Empty);
        // The interval drops by 50 ms per tick down to a floor of 50: 300, 250, 200, 150, 100, 50,
        // then it stays at 50.
        this.timerClick.Interval = this.timerClick.Interval > 50 ? this.timerClick.Interval - 50 : 50;
        // UpdateButtonStates, run inside NavigateClick, has just disabled the button if the scroll
        // reached its end, so the timer stops there.
        if (!this._buttonRepeat.Enabled)
        {
          this.timerClick.Stop();
        }
      }
    }

    /// <summary>
    /// The layout is not refreshed here; the tree's AfterExpand or AfterCollapse event runs
    /// UpdateButtonStates instead.
    /// </summary>
    private void ToggleNodeClick(object sender, EventArgs e)
    {
      if (_treeView != null && _treeView.SelectedNode != null)
      {
        if (_treeView.SelectedNode.IsExpanded)
        {
          _treeView.SelectedNode.Collapse();
        }
        else
        {
          _treeView.SelectedNode.Expand();
        }
      }
    }

    /// <summary>
    /// Flipping Checked raises the tree's AfterCheck, and that event handler refreshes the button
    /// image.
    /// </summary>
    private void CheckClick(object sender, EventArgs e)
    {
      if (_treeView != null && _treeView.SelectedNode != null)
      {
        _treeView.SelectedNode.Checked = !_treeView.SelectedNode.Checked;
      }
    }



    #endregion

    #region Tree node event handlers

    private void AfterNodeChecked(Object sender, TreeViewEventArgs e)
    {
      UpdateButtonStates();
    }

    private void AfterNodeCollapsed(Object sender, TreeViewEventArgs e)
    {
      UpdateButtonStates();
    }

    private void AfterNodeExpanded(Object sender, TreeViewEventArgs e)
    {
      UpdateButtonStates();
    }

    private void AfterNodeSelected(Object sender, TreeViewEventArgs e)
    {
      UpdateButtonStates();
    }

    #endregion

    #region Public access

    public Control ControlToBeFed
    {
      get { return _treeView; }
      set
      {
        // The previous tree's subscriptions are removed first, so only the current tree drives
        // this pad.
        if (_treeView != null)
        {
          _treeView.AfterCheck -= new TreeViewEventHandler(this.AfterNodeChecked);
          _treeView.AfterCollapse -= new TreeViewEventHandler(this.AfterNodeCollapsed);
          _treeView.AfterExpand -= new TreeViewEventHandler(this.AfterNodeExpanded);
          _treeView.AfterSelect -= new TreeViewEventHandler(this.AfterNodeSelected);
        }
        // A value that is not a TreeView leaves the pad with no tree, and later updates return
        // early.
        _treeView = value as TreeView;
        if (_treeView != null)
        {
          _treeView.AfterCheck += new TreeViewEventHandler(this.AfterNodeChecked);
          _treeView.AfterCollapse += new TreeViewEventHandler(this.AfterNodeCollapsed);
          _treeView.AfterExpand += new TreeViewEventHandler(this.AfterNodeExpanded);
          _treeView.AfterSelect += new TreeViewEventHandler(this.AfterNodeSelected);
          // Lays out the buttons immediately for the newly attached tree instead of waiting for
          // its first event.
          this.UpdateButtonStates();
        }
      }
    }

    public bool MayOverlay
    {
      // Always false for this pad.
      get { return false; }
    }

    /// <summary>
    /// True if control bas custom location for every parent, which means no standard location code is executed.
    /// If custom location is set to false, than the control gets first properties from parent. If this
    /// are not set than GetSatndardLocation is called.
    /// </summary>
    public bool CustomLocation
    {
      get { return _customLocation; }
      set { _customLocation = value; }
    }

    public void ApplyCustomLocation()
    {
      // Positioning is handed to the shared touchscreen alignment helper with this pad as its
      // argument.
      TouchScreenExtension.AlignTouchscreenExtensionFormBottomRightOutside(this);
    }

    #endregion

    #region Clean up operation

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        AddRemoveEventHandlers(false);

        if (ControlToBeFed != null)
        {
          // Going through the setter detaches the tree's event handlers, so the tree's later
          // events no longer reach a disposed pad.
          ControlToBeFed = null;
        }

        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    #endregion

  }
}
