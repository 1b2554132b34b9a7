using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// A form opened by a control for its owner.
	/// </summary>
	public class FormOpenEventArgs : EventArgs
	{
		public FormOpenEventArgs(Form form)
		{
			MyForm = form;
		}

		public Form MyForm { get; private set; }
	}

	/// <summary>
	/// A form closed that a control had opened.
	/// </summary>
	public class FormCloseEventArgs : EventArgs
	{
		public FormCloseEventArgs(Form form)
		{
			MyForm = form;
		}

		public Form MyForm { get; private set; }
	}

	/// <summary>
	/// Pop-up that lets the user pick the filter value of a grid column; it closes with OK once a
	/// value is chosen.
	/// </summary>
	public class FilterDialogBase : Form
	{
		/// <summary>
		/// Shown in the filter row when the value chosen is "no object".
		/// </summary>
		public static string NullObjectString = TorvoZo.Resources.Localization.GetText("(none)", "FilterDialogBase_NullObjectString");

		public FilterDialogBase()
		{
			FormBorderStyle = FormBorderStyle.FixedToolWindow;
			StartPosition = FormStartPosition.Manual;
			ShowInTaskbar = false;
			KeyPreview = true;
		}

		/// <summary>Name of the column the value is for.</summary>
		public string ColumnName { get; set; }

		/// <summary>The value chosen, or the value to start from.</summary>
		public virtual object SelectedObject { get; set; }

		/// <summary>The form the dialog pops up over; it owns the dialog.</summary>
		public Form PopupOwner
		{
			get { return Owner; }
			set { Owner = value; }
		}

		/// <summary>
		/// Closing hides the dialog so that its owner reads the result from VisibleChanged.
		/// </summary>
		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			base.OnFormClosing(e);
			if (e.CloseReason == CloseReason.UserClosing)
			{
				e.Cancel = true;
				Hide();
			}
		}

		protected override void OnDeactivate(EventArgs e)
		{
			base.OnDeactivate(e);
			if (Visible)
			{
				DialogResult = DialogResult.Cancel;
				Hide();
			}
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (e.KeyCode == Keys.Escape)
			{
				DialogResult = DialogResult.Cancel;
				Hide();
			}
		}

		/// <summary>
		/// Takes the value and closes with OK.
		/// </summary>
		protected void Accept(object value)
		{
			SelectedObject = value;
			DialogResult = DialogResult.OK;
			Hide();
		}
	}

	/// <summary>
	/// Filter dialog listing objects; a click or Enter on one chooses it.
	/// </summary>
	public class ObjectFilterDialog : FilterDialogBase
	{
		private readonly ListBox _listBox = new ListBox();

		public ObjectFilterDialog()
		{
			_listBox.Dock = DockStyle.Fill;
			_listBox.IntegralHeight = false;
			_listBox.Click += (sender, e) => AcceptSelected();
			_listBox.KeyDown += (sender, e) => { if (e.KeyCode == Keys.Enter) AcceptSelected(); };
			Controls.Add(_listBox);
			ClientSize = new Size(200, 160);
		}

		public void FillValues(object[] values)
		{
			_listBox.Items.Clear();
			if (values != null)
			{
				_listBox.Items.AddRange(values);
			}
		}

		/// <summary>
		/// Fills the list, sorted by text when asked.
		/// </summary>
		public void FillValues(object[] values, bool sorted)
		{
			_listBox.Sorted = sorted;
			FillValues(values);
		}

		public override object SelectedObject
		{
			get { return base.SelectedObject; }
			set
			{
				base.SelectedObject = value;
				_listBox.SelectedItem = value;
			}
		}

		private void AcceptSelected()
		{
			if (_listBox.SelectedItem != null)
			{
				object selected = _listBox.SelectedItem;
				Accept(selected is OneToOneRelationStruct ? ((OneToOneRelationStruct)selected).RelatedObject : selected);
			}
		}
	}

	/// <summary>
	/// The suite's grid; images in cells are placed by DefaultImageAlignment.
	/// </summary>
	public class Grid : DevExpress.XtraGrid.GridControl
	{
		public enum ImageAlignment
		{
			TopLeft,
			TopCenter,
			Left,
			LeftVertCenter,
			Center,
			CenterCenter,
			MiddleCenter
		}

		private ImageAlignment _defaultImageAlignment = ImageAlignment.Center;

		[DefaultValue(ImageAlignment.Center)]
		public ImageAlignment DefaultImageAlignment
		{
			get { return _defaultImageAlignment; }
			set { _defaultImageAlignment = value; }
		}

		[DefaultValue(false)]
		public bool DefaultImageDisplay { get; set; }

		/// <summary>
		/// The cell alignment of DefaultImageAlignment.
		/// </summary>
		public DataGridViewContentAlignment DefaultImageCellAlignment
		{
			get
			{
				switch (_defaultImageAlignment)
				{
					case ImageAlignment.TopLeft: return DataGridViewContentAlignment.TopLeft;
					case ImageAlignment.TopCenter: return DataGridViewContentAlignment.TopCenter;
					case ImageAlignment.Left:
					case ImageAlignment.LeftVertCenter: return DataGridViewContentAlignment.MiddleLeft;
					default: return DataGridViewContentAlignment.MiddleCenter;
				}
			}
		}
	}

	/// <summary>
	/// Splitter that draws an arrow image in its middle, pointing the way it moves, over a shadow
	/// line.
	/// </summary>
	public class Splitter : System.Windows.Forms.Splitter
	{
		public Image ImageHorizontalUp { get; set; }
		public Image ImageHorizontalDown { get; set; }
		public Image ImageVerticalLeft { get; set; }
		public Image ImageVerticalRight { get; set; }
		public Color ShadowColor { get; set; }

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			bool horizontal = Dock == DockStyle.Top || Dock == DockStyle.Bottom;
			using (Pen pen = new Pen(ShadowColor))
			{
				if (horizontal) e.Graphics.DrawLine(pen, 0, Height - 1, Width, Height - 1);
				else e.Graphics.DrawLine(pen, Width - 1, 0, Width - 1, Height);
			}
			Image image = horizontal ? (Dock == DockStyle.Top ? ImageHorizontalDown : ImageHorizontalUp)
				: (Dock == DockStyle.Left ? ImageVerticalRight : ImageVerticalLeft);
			if (image != null)
			{
				e.Graphics.DrawImage(image, (Width - image.Width) / 2, (Height - image.Height) / 2, image.Width, image.Height);
			}
		}
	}

	/// <summary>
	/// Text box that takes a number only: digits, one decimal separator and a leading minus.
	/// </summary>
	public class NumericBox : TextBox
	{
		private bool _allowNegativeSign = true;
		private bool _allowDecimalSeparator = true;

		public NumericBox()
		{
			TextAlign = HorizontalAlignment.Right;
		}

		[DefaultValue(true)]
		public bool AllowNegativeSign
		{
			get { return _allowNegativeSign; }
			set { _allowNegativeSign = value; }
		}

		[DefaultValue(true)]
		public bool AllowDecimalSeparator
		{
			get { return _allowDecimalSeparator; }
			set { _allowDecimalSeparator = value; }
		}

		/// <summary>
		/// The number typed; 0 while the text is empty or no number.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double Value
		{
			get
			{
				double value;
				return double.TryParse(Text, NumberStyles.Number, CultureInfo.CurrentCulture, out value) ? value : 0d;
			}
			set { Text = value.ToString(CultureInfo.CurrentCulture); }
		}

		public event EventHandler ValueChanged;

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			if (ValueChanged != null)
			{
				ValueChanged(this, e);
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			string separator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
			if (char.IsControl(e.KeyChar) || char.IsDigit(e.KeyChar))
			{
				return;
			}
			if (_allowDecimalSeparator && e.KeyChar.ToString() == separator && Text.IndexOf(separator, StringComparison.Ordinal) < 0)
			{
				return;
			}
			if (_allowNegativeSign && e.KeyChar == '-' && SelectionStart == 0 && Text.IndexOf('-') < 0)
			{
				return;
			}
			e.Handled = true;
		}
	}

	/// <summary>
	/// Panel around a mandatory input: a red bar at its left marks it.
	/// </summary>
	public class MandatoryPanel : Panel
	{
		public MandatoryPanel()
		{
			Padding = new Padding(3, 0, 0, 0);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			e.Graphics.FillRectangle(Brushes.Red, 0, 0, 2, Height);
		}
	}
}
