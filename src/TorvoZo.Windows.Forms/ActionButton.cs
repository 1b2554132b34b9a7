using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Touch button of the pads: can be shown pressed, has a tool tip text, a predefined or custom
	/// image size, and may open a drop-down panel (a control or a form) below itself.
	/// </summary>
	public class ActionButton : Button
	{
		public enum SizeType
		{
			None,
			Normal,
			Single = Normal,
			Large,
			Broad,
			Double = Broad,
			Custom
		}

		public enum ShadingStyleType
		{
			None,
			Light,
			Dark
		}

		/// <summary>
		/// Where the shortcut key is shown: nowhere, in the text, in the tool tip, or in both.
		/// </summary>
		public enum ShortcutKeyDisplay
		{
			Never,
			WithText,
			WithToolTip,
			WithTextAndToolTip
		}

		/// <summary>
		/// The values a new button has; the action pad files leave out a property holding its
		/// default.
		/// </summary>
		public static readonly ContentAlignment DefaultTextAlign = ContentAlignment.MiddleCenter;
		public static readonly ContentAlignment DefaultImageAlign = ContentAlignment.MiddleCenter;
		public static readonly TextImageRelation DefaultTextImageRelation = TextImageRelation.Overlay;
		public static readonly Color DefaultGroupBackColor = Color.Empty;
		public static readonly bool DefaultPressed = false;
		public static readonly bool DefaultShade = false;
		public static readonly bool DefaultBlocked = false;
		public static readonly bool DefaultUseBlocked = false;
		public static readonly ShortcutKeyDisplay DefaultDisplayShortcutKey = ShortcutKeyDisplay.Never;
		public static readonly Keys DefaultShortcutKey = Keys.None;
		public static readonly string DefaultToolTipText = string.Empty;
		public static readonly AnchorStyles DefaultAnchor = AnchorStyles.Top | AnchorStyles.Left;
		public static readonly DockStyle DefaultDock = DockStyle.None;
		public static readonly bool DefaultTabStop = true;
		public static readonly string DefaultActionId = string.Empty;

		/// <summary>Edge of a single-size button, in pixels.</summary>
		private const int SingleSize = 48;

		private bool _pressed;
		private string _toolTipText = string.Empty;
		private Control _dropDownPanel;
		private bool _autoCloseDropDown = true;
		private SizeType _predefinedSize = SizeType.Custom;
		private Size _customImageSize = Size.Empty;
		private ToolTip _toolTip;
		private bool _shade;
		private ShadingStyleType _shadingStyle = ShadingStyleType.None;
		private bool _blocked;
		private bool _useBlocked;
		private Keys _shortcutKey = Keys.None;
		private ShortcutKeyDisplay _displayShortcutKey = ShortcutKeyDisplay.Never;
		private string _actionId = string.Empty;
		private string _imageResourceKey = string.Empty;
		private Color _groupBackColor = Color.Empty;
		private readonly StringDictionary _userTagTable = new StringDictionary();

		public ActionButton()
		{
			this.FlatStyle = FlatStyle.Flat;
		}

		/// <summary>
		/// Shows the button as pushed in (inverted colours) while true.
		/// </summary>
		[DefaultValue(false)]
		public bool Pressed
		{
			get { return _pressed; }
			set
			{
				_pressed = value;
				Invalidate();
			}
		}

		[DefaultValue("")]
		public string ToolTipText
		{
			get { return _toolTipText; }
			set
			{
				_toolTipText = value ?? string.Empty;
				if (_toolTip == null && _toolTipText.Length > 0)
				{
					_toolTip = new ToolTip();
				}
				if (_toolTip != null)
				{
					_toolTip.SetToolTip(this, ToolTipWithShortcut);
				}
			}
		}

		private string ToolTipWithShortcut
		{
			get
			{
				bool shown = _shortcutKey != Keys.None && (_displayShortcutKey == ShortcutKeyDisplay.WithToolTip || _displayShortcutKey == ShortcutKeyDisplay.WithTextAndToolTip);
				return shown ? _toolTipText + " (" + ShortcutText + ")" : _toolTipText;
			}
		}

		/// <summary>
		/// The panel shown below the button when it is clicked: a form is shown owned by the
		/// button's form, any other control is placed on the button's form.
		/// </summary>
		[Browsable(false), DefaultValue(null)]
		public Control DropDownPanel
		{
			get { return _dropDownPanel; }
			set
			{
				if (_dropDownPanel != null)
				{
					_dropDownPanel.VisibleChanged -= DropDownPanel_VisibleChanged;
				}
				_dropDownPanel = value;
				if (_dropDownPanel != null)
				{
					_dropDownPanel.Visible = false;
					_dropDownPanel.VisibleChanged += DropDownPanel_VisibleChanged;
				}
			}
		}

		/// <summary>
		/// When true, a click on a button inside the drop-down panel closes the panel.
		/// </summary>
		[DefaultValue(true)]
		public bool AutoCloseDropDown
		{
			get { return _autoCloseDropDown; }
			set { _autoCloseDropDown = value; }
		}

		/// <summary>
		/// Normal (Single) is a square of 48 pixels, Broad (Double) twice as wide, Large twice as
		/// wide and high; None and Custom keep the size given.
		/// </summary>
		[DefaultValue(SizeType.Custom)]
		public SizeType PredefinedSize
		{
			get { return _predefinedSize; }
			set
			{
				_predefinedSize = value;
				if (value == SizeType.Normal)
				{
					this.Size = new Size(SingleSize, SingleSize);
				}
				else if (value == SizeType.Broad)
				{
					this.Size = new Size(2 * SingleSize + 1, SingleSize);
				}
				else if (value == SizeType.Large)
				{
					this.Size = new Size(2 * SingleSize + 1, 2 * SingleSize + 1);
				}
			}
		}

		/// <summary>
		/// Size the image is drawn in; empty draws it in its own size.
		/// </summary>
		public Size CustomImageSize
		{
			get { return _customImageSize; }
			set
			{
				_customImageSize = value;
				Invalidate();
			}
		}

		protected override void OnClick(EventArgs e)
		{
			if (IsBlocked) return;
			base.OnClick(e);
			if (_dropDownPanel != null)
			{
				if (_dropDownPanel.Visible)
				{
					_dropDownPanel.Hide();
				}
				else
				{
					ShowDropDownPanel();
				}
			}
		}

		private void ShowDropDownPanel()
		{
			Form dropDownForm = _dropDownPanel as Form;
			Point below = PointToScreen(new Point(0, Height));
			if (dropDownForm != null)
			{
				Rectangle screen = Screen.FromControl(this).WorkingArea;
				dropDownForm.StartPosition = FormStartPosition.Manual;
				dropDownForm.Location = new Point(
					Math.Max(screen.Left, Math.Min(below.X, screen.Right - dropDownForm.Width)),
					below.Y + dropDownForm.Height > screen.Bottom ? Math.Max(screen.Top, PointToScreen(Point.Empty).Y - dropDownForm.Height) : below.Y);
				Form owner = FindForm();
				if (owner != null && dropDownForm.Owner == null && owner != dropDownForm)
				{
					dropDownForm.Owner = owner;
				}
				dropDownForm.Show();
			}
			else
			{
				Form form = FindForm();
				if (form == null) return;
				if (_dropDownPanel.Parent != form)
				{
					form.Controls.Add(_dropDownPanel);
				}
				_dropDownPanel.Location = form.PointToClient(below);
				_dropDownPanel.BringToFront();
				_dropDownPanel.Show();
			}
			HookAutoClose(_dropDownPanel, true);
		}

		private void HookAutoClose(Control control, bool add)
		{
			foreach (Control child in control.Controls)
			{
				if (child is ButtonBase)
				{
					child.Click -= DropDownButton_Click;
					if (add) child.Click += DropDownButton_Click;
				}
				HookAutoClose(child, add);
			}
		}

		private void DropDownButton_Click(object sender, EventArgs e)
		{
			ActionButton button = sender as ActionButton;
			// A button that opens its own drop-down keeps this one open.
			if (_autoCloseDropDown && _dropDownPanel != null && (button == null || button.DropDownPanel == null))
			{
				_dropDownPanel.Hide();
			}
		}

		private void DropDownPanel_VisibleChanged(object sender, EventArgs e)
		{
			if (_dropDownPanel != null && !_dropDownPanel.Visible)
			{
				HookAutoClose(_dropDownPanel, false);
			}
			Pressed = _dropDownPanel != null && _dropDownPanel.Visible;
		}

		/// <summary>
		/// Draws the button darker, so it stands apart from its neighbours of another group.
		/// </summary>
		[DefaultValue(false)]
		public bool Shade
		{
			get { return _shade; }
			set { _shade = value; Invalidate(); }
		}

		/// <summary>
		/// Draws the background lighter or darker than BackColor.
		/// </summary>
		[DefaultValue(ShadingStyleType.None)]
		public ShadingStyleType ShadingStyle
		{
			get { return _shadingStyle; }
			set { _shadingStyle = value; Invalidate(); }
		}

		/// <summary>
		/// With UseBlocked, a blocked button is drawn greyed and ignores clicks.
		/// </summary>
		[DefaultValue(false)]
		public bool Blocked
		{
			get { return _blocked; }
			set { _blocked = value; Invalidate(); }
		}

		[DefaultValue(false)]
		public bool UseBlocked
		{
			get { return _useBlocked; }
			set { _useBlocked = value; Invalidate(); }
		}

		private bool IsBlocked
		{
			get { return _useBlocked && _blocked; }
		}

		/// <summary>
		/// The key that clicks the button; DisplayShortcutKey tells where it is shown.
		/// </summary>
		[DefaultValue(Keys.None)]
		public Keys ShortcutKey
		{
			get { return _shortcutKey; }
			set { _shortcutKey = value; ToolTipText = _toolTipText; Invalidate(); }
		}

		[DefaultValue(ShortcutKeyDisplay.Never)]
		public ShortcutKeyDisplay DisplayShortcutKey
		{
			get { return _displayShortcutKey; }
			set { _displayShortcutKey = value; ToolTipText = _toolTipText; Invalidate(); }
		}

		/// <summary>
		/// The action the button starts, as the action pad services name it.
		/// </summary>
		[DefaultValue("")]
		public string ActionId
		{
			get { return _actionId; }
			set { _actionId = value ?? string.Empty; }
		}

		/// <summary>
		/// The key of the image in the product resources; setting it loads that image.
		/// </summary>
		[DefaultValue("")]
		public string ImageResourceKey
		{
			get { return _imageResourceKey; }
			set
			{
				_imageResourceKey = value ?? string.Empty;
				if (_imageResourceKey.Length > 0)
				{
					Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap(_imageResourceKey);
				}
			}
		}

		/// <summary>
		/// Background of the button's group, used when the panel shades its groups.
		/// </summary>
		public Color GroupBackColor
		{
			get { return _groupBackColor; }
			set { _groupBackColor = value; Invalidate(); }
		}

		/// <summary>
		/// Free key/value pairs the action pad keeps with the button (actions, localized texts).
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public StringDictionary UserTagTable
		{
			get { return _userTagTable; }
		}

		private string ShortcutText
		{
			get { return new KeysConverter().ConvertToString(_shortcutKey); }
		}

		private bool ShortcutInText
		{
			get { return _shortcutKey != Keys.None && (_displayShortcutKey == ShortcutKeyDisplay.WithText || _displayShortcutKey == ShortcutKeyDisplay.WithTextAndToolTip); }
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			if (!_pressed && _customImageSize.IsEmpty && !_shade && _shadingStyle == ShadingStyleType.None && !IsBlocked && !ShortcutInText)
			{
				base.OnPaint(e);
				return;
			}

			// A transparent button shows the colour of the first parent that has one.
			Color backColor = BackColor;
			for (Control parent = Parent; backColor.A == 0 && parent != null; parent = parent.Parent)
			{
				backColor = parent.BackColor;
			}
			Color back = _pressed ? ForeColor : backColor;
			Color fore = _pressed ? backColor : ForeColor;
			if (_shade)
			{
				back = ControlPaint.Dark(back, 0.1f);
			}
			if (_shadingStyle != ShadingStyleType.None)
			{
				back = _shadingStyle == ShadingStyleType.Light ? ControlPaint.Light(back, 0.1f) : ControlPaint.Dark(back, 0.1f);
			}
			if (!Enabled || IsBlocked)
			{
				fore = SystemColors.GrayText;
			}
			string text = ShortcutInText ? Text + " (" + ShortcutText + ")" : Text;
			using (SolidBrush brush = new SolidBrush(back))
			{
				e.Graphics.FillRectangle(brush, ClientRectangle);
			}
			Rectangle textRectangle = ClientRectangle;
			if (Image != null)
			{
				Size imageSize = _customImageSize.IsEmpty ? Image.Size : _customImageSize;
				Rectangle imageRectangle = new Rectangle((Width - imageSize.Width) / 2, 3, imageSize.Width, imageSize.Height);
				if (string.IsNullOrEmpty(text))
				{
					imageRectangle.Y = (Height - imageSize.Height) / 2;
				}
				e.Graphics.DrawImage(Image, imageRectangle);
				textRectangle = new Rectangle(0, imageRectangle.Bottom, Width, Math.Max(0, Height - imageRectangle.Bottom));
			}
			TextRenderer.DrawText(e.Graphics, text, Font, textRectangle, fore,
				TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak);
			using (Pen pen = new Pen(fore))
			{
				e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1);
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				DropDownPanel = null;
				if (_toolTip != null)
				{
					_toolTip.Dispose();
					_toolTip = null;
				}
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Action button that never takes the focus and never activates its window, so typing keeps
	/// going to the control that has the focus.
	/// </summary>
	public class NoActivationActionButton : ActionButton
	{
		public NoActivationActionButton()
		{
			SetStyle(ControlStyles.Selectable, false);
			UpdateStyles();
		}

		protected override void WndProc(ref Message m)
		{
			if (m.Msg == (int)Messages.WM_MOUSEACTIVATE)
			{
				m.Result = new IntPtr((int)WindowVariations.MA_NOACTIVATE);
				return;
			}
			base.WndProc(ref m);
		}
	}

	/// <summary>
	/// Form that shows without taking the activation, for pads and drop-downs that type into
	/// another window.
	/// </summary>
	public class NoActivationForm : Form
	{
		private const int WS_EX_NOACTIVATE = 0x08000000;
		private const int WS_EX_TOOLWINDOW = 0x00000080;

		public NoActivationForm()
		{
			this.FormBorderStyle = FormBorderStyle.None;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.Manual;
			this.TopMost = true;
		}

		protected override bool ShowWithoutActivation
		{
			get { return true; }
		}

		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				cp.ExStyle |= WS_EX_NOACTIVATE | WS_EX_TOOLWINDOW;
				return cp;
			}
		}

		protected override void WndProc(ref Message m)
		{
			if (m.Msg == (int)Messages.WM_MOUSEACTIVATE)
			{
				m.Result = new IntPtr((int)WindowVariations.MA_NOACTIVATE);
				return;
			}
			base.WndProc(ref m);
		}
	}

	/// <summary>
	/// Panel that holds the buttons of a pad; with AllowActivation false a click on it does not
	/// activate its window.
	/// </summary>
	public class ActionPadGui : UserControl
	{
		private bool _allowActivation = true;

		public ActionPadGui()
		{
			this.BackColor = TorvoZo.Drawing.Colors.Anthracite;
		}

		[DefaultValue(true)]
		public bool AllowActivation
		{
			get { return _allowActivation; }
			set
			{
				_allowActivation = value;
				SetStyle(ControlStyles.Selectable, value);
			}
		}

		protected override void WndProc(ref Message m)
		{
			if (!_allowActivation && m.Msg == (int)Messages.WM_MOUSEACTIVATE)
			{
				m.Result = new IntPtr((int)WindowVariations.MA_NOACTIVATE);
				return;
			}
			base.WndProc(ref m);
		}
	}

	/// <summary>
	/// Calls of the touch-screen extension made on forms and pads.
	/// </summary>
	public static class TouchScreenExtensionMethods
	{
		/// <summary>
		/// Lets the touch-screen extension follow this form (move, close) like the ones it opened.
		/// </summary>
		public static void AddFormToBeTracked(this Form form)
		{
			TouchScreenExtension.AddFormToBeTracked(form);
		}

		/// <summary>
		/// Places the pad's form at the bottom right, outside the control it serves.
		/// </summary>
		public static void AlignTouchscreenExtensionFormBottomRightOutside(this ITouchScreenControl touchScreenControl)
		{
			TouchScreenExtension.AlignTouchscreenExtensionFormBottomRightOutside(touchScreenControl);
		}

		/// <summary>
		/// Gives the control the pad that fits its kind.
		/// </summary>
		public static void Add(this Control control)
		{
			TouchScreenExtension.Add(control);
		}

		/// <summary>
		/// Gives the control the pad named.
		/// </summary>
		public static void Add(this Control control, Control touchScreenControl)
		{
			TouchScreenExtension.Add(control, touchScreenControl);
		}

		/// <summary>
		/// Takes the control's pad away.
		/// </summary>
		public static void Remove(this Control control)
		{
			TouchScreenExtension.Remove(control);
		}
	}
}
