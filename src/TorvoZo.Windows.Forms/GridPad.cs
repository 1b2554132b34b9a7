/*
 * Drives a DevExpress grid view from a narrow strip of touch buttons: page scrolling with
 * press-and-hold repeat, expanding or collapsing the focused group row, and a floating on-screen
 * keyboard for auto filter row editors. Assigning ControlToBeFed hooks the grid view's events, and
 * each of them calls UpdateButtonStates, which recomputes visibility, enabled state, scroll step
 * and the pad's own height. The keyboard form is built lazily on the first shown editor and
 * reused, with its key layout switched per column and saved or restored around numeric columns.
 * Dispose unhooks everything and releases the keyboard objects it created.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using TorvoZo.Drawing;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Base;
using System.Diagnostics.CodeAnalysis;

#endregion

namespace TorvoZo.Windows.Forms
{
	public partial class GridPad : UserControl, ITouchScreenControl
	{
		/// <summary>
		/// Custom makes GridViewShownEditor return before the keyboard form is shown, so the caller
		/// supplies its own input.
		/// </summary>
		public enum FilterHandler
		{
			Keyboard,
			NumericKeyboard,
			Custom
		}

		/// <summary>
		/// When the static GetFilterHandlerMethod is set, it decides for every focused column and
		/// the built-in numeric type test is skipped.
		/// </summary>
		public delegate FilterHandler GetFilterHandlerDelegate(GridColumn gridColumn);
		public KeyboardPad FilterKeyboardPad;

		/// <summary>
		/// Created once by CreateKeyboardPad and only hidden, never disposed, between editors until
		/// Dispose.
		/// </summary>
		private NoActivationForm _keyboardForm;
		public static GetFilterHandlerDelegate GetFilterHandlerMethod;
		private static Image _imageExpand = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Expand", 32, 32);
		private static Image _imageCollapse = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Collapse", 32, 32);
		/// <summary>
		/// The scroll button last pressed; ClickTick repeats its click while the mouse button is
		/// held.
		/// </summary>
		private ActionButton _buttonRepeat;

		private Grid _grid;
		private DevExpress.XtraGrid.Views.Grid.GridView _gridView;

		// remembers the state of the KeyboardPad
		private bool _allowFunctionKeys, _allowKeys, _allowNavigationKeys, _allowNumericKeys, 
					_showFunctionKeys, _showKeys, _showNavigationKeys, _showNumericKeys,
					_restoreKeyboardSettings;

		/// <summary>
		/// With CreateKeyboardPad only called while _keyboardForm is null, each of these lists
		/// holds at most one object, kept so Dispose can release it.
		/// </summary>
		private List<ActionPadGui> _actionPadGui = new List<ActionPadGui>();
		private List<NoActivationForm> _noActivationForm = new List<NoActivationForm>();
		private List<KeyboardPad> _keyboardPad = new List<KeyboardPad>();

		public GridPad()
		{
			InitializeComponent();
			// Only the vertical scroll buttons, the repeat timer and the toggle button get
			// handlers here; Dispose removes the same set with false.
			AddRemoveEventHandlers(true);
			Font = Fonts.DefaultFont;
			BackColor = Colors.Anthracite;
		}

		private void AddRemoveEventHandlers(bool add)
		{
			if (add)
			{
				buttonScrollUp.Click += NavigateClick;
				buttonScrollUp.MouseDown += NavigateMouseDown;
				buttonScrollUp.MouseUp += NavigateMouseUp;
				buttonScrollDown.Click += NavigateClick;
				buttonScrollDown.MouseDown += NavigateMouseDown;
				buttonScrollDown.MouseUp += NavigateMouseUp;
				timerClick.Tick += ClickTick;
				buttonToggleRow.Click += ToggleClick;
			}
			else
			{
				buttonScrollUp.Click -= NavigateClick;
				buttonScrollUp.MouseDown -= NavigateMouseDown;
				buttonScrollUp.MouseUp -= NavigateMouseUp;
				buttonScrollDown.Click -= NavigateClick;
				buttonScrollDown.MouseDown -= NavigateMouseDown;
				buttonScrollDown.MouseUp -= NavigateMouseUp;
				timerClick.Tick -= ClickTick;
				buttonToggleRow.Click -= ToggleClick;
			}
		}

		/// <summary>
		/// Any visibility change stops repeat scrolling and hides the keyboard, a separate
		/// top-level form that would otherwise stay on screen; the parent form hook covers the form
		/// itself being hidden.
		/// </summary>
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			if (Visible && ParentForm != null)
			{
				ParentForm.VisibleChanged += ParentFormVisibleChanged;

			}
			timerClick.Stop();
			HideKeyboardForm();
		}

		/// <summary>
		/// Unsubscribes as soon as the parent hides, so the next OnVisibleChanged can subscribe
		/// again without stacking handlers.
		/// </summary>
		private void ParentFormVisibleChanged(object sender, EventArgs e)
		{
			Form f = (Form)sender;
			if (!f.Visible)
			{
				f.VisibleChanged -= ParentFormVisibleChanged;
				HideKeyboardForm();
			}
		}

		public void HideKeyboardForm()
		{
			if (_keyboardForm != null && _keyboardForm.Visible)
				_keyboardForm.Hide();
		}

		/// <summary>
		/// Exact type comparison: a Nullable&lt;int&gt; type, for example, does not match and would
		/// get the full keyboard.
		/// </summary>
		bool IsNumericType(Type type)
		{
			return type == typeof(sbyte) ||
					type == typeof(short) ||
					type == typeof(int) ||
					type == typeof(long) ||
					type == typeof(IntPtr) ||
					type == typeof(byte) ||
					type == typeof(ushort) ||
					type == typeof(uint) ||
					type == typeof(ulong) ||
					type == typeof(UIntPtr) ||
					type == typeof(float) ||
					type == typeof(double) ||
					type == typeof(decimal);
		}

		/// <summary>
		/// Reads _gridView.FocusedColumn, so it is only called while an editor is shown on a
		/// focused column.
		/// </summary>
		FilterHandler GetFilterHandler()
		{
			if (GetFilterHandlerMethod != null)
				return GetFilterHandlerMethod(_gridView.FocusedColumn);
			if (IsNumericType(_gridView.FocusedColumn.ColumnType))
				return FilterHandler.NumericKeyboard;
			return FilterHandler.Keyboard;
		}

		/// <summary>
		/// Re-fits the form around the resized pad while keeping its horizontal centre: Left 100
		/// and width 400 give centre 300, so a new width of 500 puts Left at 50; a negative Left is
		/// clamped to 0.
		/// </summary>
		private void FilterKeyboardPadSizeChanged(object sender, EventArgs e)
		{
			// Null during CreateKeyboardPad, where setting the key flags can already raise
			// SizeChanged before the form exists.
			if (_keyboardForm != null)
			{
				int x = _keyboardForm.Left + _keyboardForm.Width / 2;
				_keyboardForm.Controls[0].Size = new Size(FilterKeyboardPad.Right + 2, FilterKeyboardPad.Bottom + 2);
				_keyboardForm.ClientSize = _keyboardForm.Controls[0].Size;
				_keyboardForm.Left = x - _keyboardForm.Width / 2;
				if (_keyboardForm.Left < 0)
					_keyboardForm.Left = 0;
			}
		}

		/// <summary>
		/// ScrollPad.PlaceButton and UpdateFiller accumulate heightOfNavigationButtons by ref for
		/// each visible button, and the total becomes this control's Height.
		/// </summary>
		private void UpdateButtonStates()
		{
			if (_grid == null || _grid.IsDisposed || _gridView == null)
				return;

			int heightOfNavigationButtons = 0;
			int height = 0;
			// Rows per page, read from a non-public grid view property through reflection; the
			// button Tags store it as the signed step NavigateClick adds to TopRowIndex.
			int scrollPageSize = (int)_gridView.GetType().GetProperty("ScrollPageSize", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(_gridView, null);
			buttonScrollDown.Tag = scrollPageSize;
			buttonScrollUp.Tag = -scrollPageSize;
			buttonScrollUp.Visible = buttonScrollDown.Visible = scrollPageSize > 0;
			if (scrollPageSize > 0)
			{
				height += ScrollPad.PlaceButton(buttonScrollUp, ref heightOfNavigationButtons);
				buttonScrollUp.Enabled = _gridView.TopRowIndex > 0;
				height += ScrollPad.PlaceButton(buttonScrollDown, ref heightOfNavigationButtons);
				// With page size 10 and 25 rows, TopRowIndex 13 gives 23 < 24 and stays enabled,
				// while 14 gives 24 < 24 and disables the button.
				buttonScrollDown.Enabled = (_gridView.TopRowIndex + scrollPageSize < _gridView.RowCount - 1);
			}

			buttonScrollRight.Visible = buttonScrollLeft.Visible = false;

			// The toggle button only exists while rows are grouped, is enabled only on a group row
			// and shows the image of the action a click would perform.
			buttonToggleRow.Visible = (_gridView.GroupCount > 0);
			if (_gridView.GroupCount > 0)
			{
				height += ScrollPad.PlaceButton(buttonToggleRow, ref heightOfNavigationButtons);
				buttonToggleRow.Enabled = _gridView.IsGroupRow(_gridView.FocusedRowHandle);
				buttonToggleRow.Image = _gridView.GetRowExpanded(_gridView.FocusedRowHandle) ? _imageCollapse : _imageExpand;
			}

			ScrollPad.UpdateFiller(height, this, ref heightOfNavigationButtons);
			Height = heightOfNavigationButtons;
		}

		/// <summary>
		/// Expanding or collapsing raises GroupRowExpanded or GroupRowCollapsed, whose handlers
		/// refresh the button image.
		/// </summary>
		private void ToggleClick(object sender, EventArgs e)
		{
			if (_gridView != null)
			{
				if (_gridView.GetRowExpanded(_gridView.FocusedRowHandle))
					_gridView.CollapseGroupRow(_gridView.FocusedRowHandle);
				else
					_gridView.ExpandGroupRow(_gridView.FocusedRowHandle);
			}
		}

		/// <summary>
		/// The interval is reset to 300 ms because ClickTick shortens it; the plain Click event
		/// still scrolls once for a single tap.
		/// </summary>
		private void NavigateMouseDown(object sender, MouseEventArgs e)
		{
			timerClick.Interval = 300;
			timerClick.Start();
			_buttonRepeat = (ActionButton)sender;
		}

		private void NavigateMouseUp(object sender, MouseEventArgs e)
		{
			timerClick.Stop();
		}

		private void NavigateClick(object sender, EventArgs e)
		{
			if (_gridView != null)
				_gridView.TopRowIndex += (int)((Control)sender).Tag;
		}

		/// <summary>
		/// Repeats only while some mouse button is down, shortening the interval by 50 ms per tick:
		/// 300, 250 and on down to a 50 ms floor. It stops once the button becomes disabled, which
		/// UpdateButtonStates does via TopRowChanged at the first or last page.
		/// </summary>
		private void ClickTick(object sender, EventArgs e)
		{
			if (MouseButtons != 0)
			{
				NavigateClick(_buttonRepeat, EventArgs.Empty);
				timerClick.Interval = timerClick.Interval > 50 ? timerClick.Interval - 50 : 50;
				if (!_buttonRepeat.Enabled)
					timerClick.Stop();
			}
		}

		private void GridViewFocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
		{
			UpdateButtonStates();
		}

		private void GridViewGroupRowExpanded(object sender, RowEventArgs e)
		{
			UpdateButtonStates();
		}

		private void GridViewGroupRowCollapsed(object sender, RowEventArgs e)
		{
			UpdateButtonStates();
		}

		private void GridViewTopRowChanged(object sender, EventArgs e)
		{
			UpdateButtonStates();
		}

		/// <summary>
		/// Filtering changes RowCount, so the down button's enabled state must be recomputed; this
		/// is only hooked when the auto filter row is shown.
		/// </summary>
		private void GridPadColumnFilterChanged(object sender, EventArgs e)
		{
			UpdateButtonStates();
		}

		public Control ControlToBeFed
		{
			get
			{
				return _grid;
			}
			// Handlers are removed under the same ShowAutoFilterRow test used when adding them;
			// removing a handler that was never added has no effect on a .NET event.
			set
			{
				if (_gridView != null)
				{
					if (_gridView.OptionsView.ShowAutoFilterRow)
					{
						_gridView.ColumnFilterChanged -= GridPadColumnFilterChanged;
						_gridView.ShownEditor -= GridViewShownEditor;
						_gridView.HiddenEditor -= GridViewHiddenEditor;
					}
					_gridView.TopRowChanged -= GridViewTopRowChanged;
					_gridView.FocusedRowChanged -= GridViewFocusedRowChanged;
					_gridView.GroupRowCollapsed -= GridViewGroupRowCollapsed;
					_gridView.GroupRowExpanded -= GridViewGroupRowExpanded;
				}
				// A value that is not a Grid leaves both fields null; the setter relies on
				// MainView being a GridView.
				_grid = value as Grid;
				_gridView = null;
				if (_grid != null)
				{
					_gridView = _grid.MainView as DevExpress.XtraGrid.Views.Grid.GridView;
					if (_gridView.OptionsView.ShowAutoFilterRow)
					{
						_gridView.ColumnFilterChanged += GridPadColumnFilterChanged;
						_gridView.ShownEditor += GridViewShownEditor;
						_gridView.HiddenEditor += GridViewHiddenEditor;
					}
					_gridView.TopRowChanged += GridViewTopRowChanged;
					_gridView.FocusedRowChanged += GridViewFocusedRowChanged;
					_gridView.GroupRowCollapsed += GridViewGroupRowCollapsed;
					_gridView.GroupRowExpanded += GridViewGroupRowExpanded;
					UpdateButtonStates();
				}
			}
		}

		private void GridViewHiddenEditor(object sender, EventArgs e)
		{
			HideKeyboardForm();
		}

		/// <summary>
		/// c is the editor's first child control; if it cannot take focus, no keyboard is shown.
		/// </summary>
		private void GridViewShownEditor(object sender, EventArgs eventArgs)
		{
			BaseEdit activeEditor = ((DevExpress.XtraGrid.Views.Grid.GridView)sender).ActiveEditor;
			Control c = activeEditor.Controls[0];
			if (!c.CanSelect)
				return;

			// An existing form is hidden first so Show and the placement below start fresh for the
			// new editor.
			if (_keyboardForm == null)
				CreateKeyboardPad();
			else
				HideKeyboardForm();

			switch (GetFilterHandler())
			{
				case FilterHandler.NumericKeyboard:
					// Saving only when nothing is saved yet keeps the original layout when two
					// numeric columns are edited in a row, rather than saving the numeric one.
					if (!_restoreKeyboardSettings)
						SaveKeyboardSettings();
					FilterKeyboardPad.AllowFunctionKeys = false;
					FilterKeyboardPad.ShowFunctionKeys = false;
					FilterKeyboardPad.AllowKeys = false;
					FilterKeyboardPad.ShowKeys = false;
					FilterKeyboardPad.ShowNumericKeys = true;
					break;
				case FilterHandler.Custom:
					return;
				default:
					if(_restoreKeyboardSettings)
						RestoreKeyboardSettings();
					break;
			}

			//setup form location
			TouchScreenExtension.AddFormToBeTracked(_keyboardForm);
			_keyboardForm.Show();
			_keyboardForm.BringToFront();
			// Prefers room below the editor, then above; if neither fits, the form is pinned to
			// the working area's bottom or top, whichever side has more room. With screen bottom
			// 1040, editor top 700 and height 20, below is 320, so a 300-pixel form goes under the
			// editor, centred on c.
			Point pLocationEdit = activeEditor.PointToScreen(new Point(c.Left, 0));
			Rectangle screen = Screen.FromControl(c).WorkingArea;
			int below = (screen.Bottom - activeEditor.Height) - pLocationEdit.Y;
			int top = pLocationEdit.Y;
			if (_keyboardForm.Height <= below)
				_keyboardForm.Location = c.PointToScreen(new Point((c.Width - _keyboardForm.Width) / 2, activeEditor.Height));
			else if (_keyboardForm.Height <= top)
				_keyboardForm.Location = c.PointToScreen(new Point((c.Width - _keyboardForm.Width) / 2, -_keyboardForm.Height));
			else if (below >= top)
				_keyboardForm.Location = new Point(c.PointToScreen(new Point((c.Width - _keyboardForm.Width) / 2, 0)).X, screen.Bottom - _keyboardForm.Height);
			else
				_keyboardForm.Location = new Point(c.PointToScreen(new Point((c.Width - _keyboardForm.Width) / 2, 0)).X, screen.Top);

			// Shifts the form back inside the working area horizontally, favouring the left edge.
			if (_keyboardForm.Left < screen.Left)
				_keyboardForm.Left = screen.Left;
			else if (_keyboardForm.Right > screen.Right)
				_keyboardForm.Left -= _keyboardForm.Right - screen.Right;
		}

		/// <summary>
		/// Builds the pad, the ActionPadGui around it and the NoActivationForm around that, each
		/// sized to fit its inner control, and records all three for Dispose.
		/// </summary>
		private void CreateKeyboardPad()
		{
			//create a keypad tracker Form
			// Create the KeyboardPad
			FilterKeyboardPad = new KeyboardPad();
			FilterKeyboardPad.Location = new Point(3, 3);
			FilterKeyboardPad.ShowCloseButton = true;
			FilterKeyboardPad.SizeChanged += FilterKeyboardPadSizeChanged;
			FilterKeyboardPad.AllowFunctionKeys = true;
			FilterKeyboardPad.AllowKeys = true;
			FilterKeyboardPad.ShowKeys = true;
			FilterKeyboardPad.ShowNumericKeys = false;
			_keyboardPad.Add(FilterKeyboardPad);

			// Create the gui for the new keyboard pad
			ActionPadGui actionPadGui = new ActionPadGui();
			actionPadGui.AllowActivation = false;
			actionPadGui.Controls.Add(FilterKeyboardPad);
			actionPadGui.Size = new Size(FilterKeyboardPad.Right + 2, FilterKeyboardPad.Bottom + 2);
			_actionPadGui.Add(actionPadGui);

			// Create the keypad form
			_keyboardForm = new NoActivationForm();
			_keyboardForm.Controls.Add(actionPadGui);
			_keyboardForm.ClientSize = actionPadGui.Size;
			_noActivationForm.Add(_keyboardForm);
		}

		/// <summary>
		/// Records all eight key flags and marks them for RestoreKeyboardSettings, which puts them
		/// back and clears the mark so the next numeric editor saves again.
		/// </summary>
		private void SaveKeyboardSettings()
		{
			_allowFunctionKeys = FilterKeyboardPad.AllowFunctionKeys;
			_allowKeys = FilterKeyboardPad.AllowKeys;
			_allowNavigationKeys = FilterKeyboardPad.AllowNavigationKeys;
			_allowNumericKeys = FilterKeyboardPad.AllowNumericKeys;
			_showFunctionKeys = FilterKeyboardPad.ShowFunctionKeys;
			_showKeys = FilterKeyboardPad.ShowKeys;
			_showNavigationKeys = FilterKeyboardPad.ShowNavigationKeys;
			_showNumericKeys = FilterKeyboardPad.ShowNumericKeys;

			_restoreKeyboardSettings = true;
		}

		private void RestoreKeyboardSettings()
		{
			FilterKeyboardPad.AllowFunctionKeys = _allowFunctionKeys;
			FilterKeyboardPad.AllowKeys =_allowKeys;
			FilterKeyboardPad.AllowNavigationKeys = _allowNavigationKeys;
			FilterKeyboardPad.AllowNumericKeys = _allowNumericKeys;
			FilterKeyboardPad.ShowFunctionKeys = _showFunctionKeys;
			FilterKeyboardPad.ShowKeys = _showKeys;
			FilterKeyboardPad.ShowNavigationKeys = _showNavigationKeys;
			FilterKeyboardPad.ShowNumericKeys = _showNumericKeys;

			_restoreKeyboardSettings = false;
		}

		private bool _customLocation = true;

		public bool MayOverlay { get { return false; } }

		public bool CustomLocation
		{
			get { return this._customLocation; }
			set { this._customLocation = value; }
		}

		public void ApplyCustomLocation()
		{
			this.AlignTouchscreenExtensionFormBottomRightOutside();
		}

		/// <summary>
		/// The keyboard form also sits in _noActivationForm, so the IsDisposed check keeps it from
		/// being disposed twice; clearing ControlToBeFed removes this control's handlers from the
		/// grid view.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				AddRemoveEventHandlers(false);
				if (_keyboardPad.Count > 0)
				{
					foreach (var keypad in _keyboardPad)
					{
						keypad.SizeChanged -= FilterKeyboardPadSizeChanged;
						keypad.Dispose();
					}
					_keyboardPad.Clear();
				}
				if (_actionPadGui.Count > 0)
				{
					foreach (var padGui in _actionPadGui) { padGui.Dispose(); }
					_actionPadGui.Clear();
				}
				if (_noActivationForm.Count > 0)
				{
					foreach (var form in _noActivationForm) { form.Dispose(); }
					_noActivationForm.Clear();
				}
				if (_keyboardForm != null)
				{
					if (!_keyboardForm.IsDisposed)
						_keyboardForm.Dispose();
					_keyboardForm = null;
				}

				if (ControlToBeFed != null)
					ControlToBeFed = null;

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
	}
}
