using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// A pad the touch-screen extension shows beside a control and that feeds it.
	/// </summary>
	public interface ITouchScreenControl
	{
		Control ControlToBeFed { get; set; }
		bool MayOverlay { get; }
		bool CustomLocation { get; set; }
		void ApplyCustomLocation();
	}

	/// <summary>
	/// A control or tool-strip item seen by the touch-screen extension.
	/// </summary>
	public interface ITouchScreenItemWrapper
	{
		Point Location { get; }
		Size Size { get; }
		Control Parent { get; }
		bool Enabled { get; }
		Point PointToScreen(Point point);
		bool IsDisposed { get; }
		int Width { get; }
		int Height { get; }
		Form FindForm { get; }
		bool Visible { get; }
		void AddMouseEnterEventHandler(EventHandler eventHandlerMouseEnter);
		void RemoveMouseEnterEventHandler(EventHandler eventHandlerMouseEnter);
		void AddMouseLeaveEventHandler(EventHandler eventHandlerMouseLeave);
		void RemoveMouseLeaveEventHandler(EventHandler eventHandlerMouseLeave);
	}

	/// <summary>
	/// Where the message filter hands a touched control to the touch-screen extension.
	/// </summary>
	internal static class NewTouchscreenExtension
	{
		/// <summary>
		/// Shows the pad of the control; the touch itself still reaches the control (false).
		/// </summary>
		internal static bool ShowTouchscreenExtension(Control control)
		{
			TouchScreenExtension.ShowTouchScreenExtension(control);
			return false;
		}
	}

	/// <summary>
	/// Window styles and hit-test answers of the see-through overlay controls.
	/// </summary>
	internal static class PInvoke
	{
		internal enum WS_EX
		{
			TRANSPARENT = 0x00000020
		}

		internal enum WM
		{
			NCHITTEST = 0x0084
		}

		internal enum HtStates
		{
			TRANSPARENT = -1
		}
	}

	/// <summary>
	/// Helpers shared by the pads built in code.
	/// </summary>
	internal static class PadLayout
	{
		internal const int Key = 48;

		internal static NoActivationActionButton AddButton(Control pad, string text, object tag, int x, int y, int width, EventHandler click)
		{
			NoActivationActionButton button = new NoActivationActionButton();
			button.Text = text;
			button.Tag = tag;
			button.Name = "button" + pad.Controls.Count;
			button.Font = new Font("Tahoma", 12F, FontStyle.Bold);
			button.BackColor = Color.FromArgb(96, 106, 116);
			button.ForeColor = Color.Black;
			button.Bounds = new Rectangle(x, y, width, Key);
			button.Click += click;
			pad.Controls.Add(button);
			return button;
		}

		/// <summary>
		/// Puts text into the control the pad feeds, or else into the focused control.
		/// </summary>
		internal static void Type(Control target, string text)
		{
			TextBoxBase textBox = target as TextBoxBase;
			if (textBox == null && target is NumericUpDown)
			{
				foreach (Control child in target.Controls)
				{
					textBox = textBox ?? child as TextBoxBase;
				}
			}
			if (textBox != null)
			{
				textBox.SelectedText = text;
				return;
			}
			if (target is ComboBox && ((ComboBox)target).DropDownStyle != ComboBoxStyle.DropDownList)
			{
				((ComboBox)target).SelectedText = text;
				return;
			}
			SendKeys.Send(EscapeForSendKeys(text));
		}

		internal static string EscapeForSendKeys(string text)
		{
			System.Text.StringBuilder escaped = new System.Text.StringBuilder();
			foreach (char c in text)
			{
				if ("+^%~(){}[]".IndexOf(c) >= 0) escaped.Append('{').Append(c).Append('}');
				else escaped.Append(c);
			}
			return escaped.ToString();
		}
	}

	/// <summary>
	/// Numeric entry pad: digits, decimal separator, backspace, clear and OK. OK keeps the value
	/// within MinValue..MaxValue, raises ValueChanged and closes the pad's form; when the pad
	/// feeds a control, the value goes into that control.
	/// </summary>
	public class ValueEntryPad : ActionPadGui, ITouchScreenControl
	{
		public delegate void ValueChangedEventHandler(double value);

		public event ValueChangedEventHandler ValueChanged;

		private readonly Label _display = new Label();
		private string _entry = string.Empty;
		private double _value;
		private double _minValue;
		private double _maxValue = double.MaxValue;
		private Control _controlToBeFed;
		private bool _customLocation;

		public ValueEntryPad()
			: this(double.MaxValue)
		{
		}

		public ValueEntryPad(double maxValue)
		{
			AllowActivation = false;
			_maxValue = maxValue;
			int k = PadLayout.Key;
			_display.Bounds = new Rectangle(3, 3, 3 * k + 2, k);
			_display.TextAlign = ContentAlignment.MiddleRight;
			_display.Font = new Font("Tahoma", 15.75F, FontStyle.Bold);
			_display.BackColor = Color.White;
			Controls.Add(_display);
			string[] digits = { "7", "8", "9", "4", "5", "6", "1", "2", "3" };
			for (int i = 0; i < digits.Length; i++)
			{
				PadLayout.AddButton(this, digits[i], digits[i], 3 + (i % 3) * (k + 1), 4 + k + (i / 3) * (k + 1), k, KeyClick);
			}
			int y = 4 + k + 3 * (k + 1);
			PadLayout.AddButton(this, "0", "0", 3, y, k, KeyClick);
			PadLayout.AddButton(this, CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".", 3 + k + 1, y, k, KeyClick);
			PadLayout.AddButton(this, "\u2190", "back", 3 + 2 * (k + 1), y, k, KeyClick);
			y += k + 1;
			PadLayout.AddButton(this, "C", "clear", 3, y, k, KeyClick);
			PadLayout.AddButton(this, "OK", "ok", 3 + k + 1, y, 2 * k + 1, KeyClick);
			Size = new Size(3 * (k + 1) + 5, y + k + 3);
		}

		public double MinValue
		{
			get { return _minValue; }
			set { _minValue = value; }
		}

		public double MaxValue
		{
			get { return _maxValue; }
			set { _maxValue = value; }
		}

		/// <summary>
		/// The value shown; setting it does not raise ValueChanged.
		/// </summary>
		public double Value
		{
			get { return _value; }
			set
			{
				_value = value;
				_entry = string.Empty;
				_display.Text = value.ToString(CultureInfo.CurrentCulture);
			}
		}

		private void KeyClick(object sender, EventArgs e)
		{
			string key = (string)((Control)sender).Tag;
			if (key == "clear")
			{
				_entry = string.Empty;
			}
			else if (key == "back")
			{
				_entry = _entry.Length > 0 ? _entry.Substring(0, _entry.Length - 1) : _entry;
			}
			else if (key == "ok")
			{
				Accept();
				return;
			}
			else if (key == ".")
			{
				string separator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
				if (_entry.IndexOf(separator, StringComparison.Ordinal) < 0) _entry += (_entry.Length == 0 ? "0" : string.Empty) + separator;
			}
			else
			{
				_entry += key;
			}
			_display.Text = _entry;
		}

		private void Accept()
		{
			double entered;
			if (_entry.Length > 0 && double.TryParse(_entry, NumberStyles.Float, CultureInfo.CurrentCulture, out entered))
			{
				_value = Math.Max(_minValue, Math.Min(_maxValue, entered));
			}
			Value = _value;
			if (_controlToBeFed is NumericUpDown)
			{
				NumericUpDown numeric = (NumericUpDown)_controlToBeFed;
				numeric.Value = Math.Max(numeric.Minimum, Math.Min(numeric.Maximum, (decimal)_value));
			}
			else if (_controlToBeFed != null)
			{
				_controlToBeFed.Text = _value.ToString(CultureInfo.CurrentCulture);
			}
			if (ValueChanged != null)
			{
				ValueChanged(_value);
			}
			if (ParentForm != null && ParentForm is NoActivationForm)
			{
				ParentForm.Hide();
			}
		}

		public Control ControlToBeFed
		{
			get { return _controlToBeFed; }
			set
			{
				_controlToBeFed = value;
				double current;
				if (value is NumericUpDown) Value = (double)((NumericUpDown)value).Value;
				else if (value != null && double.TryParse(value.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out current)) Value = current;
			}
		}

		public bool MayOverlay
		{
			get { return false; }
		}

		public bool CustomLocation
		{
			get { return _customLocation; }
			set { _customLocation = value; }
		}

		public void ApplyCustomLocation()
		{
			TouchScreenExtension.AlignTouchscreenExtensionFormBottomRightOutside(this);
		}
	}

	/// <summary>
	/// Hour picker in 12-hour form: twelve hour buttons and AM/PM; Value is the hour 0..23.
	/// </summary>
	public class AmPmHourPickerPad : ActionPadGui
	{
		public delegate void ValueChangedEventHandler(int value);

		public event ValueChangedEventHandler ValueChanged;

		private int _value;
		private bool _pm;
		private readonly NoActivationActionButton _buttonAm;
		private readonly NoActivationActionButton _buttonPm;
		private readonly List<NoActivationActionButton> _hourButtons = new List<NoActivationActionButton>();

		public AmPmHourPickerPad()
		{
			AllowActivation = false;
			int k = PadLayout.Key;
			for (int hour = 1; hour <= 12; hour++)
			{
				int i = hour - 1;
				_hourButtons.Add(PadLayout.AddButton(this, hour.ToString(), hour, 3 + (i % 4) * (k + 1), 3 + (i / 4) * (k + 1), k, HourClick));
			}
			int y = 3 + 3 * (k + 1);
			_buttonAm = PadLayout.AddButton(this, CultureInfo.CurrentCulture.DateTimeFormat.AMDesignator, false, 3, y, 2 * k + 1, HalfClick);
			_buttonPm = PadLayout.AddButton(this, CultureInfo.CurrentCulture.DateTimeFormat.PMDesignator, true, 3 + 2 * (k + 1), y, 2 * k + 1, HalfClick);
			Size = new Size(4 * (k + 1) + 5, y + k + 3);
		}

		public int Value
		{
			get { return _value; }
			set
			{
				_value = value;
				_pm = value >= 12;
				ShowValue();
			}
		}

		private void ShowValue()
		{
			int hour12 = _value % 12 == 0 ? 12 : _value % 12;
			foreach (NoActivationActionButton button in _hourButtons)
			{
				button.Pressed = (int)button.Tag == hour12;
			}
			_buttonAm.Pressed = !_pm;
			_buttonPm.Pressed = _pm;
		}

		private void HourClick(object sender, EventArgs e)
		{
			int hour12 = (int)((Control)sender).Tag;
			SetValue((hour12 % 12) + (_pm ? 12 : 0));
			if (ParentForm != null) ParentForm.Hide();
		}

		private void HalfClick(object sender, EventArgs e)
		{
			_pm = (bool)((Control)sender).Tag;
			SetValue((_value % 12) + (_pm ? 12 : 0));
		}

		private void SetValue(int value)
		{
			Value = value;
			if (ValueChanged != null)
			{
				ValueChanged(_value);
			}
		}
	}

	/// <summary>
	/// On-screen keyboard: character keys, a numeric block, function keys (backspace, delete,
	/// enter, shift, space) and navigation keys; it types into the control it feeds, or else into
	/// the focused control.
	/// </summary>
	public class KeyboardPad : ActionPadGui, ITouchScreenControl
	{
		private static readonly string[] Rows = { "1234567890'", "qwertzuiop", "asdfghjkl", "yxcvbnm,.-" };

		private readonly List<ScanCodeKey> _keys = new List<ScanCodeKey>();
		private readonly List<Control> _numericKeys = new List<Control>();
		private readonly List<Control> _functionKeys = new List<Control>();
		private readonly List<Control> _navigationKeys = new List<Control>();
		private NoActivationActionButton _buttonClose;
		private bool _shift;
		private bool _allowKeys = true, _allowNumericKeys = true, _allowFunctionKeys = true, _allowNavigationKeys = true;
		private bool _showKeys = true, _showNumericKeys = true, _showFunctionKeys = true, _showNavigationKeys = true;
		private bool _dynamicDisplay;
		private bool _showCloseButton;
		private Control _controlToBeFed;
		private bool _customLocation;

		public KeyboardPad()
		{
			AllowActivation = false;
			int k = PadLayout.Key;
			for (int row = 0; row < Rows.Length; row++)
			{
				for (int i = 0; i < Rows[row].Length; i++)
				{
					ScanCodeKey key = new ScanCodeKey();
					char c = Rows[row][i];
					key.Chars[0] = c;
					key.Chars[1] = char.ToUpper(c, CultureInfo.CurrentCulture);
					key.Tag = c;
					key.Name = "key" + row + "_" + i;
					key.Font = new Font("Tahoma", 14F, FontStyle.Bold);
					key.BackColor = Color.FromArgb(96, 106, 116);
					key.Bounds = new Rectangle(3 + row * (k / 3) + i * (k + 1), 3 + row * (k + 1), k, k);
					key.Click += CharacterClick;
					Controls.Add(key);
					_keys.Add(key);
				}
			}
			int x = 3 + 11 * (k + 1) + 6;
			string[] digits = { "7", "8", "9", "4", "5", "6", "1", "2", "3", "0" };
			for (int i = 0; i < digits.Length; i++)
			{
				_numericKeys.Add(PadLayout.AddButton(this, digits[i], digits[i], x + (i % 3) * (k + 1), 3 + (i / 3) * (k + 1), k, TextClick));
			}
			_numericKeys.Add(PadLayout.AddButton(this, CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator,
				CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, x + (k + 1), 3 + 3 * (k + 1), k, TextClick));
			_numericKeys.Add(PadLayout.AddButton(this, "-", "-", x + 2 * (k + 1), 3 + 3 * (k + 1), k, TextClick));
			int y = 3 + 4 * (k + 1);
			_functionKeys.Add(PadLayout.AddButton(this, "\u21e7", "shift", 3, y, 2 * k + 1, FunctionClick));
			_functionKeys.Add(PadLayout.AddButton(this, " ", " ", 3 + 2 * (k + 1), y, 5 * k + 4, TextClick));
			_functionKeys.Add(PadLayout.AddButton(this, "\u2190", "{BACKSPACE}", 3 + 7 * (k + 1), y, k, FunctionClick));
			_functionKeys.Add(PadLayout.AddButton(this, "Del", "{DELETE}", 3 + 8 * (k + 1), y, k, FunctionClick));
			_functionKeys.Add(PadLayout.AddButton(this, "\u21b5", "{ENTER}", 3 + 9 * (k + 1), y, 2 * k + 1, FunctionClick));
			_navigationKeys.Add(PadLayout.AddButton(this, "\u25c0", "{LEFT}", x, y, k, FunctionClick));
			_navigationKeys.Add(PadLayout.AddButton(this, "\u25b6", "{RIGHT}", x + k + 1, y, k, FunctionClick));
			_navigationKeys.Add(PadLayout.AddButton(this, "\u21e5", "{TAB}", x + 2 * (k + 1), y, k, FunctionClick));
			_buttonClose = PadLayout.AddButton(this, "X", "close", x + 3 * (k + 1), 3, k, FunctionClick);
			_buttonClose.Visible = false;
			UpdateLayout();
		}

		[DefaultValue(true)]
		public bool AllowKeys { get { return _allowKeys; } set { _allowKeys = value; UpdateLayout(); } }
		[DefaultValue(true)]
		public bool AllowNumericKeys { get { return _allowNumericKeys; } set { _allowNumericKeys = value; UpdateLayout(); } }
		[DefaultValue(true)]
		public bool AllowFunctionKeys { get { return _allowFunctionKeys; } set { _allowFunctionKeys = value; UpdateLayout(); } }
		[DefaultValue(true)]
		public bool AllowNavigationKeys { get { return _allowNavigationKeys; } set { _allowNavigationKeys = value; UpdateLayout(); } }
		[DefaultValue(true)]
		public bool ShowKeys { get { return _showKeys; } set { _showKeys = value; UpdateLayout(); } }
		[DefaultValue(true)]
		public bool ShowNumericKeys { get { return _showNumericKeys; } set { _showNumericKeys = value; UpdateLayout(); } }
		[DefaultValue(true)]
		public bool ShowFunctionKeys { get { return _showFunctionKeys; } set { _showFunctionKeys = value; UpdateLayout(); } }
		[DefaultValue(true)]
		public bool ShowNavigationKeys { get { return _showNavigationKeys; } set { _showNavigationKeys = value; UpdateLayout(); } }

		/// <summary>
		/// Adds a close key that hides the pad's form.
		/// </summary>
		[DefaultValue(false)]
		public bool ShowCloseButton
		{
			get { return _showCloseButton; }
			set { _showCloseButton = value; _buttonClose.Visible = value; UpdateLayout(); }
		}

		/// <summary>
		/// Each key shows only the character it types now (lower or upper case).
		/// </summary>
		[DefaultValue(false)]
		public bool DynamicDisplay
		{
			get { return _dynamicDisplay; }
			set
			{
				_dynamicDisplay = value;
				foreach (ScanCodeKey key in _keys)
				{
					key.DynamicDisplay = value;
					key.DisplayIndex = _shift ? 1 : 0;
				}
			}
		}

		/// <summary>
		/// Shows the chosen groups, character keys first, and sizes the pad to them.
		/// </summary>
		private void UpdateLayout()
		{
			int k = PadLayout.Key;
			int numericLeft = 3 + 11 * (k + 1) + 6;
			foreach (ScanCodeKey key in _keys) { key.Visible = _showKeys; key.Enabled = _allowKeys; }
			foreach (Control key in _numericKeys) { key.Visible = _showNumericKeys; key.Enabled = _allowNumericKeys; }
			foreach (Control key in _functionKeys) { key.Visible = _showFunctionKeys && _showKeys; key.Enabled = _allowFunctionKeys; }
			foreach (Control key in _navigationKeys) { key.Visible = _showNavigationKeys; key.Enabled = _allowNavigationKeys; }
			ArrangeNumericBlock(_showKeys ? numericLeft : 3);
			int right = 0, bottom = 0;
			foreach (Control control in Controls)
			{
				if (control is ButtonBase && IsShownGroup(control))
				{
					right = Math.Max(right, control.Right);
					bottom = Math.Max(bottom, control.Bottom);
				}
			}
			Size = new Size(right + 3, bottom + 3);
		}

		private void ArrangeNumericBlock(int left)
		{
			int k = PadLayout.Key;
			for (int i = 0; i < _numericKeys.Count; i++)
			{
				int column = i < 10 ? i % 3 : (i == 10 ? 1 : 2);
				_numericKeys[i].Left = left + column * (k + 1);
			}
			for (int i = 0; i < _navigationKeys.Count; i++)
			{
				_navigationKeys[i].Left = left + i * (k + 1);
			}
			_buttonClose.Left = left + 3 * (k + 1);
		}

		private bool IsShownGroup(Control control)
		{
			if (control is ScanCodeKey) return _showKeys;
			if (_numericKeys.Contains(control)) return _showNumericKeys;
			if (_functionKeys.Contains(control)) return _showFunctionKeys && _showKeys;
			if (_navigationKeys.Contains(control)) return _showNavigationKeys;
			return control == _buttonClose && _showCloseButton;
		}

		private Control Target
		{
			get
			{
				if (_controlToBeFed != null && !_controlToBeFed.IsDisposed) return _controlToBeFed;
				Form active = Form.ActiveForm;
				return active != null ? active.ActiveControl : null;
			}
		}

		private void CharacterClick(object sender, EventArgs e)
		{
			ScanCodeKey key = (ScanCodeKey)sender;
			PadLayout.Type(Target, key.Chars[_shift ? 1 : 0].ToString());
			if (_shift) SetShift(false);
		}

		private void TextClick(object sender, EventArgs e)
		{
			PadLayout.Type(Target, (string)((Control)sender).Tag);
		}

		private void FunctionClick(object sender, EventArgs e)
		{
			string key = (string)((Control)sender).Tag;
			if (key == "shift")
			{
				SetShift(!_shift);
				return;
			}
			if (key == "close")
			{
				if (ParentForm != null) ParentForm.Hide();
				return;
			}
			Control target = Target;
			if (target != null && target.CanFocus && !target.Focused)
			{
				target.Focus();
			}
			SendKeys.Send(key);
		}

		private void SetShift(bool shift)
		{
			_shift = shift;
			foreach (ScanCodeKey key in _keys)
			{
				key.DisplayIndex = shift ? 1 : 0;
			}
			foreach (Control control in _functionKeys)
			{
				if ((string)control.Tag == "shift") ((ActionButton)control).Pressed = shift;
			}
		}

		public Control ControlToBeFed
		{
			get { return _controlToBeFed; }
			set { _controlToBeFed = value; }
		}

		public bool MayOverlay
		{
			get { return false; }
		}

		public bool CustomLocation
		{
			get { return _customLocation; }
			set { _customLocation = value; }
		}

		public void ApplyCustomLocation()
		{
			TouchScreenExtension.AlignTouchscreenExtensionFormBottomRightOutside(this);
		}
	}
}
