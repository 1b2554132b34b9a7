/*
 * A user control that shows a manager's list of ListItem entries in a list box, with an optional
 * caption and an optional free-text box, and keeps the selection and the manager's Value in step
 * in both directions. Setting Manager subscribes to its PropertyChanged event and replays every
 * property through one handler, which rebuilds the list, the caption, the selection mode, the
 * touch-screen overlays and the selection. User actions go the other way: list selection,
 * double-click and text edits write Manager.Value, set Modified and raise Click. The
 * _managerRefreshing flag is held while the handler runs, so the list and text events it causes
 * are not sent back to the manager. Typing in the list runs a prefix search whose buffer a timer
 * clears after two seconds without a key.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer {

	public class ControlListData : UserControl {

		/// <summary>
		/// Overlay pad for the list box, created on first touch-screen use and reused until
		/// Dispose.
		/// </summary>
		private ItemPickerPad _padListBox;

		/// <summary>
		/// True only while Manager_PropertyChanged runs; the selection and text handlers check it
		/// so that changes coming from the manager are not written back as user edits.
		/// </summary>
		private bool _managerRefreshing;
		/// <summary>
		/// Set on enter and on leaving the text box; while true, the next click in the text box
		/// also runs SelectText.
		/// </summary>
		private bool _firstEnter = true;

		private IListDataControlManager _manager;

		private IContainer components;
		private Panel panelMain;
		private Panel panelList;
		private ListBox listBox;
		private Panel panelValueOutsideList;
		private TextBox textBox;
		private Panel panelLabelName;
		private Label labelName;
		/// <summary>
		/// Its tick clears the typed search prefix.
		/// </summary>
		private Timer tmrFind;
		#region "Constructeurs"
		public ControlListData()
			: this(null) {
		}

		public ControlListData(IListDataControlManager manager) {
			InitializeComponent();
			listBox.Font = PresentationLayerHelper.cFont_Family10Normal;

			// Assigning through the property rather than the field subscribes to the manager and
			// loads its state, so InitializeComponent must run first because the handler touches
			// the child controls.
			Manager = manager;
		}
		#endregion
		#region "Properties"
		#region Protected
		#endregion
		#region Public
		public IListDataControlManager Manager {
			get { return _manager; }
			set {
				// Detach from the previous manager so its changes no longer reach this control.
				if (Manager != null)
					Manager.PropertyChanged -= Manager_PropertyChanged;

				_manager = value;

				if (Manager != null) {
					Manager.PropertyChanged += Manager_PropertyChanged;
					// "AllProperties" matches every branch of the handler, so the new manager's
					// whole state is pushed into the controls in one pass.
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}
		#endregion
		#region Private
		#endregion
		#endregion
		#region "Methods"
		#region Protected
		#endregion
		#region Public
		#endregion
		#region Private
		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e) {
			if (Manager == null)
				return;

			_managerRefreshing = true;

			if (e.PropertyName == "List" || e.PropertyName == "AllProperties") {
				// Cleared before adding so the list box mirrors Manager.List exactly; a null list
				// leaves it empty.
				listBox.Items.Clear();

				var items = Manager.List;

				if (items != null)
					listBox.Items.AddRange(items);
			}

			// Raises this control's Click so listeners learn that Modified changed.
			if (e.PropertyName == "Modified" || e.PropertyName == "AllProperties")
				OnClick(EventArgs.Empty);

			if (e.PropertyName == "Name" || e.PropertyName == "AllProperties") {
				var name = Manager.Name;

				// A null or empty name hides the caption panel; otherwise the name is shown
				// followed by a localized colon.
				if (!String.IsNullOrEmpty(name)) {
					labelName.Text = name + Internationalization.LocalizedText.Colon;
					panelLabelName.Visible = true;
				}

				else
					panelLabelName.Visible = false;
			}

			if (e.PropertyName == "ValueOutsideListAllowed" || e.PropertyName == "AllProperties") {
				var valueOutsideListAllowed = Manager.ValueOutsideListAllowed;

				panelValueOutsideList.Visible = valueOutsideListAllowed;
				textBox.Enabled = valueOutsideListAllowed;
			}

			if (e.PropertyName == "MultiSelectionAllowed" || e.PropertyName == "AllProperties") {
				bool multiSelectionAllowed = Manager.MultiSelectionAllowed;

				// MultiExtended allows Shift and Ctrl ranges; otherwise only one item can be
				// selected.
				listBox.SelectionMode = multiSelectionAllowed ? SelectionMode.MultiExtended : SelectionMode.One;
			}

			if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties") {
				if (Manager.UseTouchScreenExtension) {
					// The pad is created once and kept when the extension is switched off, so
					// turning it back on reuses it.
					if (_padListBox == null) {
						_padListBox = new ItemPickerPad();
						_padListBox.ContentAlign = System.Drawing.ContentAlignment.MiddleCenter;
					}

					TouchScreenExtension.Add(textBox, PresentationLayerHelper.PadKeyboard);
					TouchScreenExtension.AddOverlay(listBox, _padListBox);
				}
				else {
					TouchScreenExtension.Remove(textBox);
					TouchScreenExtension.RemoveOverlay(listBox);
				}
			}

			if (e.PropertyName == "Value" || e.PropertyName == "AllProperties") {
				// MaxLength 0 lifts the text limit; only the unmatched-string branch below sets it
				// again from Manager.MaxLength.
				textBox.MaxLength = 0;
				var value = Manager.Value;

				if (value != null) {
					// An array value is a multi-selection: each entry is first selected by
					// reference, and if that selects nothing, by matching Id against the list's
					// own items.
					if (value is ListItem[]) {
						ListItem[] allObjects = null;

						// Snapshot of the list box items, sized from Manager.List, which the list
						// branch loads into the list box; it stays null for an empty list, so the
						// Id loop below then runs over an empty array.
						if (Manager.List != null && Manager.List.Length > 0) {
							allObjects = new ListItem[Manager.List.Length];
							listBox.Items.CopyTo(allObjects, 0);
						}

						var valueList = (ListItem[])value;
						listBox.SelectedItems.Clear();
						foreach (ListItem valueItem in valueList) {
							listBox.SelectedItems.Add(valueItem);
							//If not found, the same values of differents ids would not be selected.
							if (!listBox.SelectedItems.Contains(valueItem)) {
								// Example: a value item with Id "A" that is a different instance
								// from the list entry with Id "A" is not selected by the reference
								// add, so this loop selects the list's own instance; every item
								// sharing that Id is selected.
								foreach (ListItem allItem in allObjects ?? new ListItem[0]) {
									if (allItem.Id == valueItem.Id) {
										//Select item
										listBox.SelectedItems.Add(allItem);

										//Change control text if needed.
										if (Manager.ValueOutsideListAllowed && textBox.Text.ToLowerInvariant() != valueItem.Name.ToLowerInvariant()) {
											textBox.Text = allItem.Name;
										}
									}
								}
							}
							//Else, found, just change control text if needed.
							else if (Manager.ValueOutsideListAllowed && textBox.Text.ToLowerInvariant() != valueItem.Name.ToLowerInvariant()) {
								textBox.Text = valueItem.Name;
							}
						}
					}
					else if (value is ListItem) {
						// Single value: selected by reference, and failing that, by the first list
						// item with the same Id.
						var valueItem = ((ListItem)value);

						//Unselect all, because if item isn't found, the selected item will be the previous.
						listBox.SelectedItem = null;

						//Search item to select it.
						listBox.SelectedItem = value;
						//If not found, the same values of differents ids would not be selected.
						if (listBox.SelectedItem == null) {
							foreach (ListItem item in listBox.Items) {
								if (item.Id == valueItem.Id) {
									//Select item
									listBox.SelectedItem = item;

									//Change control text if needed.
									if (Manager.ValueOutsideListAllowed && textBox.Text.ToLowerInvariant() != valueItem.Name.ToLowerInvariant()) {
										textBox.Text = item.Name;
									}

									// Stops at the first Id match, so at most one item is
									// selected.
									break;
								}
							}
						}
						//Else, found, just change control text if needed.
						else if (Manager.ValueOutsideListAllowed && textBox.Text.ToLowerInvariant() != valueItem.Name.ToLowerInvariant()) {
							textBox.Text = valueItem.Name;
						}
					}
					else if (value is String) {
						// A string value is matched against item names ignoring case; the first
						// match is selected, and null items are skipped.
						var valueString = (String)value;

						bool valueStringFound = false;

						foreach (ListItem item in listBox.Items) {
							if (item != null &&
								item.Name.ToLowerInvariant() == valueString.ToLowerInvariant()) {
								listBox.SelectedItem = item;
								//Change control text if needed.
								if (Manager.ValueOutsideListAllowed &&
									textBox.Text.ToLowerInvariant() != item.Name.ToLowerInvariant()) {
									textBox.Text = item.Name;
								}
								valueStringFound = true;
								break;
							}
						}
						// With no match and free text allowed, the selection is cleared and the
						// raw string shown, with the text limit set from Manager.MaxLength only
						// when it is positive; when free text is not allowed, an unmatched string
						// changes nothing.
						if (!valueStringFound && Manager.ValueOutsideListAllowed) {
							listBox.SelectedItem = null;
							if (Manager.MaxLength > 0) {
								textBox.MaxLength = Manager.MaxLength;
							}
							textBox.Text = valueString;
						}
					}
				}
			}
			
			// Lowered only after every branch has run, so the selection and text events raised
			// above are all ignored.
			_managerRefreshing = false;
		}

		protected override void OnEnter(EventArgs e) {
			base.OnEnter(e);
			// Focus moves to the text box or the list, then the flag is set back to true so the
			// next text-box click runs SelectText again.
			SelectText();
			_firstEnter = true;
		}
		#region Evenements de recherches
		private string strFind = String.Empty;

		private void RazFind() {
			// Empties the search buffer and stops the timer, so the next key starts a new prefix.
			strFind = String.Empty;
			tmrFind.Stop();
		}

		/// <summary>
		/// Stores the prefix and restarts the countdown, so the buffer lives for interval
		/// milliseconds after the last accepted key.
		/// </summary>
		private void StartFind(String strSearch, int interval) {

			// Save entered text
			strFind = strSearch;

			// (Re)start search timer
			tmrFind.Stop();
			tmrFind.Interval = interval;
			tmrFind.Start();
		}

		private void tmrFind_Tick(object sender, EventArgs e) {
			RazFind();
		}
		#endregion
		/// <summary>
		/// A click in the text box drops any list selection, and the text too when free text is
		/// allowed, so the user starts a new free value; the first click after entering also moves
		/// the focus.
		/// </summary>
		private void ControlValueClick(object sender, EventArgs e) {
			if (listBox.SelectedItem != null) {
				listBox.SelectedItem = null;
				if (Manager.ValueOutsideListAllowed)
					textBox.Text = String.Empty;
			}

			if (_firstEnter) {
				SelectText();
				_firstEnter = false;
			}	
		}

		/// <summary>
		/// Leaving the text box commits the list selection, if there is one, to Manager.Value and
		/// re-arms the first-click behaviour.
		/// </summary>
		private void ControlValueLeave(object sender, EventArgs e) {
			_firstEnter = true;
			if (listBox.SelectedItem != null) {
				Manager.Value = listBox.SelectedItem;
			}
		}
		/// <summary>
		/// The text box gets focus with all its text selected when free text is allowed and nothing
		/// is selected in the list; otherwise the list gets focus.
		/// </summary>
		private void SelectText() {

			if (Manager == null)
				return;

			if (Manager.ValueOutsideListAllowed && listBox.SelectedItem == null) {
				textBox.SelectAll();
				textBox.Focus();
			}
			else {
				listBox.Select();
				listBox.Focus();
			}
			_firstEnter = false;
		
		}
		#region Personnalized event SelectByDoubleClick
		/// <summary>
		/// Raised after a double-click on an item, once the selection has been written to the
		/// manager.
		/// </summary>
		public event EventHandler SelectByDoubleClick;

		protected virtual void OnSelectByDoubleClick(EventArgs e) {
			if (SelectByDoubleClick != null)
				SelectByDoubleClick(this, e);
		}
		#endregion
		#region Events for ListBox
		/// <summary>
		/// Writes the user's selection to the manager: an array of the selected items in
		/// multi-select mode, else the single item; Modified and Click are raised even when nothing
		/// is selected.
		/// </summary>
		private void listBox_SelectedIndexChanged(object sender, EventArgs e) {
			if (Manager == null || _managerRefreshing)
				return;

			if (Manager.MultiSelectionAllowed && listBox.SelectedItems.Count > 0) {
				var selectedIndexes = new ListItem[listBox.SelectedItems.Count];
				listBox.SelectedItems.CopyTo(selectedIndexes, 0);

				// If setting Value makes the manager raise a change, the handler reselects items,
				// which can scroll the list; TopIndex is saved and restored so the visible rows
				// stay in place.
				listBox.SuspendLayout();
				var topIndex = listBox.TopIndex;
				Manager.Value = selectedIndexes;
				listBox.TopIndex = topIndex;
				listBox.ResumeLayout(true);
			}
			else if (!Manager.MultiSelectionAllowed && listBox.SelectedItem != null) {
				Manager.Value = listBox.SelectedItem;
			}
			Manager.Modified = true;
			OnClick(EventArgs.Empty);
		}

		private void listBox_MouseDoubleClick(object sender, MouseEventArgs e) {

			if (Manager == null || _managerRefreshing) {
				return;
			}

			// IndexFromPoint returns -1 for the empty area below the last item, so only a
			// double-click on an item row counts.
			if (listBox.IndexFromPoint(e.Location) != -1) {
				listBox_SelectedIndexChanged(sender, EventArgs.Empty);
				OnSelectByDoubleClick(EventArgs.Empty);
			}
		}
		#endregion
		#region Events for TextBox
		/// <summary>
		/// Each user edit is sent to the manager as a string Value and marks it modified; edits
		/// made by the refresh handler are ignored.
		/// </summary>
		private void textBox_TextChanged(object sender, EventArgs e) {

			if (Manager == null)
				return; 

			if (!_managerRefreshing) {

				if (textBox.Text != null) {
					Manager.Value = textBox.Text;
				}

				Manager.Modified = true;
				OnClick(EventArgs.Empty);
			}
		}
		#endregion
		#region Evenements List

		/// <summary>
		/// Type-ahead search where FindString matches the start of an item, ignoring case. Example:
		/// typing "b" then "r" within 2 seconds searches "br"; if no item starts with "br", the
		/// search restarts from "r" alone, and if none starts with "r" the buffer is cleared.
		/// </summary>
		private void listBox_KeyPress(object sender, KeyPressEventArgs e) {
			base.OnKeyPress(e);
		
			//Raz if e.KeyChar is a command character
			if (Char.IsControl(e.KeyChar)) {
				RazFind();
				return;
			}

			String newText = strFind + e.KeyChar;

			//listBox.FindString return index if string is found, 
			//or negative index if search string is not found
			int newIndex = listBox.FindString(newText);

			//The search phrase should match the beginning of the entry.
			//If it does not arise from which that does not begin with the character entered
			if (newIndex < 0) {
				newText = String.Empty + e.KeyChar;
				if (listBox.FindString(newText) < 0) {
					RazFind();
					return;
				}
			}

			// Begin to search
			StartFind(newText, 2000);

			// Do not validate first character
			if (strFind.Length == 1)
				return;

			// In multi-select mode the older selection is cleared so only the found item stays
			// selected.
			if (listBox.SelectionMode == SelectionMode.MultiExtended)
				listBox.ClearSelected();

			// Only prefixes of two or more matched characters get here, because a fallback to one
			// character returns above, so newIndex is always a valid index here.
			listBox.SelectedIndex = newIndex;



			// Handled keeps the list box from applying its own first-letter move after this
			// selection.
			e.Handled = true;
		}
		#endregion
		#endregion
		#endregion
		#region "Events"
		#region Protected
		#endregion
		#region Private
		#endregion
		#endregion

		protected override void Dispose(bool disposing) {
			if (disposing) {

				// Detaches the touch-screen extensions before their pad is disposed.
				TouchScreenExtension.Remove(textBox);
				TouchScreenExtension.RemoveOverlay(listBox);

				if (_padListBox != null) {
					_padListBox.Dispose();
					_padListBox = null;
				}

				if (components != null)
					components.Dispose();
			}

			base.Dispose(disposing);
			// Clearing Manager after base disposal unsubscribes from the manager's
			// PropertyChanged.
			Manager = null;
		}

		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			this.panelMain = new System.Windows.Forms.Panel();
			this.panelList = new System.Windows.Forms.Panel();
			this.listBox = new System.Windows.Forms.ListBox();
			this.panelValueOutsideList = new System.Windows.Forms.Panel();
			this.textBox = new System.Windows.Forms.TextBox();
			this.panelLabelName = new System.Windows.Forms.Panel();
			this.labelName = new System.Windows.Forms.Label();
			this.tmrFind = new System.Windows.Forms.Timer(this.components);
			this.panelMain.SuspendLayout();
			this.panelList.SuspendLayout();
			this.panelValueOutsideList.SuspendLayout();
			this.panelLabelName.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelMain
			// 
			this.panelMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.panelMain.Controls.Add(this.panelList);
			this.panelMain.Controls.Add(this.panelValueOutsideList);
			this.panelMain.Controls.Add(this.panelLabelName);
			this.panelMain.Location = new System.Drawing.Point(3, 3);
			this.panelMain.Name = "panelMain";
			this.panelMain.Size = new System.Drawing.Size(427, 257);
			this.panelMain.TabIndex = 0;
			// 
			// panelList
			// 
			this.panelList.AutoScroll = true;
			this.panelList.AutoSize = true;
			this.panelList.Controls.Add(this.listBox);
			this.panelList.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelList.Location = new System.Drawing.Point(0, 56);
			this.panelList.Name = "panelList";
			this.panelList.Size = new System.Drawing.Size(427, 201);
			this.panelList.TabIndex = 0;
			// 
			// listBox
			// 
			this.listBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listBox.IntegralHeight = false;
			this.listBox.Location = new System.Drawing.Point(0, 0);
			this.listBox.Name = "listBox";
			this.listBox.Size = new System.Drawing.Size(427, 201);
			this.listBox.TabIndex = 0;
			this.listBox.SelectedIndexChanged += new System.EventHandler(this.listBox_SelectedIndexChanged);
			this.listBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.listBox_KeyPress);
			this.listBox.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listBox_MouseDoubleClick);
			// 
			// panelValueOutsideList
			// 
			this.panelValueOutsideList.Controls.Add(this.textBox);
			this.panelValueOutsideList.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelValueOutsideList.Location = new System.Drawing.Point(0, 26);
			this.panelValueOutsideList.Name = "panelValueOutsideList";
			this.panelValueOutsideList.Size = new System.Drawing.Size(427, 30);
			this.panelValueOutsideList.TabIndex = 0;
			// 
			// textBox
			// 
			this.textBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.textBox.Location = new System.Drawing.Point(0, 0);
			this.textBox.Name = "textBox";
			this.textBox.Size = new System.Drawing.Size(427, 20);
			this.textBox.TabIndex = 0;
			this.textBox.Click += new System.EventHandler(this.ControlValueClick);
			this.textBox.TextChanged += new System.EventHandler(this.textBox_TextChanged);
			this.textBox.Leave += new System.EventHandler(this.ControlValueLeave);
			// 
			// panelLabelName
			// 
			this.panelLabelName.Controls.Add(this.labelName);
			this.panelLabelName.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelLabelName.Location = new System.Drawing.Point(0, 0);
			this.panelLabelName.Name = "panelLabelName";
			this.panelLabelName.Size = new System.Drawing.Size(427, 26);
			this.panelLabelName.TabIndex = 0;
			// 
			// labelName
			// 
			this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
			this.labelName.Location = new System.Drawing.Point(0, 0);
			this.labelName.MinimumSize = new System.Drawing.Size(134, 0);
			this.labelName.Name = "labelName";
			this.labelName.Size = new System.Drawing.Size(427, 26);
			this.labelName.TabIndex = 0;
			this.labelName.Text = "labelName";
			this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// tmrFind
			// 
			this.tmrFind.Tick += new System.EventHandler(this.tmrFind_Tick);
			// 
			// ControlListData
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Controls.Add(this.panelMain);
			this.Name = "ControlListData";
			this.Size = new System.Drawing.Size(433, 263);
			this.panelMain.ResumeLayout(false);
			this.panelMain.PerformLayout();
			this.panelList.ResumeLayout(false);
			this.panelValueOutsideList.ResumeLayout(false);
			this.panelValueOutsideList.PerformLayout();
			this.panelLabelName.ResumeLayout(false);
			this.ResumeLayout(false);

		}
	}
}
