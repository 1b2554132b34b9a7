using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Edits a size: width and height boxes; ValueChanged follows each change.
	/// </summary>
	public class SizeControl : UserControl
	{
		private readonly NumericUpDown _width = new NumericUpDown();
		private readonly NumericUpDown _height = new NumericUpDown();
		private bool _updating;

		public event EventHandler ValueChanged;

		public SizeControl()
		{
			_width.Maximum = _height.Maximum = 10000;
			_width.Width = _height.Width = 60;
			_height.Left = 70;
			_width.ValueChanged += Box_ValueChanged;
			_height.ValueChanged += Box_ValueChanged;
			Controls.Add(_width);
			Controls.Add(_height);
			Size = new Size(135, _width.Height);
		}

		public Size Value
		{
			get { return new Size((int)_width.Value, (int)_height.Value); }
			set
			{
				if (value == Value) return;
				_updating = true;
				_width.Value = Math.Max(0, Math.Min(_width.Maximum, value.Width));
				_height.Value = Math.Max(0, Math.Min(_height.Maximum, value.Height));
				_updating = false;
				OnValueChanged(EventArgs.Empty);
			}
		}

		protected virtual void OnValueChanged(EventArgs e)
		{
			if (ValueChanged != null) ValueChanged(this, e);
		}

		private void Box_ValueChanged(object sender, EventArgs e)
		{
			if (!_updating) OnValueChanged(EventArgs.Empty);
		}
	}

	/// <summary>
	/// Edits anchor styles: one check box per side; ValueChanged follows each change.
	/// </summary>
	public class AnchorControl : UserControl
	{
		private readonly CheckBox[] _boxes = new CheckBox[4];
		private static readonly AnchorStyles[] Sides = { AnchorStyles.Top, AnchorStyles.Bottom, AnchorStyles.Left, AnchorStyles.Right };
		private bool _updating;

		public event EventHandler ValueChanged;

		public AnchorControl()
		{
			for (int i = 0; i < Sides.Length; i++)
			{
				_boxes[i] = new CheckBox();
				_boxes[i].Text = Sides[i].ToString();
				_boxes[i].AutoSize = true;
				_boxes[i].Left = i * 70;
				_boxes[i].CheckedChanged += Box_CheckedChanged;
				Controls.Add(_boxes[i]);
			}
			Size = new Size(280, _boxes[0].Height);
		}

		public AnchorStyles Value
		{
			get
			{
				AnchorStyles value = AnchorStyles.None;
				for (int i = 0; i < Sides.Length; i++)
				{
					if (_boxes[i].Checked) value |= Sides[i];
				}
				return value;
			}
			set
			{
				if (value == Value) return;
				_updating = true;
				for (int i = 0; i < Sides.Length; i++)
				{
					_boxes[i].Checked = (value & Sides[i]) != 0;
				}
				_updating = false;
				OnValueChanged(EventArgs.Empty);
			}
		}

		protected virtual void OnValueChanged(EventArgs e)
		{
			if (ValueChanged != null) ValueChanged(this, e);
		}

		private void Box_CheckedChanged(object sender, EventArgs e)
		{
			if (!_updating) OnValueChanged(EventArgs.Empty);
		}
	}
}
