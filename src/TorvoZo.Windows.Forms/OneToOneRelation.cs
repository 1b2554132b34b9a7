using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// An object offered in a selection, with the name shown for it.
	/// </summary>
	public struct OneToOneRelationStruct
	{
		private readonly object _relatedObject;
		private readonly string _displayedName;

		/// <summary>
		/// The object named by its own text.
		/// </summary>
		public OneToOneRelationStruct(object relatedObject)
			: this(relatedObject, relatedObject == null ? null : relatedObject.ToString())
		{
		}

		public OneToOneRelationStruct(object relatedObject, string displayedName)
		{
			_relatedObject = relatedObject;
			_displayedName = displayedName;
		}

		public object RelatedObject
		{
			get { return _relatedObject; }
		}

		public string DisplayedName
		{
			get { return _displayedName; }
		}

		public override string ToString()
		{
			return _displayedName ?? string.Empty;
		}
	}

	/// <summary>
	/// Selection of one object out of a list: a drop-down list of the values, a browse button that
	/// asks the owner for a wider choice and an edit button that opens the selected object.
	/// </summary>
	public class OneToOneRelation : UserControl
	{
		private readonly ComboBox _comboBox = new ComboBox();
		private readonly Button _buttonBrowse = new Button();
		private readonly Button _buttonEdit = new Button();
		private bool _settingSelection;
		private bool _withNullObject;
		// The entry offered for "no object" when WithNullObject is set; it reads as null.
		private static readonly OneToOneRelationStruct NullObject = new OneToOneRelationStruct(null, string.Empty);

		public OneToOneRelation()
		{
			_comboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			_comboBox.Dock = DockStyle.Fill;
			_comboBox.SelectedIndexChanged += ComboBox_SelectedIndexChanged;
			_comboBox.KeyDown += (sender, e) => OnKeyDown(e);
			_buttonBrowse.Dock = DockStyle.Right;
			_buttonBrowse.Width = 24;
			_buttonBrowse.Text = "...";
			_buttonBrowse.Click += (sender, e) => OnBrowseButtonClicked(EventArgs.Empty);
			_buttonEdit.Dock = DockStyle.Right;
			_buttonEdit.Width = 24;
			_buttonEdit.Click += (sender, e) => OnEditButtonClicked(EventArgs.Empty);
			Controls.Add(_comboBox);
			Controls.Add(_buttonEdit);
			Controls.Add(_buttonBrowse);
			Height = _comboBox.PreferredHeight;
		}

		public event EventHandler SelectedObjectChanged;
		public event EventHandler BrowseButtonClicked;
		public event EventHandler EditButtonClicked;

		/// <summary>
		/// Replaces the values offered; the selection is cleared.
		/// </summary>
		public void FillValuesList(IEnumerable values)
		{
			_settingSelection = true;
			try
			{
				_comboBox.Items.Clear();
				if (_withNullObject)
				{
					_comboBox.Items.Add(NullObject);
				}
				if (values != null)
				{
					foreach (object value in values)
					{
						_comboBox.Items.Add(value);
					}
				}
				_comboBox.SelectedIndex = -1;
			}
			finally
			{
				_settingSelection = false;
			}
		}

		/// <summary>
		/// The value selected, null for none; a value not in the list is added to it.
		/// </summary>
		[Browsable(false), DefaultValue(null)]
		public object SelectedObject
		{
			get { return (_withNullObject && object.Equals(_comboBox.SelectedItem, NullObject)) ? null : _comboBox.SelectedItem; }
			set
			{
				// A pair without object (the sheets' default for an empty value) selects none.
				if (value is OneToOneRelationStruct && ((OneToOneRelationStruct)value).RelatedObject == null)
				{
					value = null;
				}
				if (value == null && _withNullObject)
				{
					value = NullObject;
				}
				if (value != null && !_comboBox.Items.Contains(value))
				{
					_comboBox.Items.Add(value);
				}
				_comboBox.SelectedItem = value;
				if (value == null)
				{
					_comboBox.SelectedIndex = -1;
				}
			}
		}

		public Image ButtonBrowseImage
		{
			get { return _buttonBrowse.Image; }
			set
			{
				_buttonBrowse.Image = value;
				_buttonBrowse.Text = value == null ? "..." : string.Empty;
			}
		}

		public Image ButtonEditImage
		{
			get { return _buttonEdit.Image; }
			set { _buttonEdit.Image = value; }
		}

		public void ResetButtonBrowseImage()
		{
			ButtonBrowseImage = null;
		}

		public void ResetButtonEditImage()
		{
			ButtonEditImage = null;
		}

		[DefaultValue(true)]
		public bool ButtonBrowseVisible
		{
			get { return _buttonBrowse.Visible; }
			set { _buttonBrowse.Visible = value; }
		}

		/// <summary>
		/// True to offer an empty entry, which selects no object; set it before filling the list.
		/// </summary>
		[DefaultValue(false)]
		public bool WithNullObject
		{
			get { return _withNullObject; }
			set { _withNullObject = value; }
		}

		[DefaultValue(false)]
		public bool Sorted
		{
			get { return _comboBox.Sorted; }
			set { _comboBox.Sorted = value; }
		}

		[DefaultValue(true)]
		public bool ButtonEditVisible
		{
			get { return _buttonEdit.Visible; }
			set { _buttonEdit.Visible = value; }
		}

		protected virtual void OnSelectedObjectChanged(EventArgs e)
		{
			if (SelectedObjectChanged != null)
			{
				SelectedObjectChanged(this, e);
			}
		}

		protected virtual void OnBrowseButtonClicked(EventArgs e)
		{
			if (BrowseButtonClicked != null)
			{
				BrowseButtonClicked(this, e);
			}
		}

		protected virtual void OnEditButtonClicked(EventArgs e)
		{
			if (EditButtonClicked != null)
			{
				EditButtonClicked(this, e);
			}
		}

		private void ComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			_buttonEdit.Enabled = _comboBox.SelectedItem != null;
			if (!_settingSelection)
			{
				OnSelectedObjectChanged(EventArgs.Empty);
			}
		}
	}
}
