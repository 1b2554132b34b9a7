using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// One row of a <see cref="OneToNRelation"/>: the related object and the text shown for it.
	/// </summary>
	public struct OneToNRelationStruct
	{
		private readonly object _relatedObject;
		private readonly string _displayedName;

		public OneToNRelationStruct(object relatedObject, string displayedName)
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
	/// What a <see cref="OneToNRelation"/> offers: adding and opening rows, moving them up and
	/// down, and (AllOnlyOne) a single selection.
	/// </summary>
	[Flags]
	public enum OneToNRelationCustomization
	{
		None = 0,
		Adding = 1,
		Opening = 2,
		ReorderingAccepted = 4,
		AllOnlyOne = 8,
		ButtonAddEnabled = 16,
		ButtonEditEnabled = 32,
		ButtonDeleteEnabled = 64,
		/// <summary>The rows are kept sorted by their text; rows are added and opened as by default.</summary>
		UseSortedListView = 128 | Adding | Opening,
		DefaultCustomization = Adding | Opening
	}

	/// <summary>
	/// Control that shows the objects related to one object as a list, with buttons to add, open,
	/// delete and (with ReorderingAccepted) move them. The buttons only raise events, except
	/// delete, which removes the selected rows unless DeleteClicking is cancelled, and the moves.
	/// </summary>
	public class OneToNRelation : UserControl
	{
		public ListView listViewSelection;
		private readonly ColumnHeader _columnDefault = new ColumnHeader();
		private readonly FlowLayoutPanel _panelButtons = new FlowLayoutPanel();
		private readonly Button _buttonAdd = new Button();
		private readonly Button _buttonOpen = new Button();
		private readonly Button _buttonDelete = new Button();
		private readonly Button _buttonUp = new Button();
		private readonly Button _buttonDown = new Button();
		private readonly Button _buttonFavourite = new Button();
		private OneToNRelationCustomization _customization = OneToNRelationCustomization.Adding | OneToNRelationCustomization.Opening;
		private bool _allowAdd = true;
		private bool _allowOpen = true;
		private bool _allowDelete = true;
		private bool _allowSetAsFavourite = true;
		private object _favouriteObject;
		private EventHandler _setAsFavouriteClicked;

		/// <summary>
		/// Raised before AddClicked; cancelling it skips AddClicked.
		/// </summary>
		public event CancelEventHandler AddClicking;
		public event EventHandler AddClicked;
		public event EventHandler OpenClicked;
		public event CancelEventHandler DeleteClicking;
		public event EventHandler DeleteClicked;

		/// <summary>
		/// The favourite button is shown while this event has a handler.
		/// </summary>
		public event EventHandler SetAsFavouriteClicked
		{
			add { _setAsFavouriteClicked += value; UpdateButtons(); }
			remove { _setAsFavouriteClicked -= value; UpdateButtons(); }
		}

		public OneToNRelation()
		{
			listViewSelection = new ListView();
			listViewSelection.View = View.Details;
			listViewSelection.FullRowSelect = true;
			listViewSelection.HideSelection = false;
			listViewSelection.Columns.Add(_columnDefault);
			_columnDefault.Text = string.Empty;
			_columnDefault.Width = -2;
			listViewSelection.Dock = DockStyle.Fill;
			listViewSelection.Name = "listViewSelection";
			listViewSelection.SelectedIndexChanged += (sender, e) => UpdateButtons();
			listViewSelection.DoubleClick += (sender, e) => { if (_buttonOpen.Visible && _buttonOpen.Enabled) OnOpenClicked(EventArgs.Empty); };
			listViewSelection.Resize += (sender, e) => { if (listViewSelection.Columns.Count == 1) listViewSelection.Columns[0].Width = Math.Max(10, listViewSelection.ClientSize.Width - 4); };

			_panelButtons.Dock = DockStyle.Right;
			_panelButtons.FlowDirection = FlowDirection.TopDown;
			_panelButtons.Width = 90;
			foreach (Button button in new Button[] { _buttonAdd, _buttonOpen, _buttonDelete, _buttonFavourite, _buttonUp, _buttonDown })
			{
				button.Width = 84;
				_panelButtons.Controls.Add(button);
			}
			_buttonAdd.Text = "+";
			_buttonOpen.Text = "...";
			_buttonDelete.Text = "-";
			_buttonUp.Text = "\u25B2";
			_buttonDown.Text = "\u25BC";
			_buttonFavourite.Text = "\u2605";
			_buttonAdd.Click += (sender, e) => AddSelected();
			_buttonFavourite.Click += (sender, e) => { if (_setAsFavouriteClicked != null) _setAsFavouriteClicked(this, EventArgs.Empty); };
			_buttonOpen.Click += (sender, e) => OnOpenClicked(EventArgs.Empty);
			_buttonDelete.Click += (sender, e) => DeleteSelected();
			_buttonUp.Click += (sender, e) => MoveSelected(-1);
			_buttonDown.Click += (sender, e) => MoveSelected(1);

			Controls.Add(listViewSelection);
			Controls.Add(_panelButtons);
			UpdateButtons();
		}

		/// <summary>
		/// A derived relation whose designer adds its own columns shows those alone: the blank
		/// column, the plain list's, goes.
		/// </summary>
		protected override void OnCreateControl()
		{
			if (listViewSelection.Columns.Count > 1 && listViewSelection.Columns.Contains(_columnDefault)) listViewSelection.Columns.Remove(_columnDefault);
			base.OnCreateControl();
		}

		[DefaultValue(OneToNRelationCustomization.Adding | OneToNRelationCustomization.Opening)]
		public OneToNRelationCustomization Customization
		{
			get { return _customization; }
			set
			{
				_customization = value;
				listViewSelection.MultiSelect = (value & OneToNRelationCustomization.AllOnlyOne) == 0;
				listViewSelection.Sorting = (value & OneToNRelationCustomization.UseSortedListView) == OneToNRelationCustomization.UseSortedListView ? SortOrder.Ascending : SortOrder.None;
				UpdateButtons();
			}
		}

		/// <summary>
		/// False disables the add button even when adding is offered.
		/// </summary>
		[DefaultValue(true)]
		public bool AllowAdd
		{
			get { return _allowAdd; }
			set { _allowAdd = value; UpdateButtons(); }
		}

		/// <summary>
		/// False disables the open button (and opening by double click).
		/// </summary>
		[DefaultValue(true)]
		public bool AllowOpen
		{
			get { return _allowOpen; }
			set { _allowOpen = value; UpdateButtons(); }
		}

		[DefaultValue(true)]
		public bool AllowDelete
		{
			get { return _allowDelete; }
			set { _allowDelete = value; UpdateButtons(); }
		}

		[DefaultValue(true)]
		public bool AllowSetAsFavourite
		{
			get { return _allowSetAsFavourite; }
			set { _allowSetAsFavourite = value; UpdateButtons(); }
		}

		/// <summary>
		/// The related object shown as the favourite one: its row is bold.
		/// </summary>
		[Browsable(false)]
		public object FavouriteObject
		{
			get { return _favouriteObject; }
			set
			{
				_favouriteObject = value;
				foreach (ListViewItem item in listViewSelection.Items)
				{
					bool favourite = value != null && object.Equals(RelatedObjectOf(item), value);
					item.Font = new Font(listViewSelection.Font, favourite ? FontStyle.Bold : FontStyle.Regular);
				}
			}
		}

		/// <summary>
		/// The related objects of the selected rows. Setting selects the rows whose related object
		/// (or whose <see cref="OneToNRelationStruct"/>) is given.
		/// </summary>
		[Browsable(false)]
		public object[] SelectedObjects
		{
			get
			{
				List<object> objects = new List<object>();
				foreach (ListViewItem item in listViewSelection.SelectedItems)
				{
					objects.Add(RelatedObjectOf(item));
				}
				return objects.ToArray();
			}
			set
			{
				List<object> wanted = new List<object>();
				foreach (object selected in value ?? new object[0])
				{
					wanted.Add(selected is OneToNRelationStruct ? ((OneToNRelationStruct)selected).RelatedObject : selected);
				}
				listViewSelection.SelectedItems.Clear();
				foreach (ListViewItem item in listViewSelection.Items)
				{
					if (wanted.Contains(RelatedObjectOf(item)))
					{
						item.Selected = true;
						listViewSelection.FocusedItem = item;
					}
				}
				UpdateButtons();
			}
		}

		/// <summary>
		/// The related object of the focused row (of the first selected one when none has the
		/// focus); null when there is none.
		/// </summary>
		[Browsable(false)]
		public object FocusedObject
		{
			get
			{
				ListViewItem item = listViewSelection.FocusedItem;
				if (item == null || !item.Selected)
				{
					item = listViewSelection.SelectedItems.Count > 0 ? listViewSelection.SelectedItems[0] : null;
				}
				return item == null ? null : RelatedObjectOf(item);
			}
		}

		/// <summary>
		/// Replaces the rows by these.
		/// </summary>
		public void FillListView(OneToNRelationStruct[] relatedObjects)
		{
			listViewSelection.BeginUpdate();
			listViewSelection.Items.Clear();
			foreach (OneToNRelationStruct relatedObject in relatedObjects ?? new OneToNRelationStruct[0])
			{
				ListViewItem item = new ListViewItem(relatedObject.DisplayedName ?? string.Empty);
				item.Tag = relatedObject.RelatedObject;
				listViewSelection.Items.Add(item);
			}
			listViewSelection.EndUpdate();
			UpdateButtons();
		}

		/// <summary>
		/// Replaces the rows by these objects, keeping the favourite one.
		/// </summary>
		public void FillListView(System.Collections.ICollection relatedObjects)
		{
			FillListView(relatedObjects, _favouriteObject);
		}

		/// <summary>
		/// Replaces the rows by these objects, shown by their text; a derived relation shows its own columns.
		/// </summary>
		public virtual void FillListView(System.Collections.ICollection relatedObjects, object favouriteObject)
		{
			listViewSelection.Items.Clear();
			foreach (object relatedObject in relatedObjects)
			{
				ListViewItem item = new ListViewItem(Convert.ToString(relatedObject));
				item.Tag = relatedObject;
				listViewSelection.Items.Add(item);
			}
			FavouriteObject = favouriteObject;
			CustomizeGui();
		}

		/// <summary>
		/// Shows the buttons as the customization and the selection allow.
		/// </summary>
		protected void CustomizeGui()
		{
			UpdateButtons();
		}

		protected virtual void OnAddClicked(EventArgs e)
		{
			if (AddClicked != null) AddClicked(this, e);
		}

		protected virtual void OnOpenClicked(EventArgs e)
		{
			if (OpenClicked != null) OpenClicked(this, e);
		}

		private static object RelatedObjectOf(ListViewItem item)
		{
			return item.Tag;
		}

		private void AddSelected()
		{
			CancelEventArgs cancel = new CancelEventArgs();
			if (AddClicking != null) AddClicking(this, cancel);
			if (!cancel.Cancel) OnAddClicked(EventArgs.Empty);
		}

		private void DeleteSelected()
		{
			if (listViewSelection.SelectedItems.Count == 0) return;
			CancelEventArgs cancel = new CancelEventArgs();
			if (DeleteClicking != null) DeleteClicking(this, cancel);
			if (cancel.Cancel) return;
			ListViewItem[] selected = new ListViewItem[listViewSelection.SelectedItems.Count];
			listViewSelection.SelectedItems.CopyTo(selected, 0);
			foreach (ListViewItem item in selected)
			{
				listViewSelection.Items.Remove(item);
			}
			if (DeleteClicked != null) DeleteClicked(this, EventArgs.Empty);
			UpdateButtons();
		}

		private void MoveSelected(int offset)
		{
			if (listViewSelection.SelectedItems.Count != 1) return;
			ListViewItem item = listViewSelection.SelectedItems[0];
			int index = item.Index + offset;
			if (index < 0 || index >= listViewSelection.Items.Count) return;
			listViewSelection.Items.Remove(item);
			listViewSelection.Items.Insert(index, item);
			item.Selected = true;
			listViewSelection.FocusedItem = item;
			UpdateButtons();
		}

		private void UpdateButtons()
		{
			int selected = listViewSelection.SelectedItems.Count;
			bool reorder = (_customization & OneToNRelationCustomization.ReorderingAccepted) != 0;
			_buttonAdd.Visible = (_customization & (OneToNRelationCustomization.Adding | OneToNRelationCustomization.ButtonAddEnabled)) != 0;
			_buttonAdd.Enabled = _allowAdd && Enabled;
			_buttonOpen.Visible = (_customization & (OneToNRelationCustomization.Opening | OneToNRelationCustomization.ButtonEditEnabled | OneToNRelationCustomization.AllOnlyOne)) != 0;
			_buttonOpen.Enabled = _allowOpen && selected == 1;
			_buttonDelete.Enabled = _allowDelete && selected > 0;
			_buttonFavourite.Visible = _setAsFavouriteClicked != null;
			_buttonFavourite.Enabled = _allowSetAsFavourite && selected == 1;
			_buttonUp.Visible = reorder;
			_buttonDown.Visible = reorder;
			_buttonUp.Enabled = selected == 1 && listViewSelection.SelectedItems[0].Index > 0;
			_buttonDown.Enabled = selected == 1 && listViewSelection.SelectedItems[0].Index < listViewSelection.Items.Count - 1;
		}
	}
}
