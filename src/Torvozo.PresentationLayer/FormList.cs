/*
 * A list-picker window that shows a manager's Objects in a list box and keeps the manager's
 * SelectedObject equal to the highlighted entry. Null entries are shown through a shared
 * NullObject placeholder that prints a localized "None" and is mapped back to null whenever the
 * selection is written to the manager. Setting Manager subscribes to its property changes and its
 * close request and replays all properties at once; closing copies the window's DialogResult back
 * to the manager. A double-click commits the selection and closes with OK when the OK button is
 * enabled, and typing runs a timed prefix search.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer {

	public class FormList : SecondaryWindowForm {

		//Some value objects cannot be displayed. It's the case of null.
		//It needs to be replace by a default string (None) because we cannot do a .toString 
		//on an entity which has a null value. So let's create a null object to put in our 
		//display list.
		private class NullObject {
			private static readonly string _cNone = Internationalization.LocalizedText.None;

			//If null return None
			public override string ToString() {
				return _cNone;
			}
		}
		/// <summary>
		/// One shared instance, so reference comparisons against it pick out the placeholder in the
		/// list.
		/// </summary>
		private static readonly NullObject _cNullObject = new NullObject();

		private ItemPickerPad _padListBox;

		private int _itemsPerPage;

		private IListWindowManager _manager;

		private IContainer components;
		private ListBox listBox;
		private Timer tmrFind;

		#region "Constructeurs"
		public FormList()
			: this(new ListWindowManager()) {
		}
		#endregion
		#region "Properties"
		#region Public
		/// <summary>
		/// Hides the base Manager with the list-specific type; the setter also assigns base.Manager
		/// so the base window works with the same instance.
		/// </summary>
		public new IListWindowManager Manager {
			get { return _manager; }
			set {
				if (Manager != null) {
					Manager.CloseWindowRequired -= Manager_CloseWindowRequired;
					Manager.PropertyChanged -= Manager_PropertyChanged;
				}

				_manager = value;
				base.Manager = _manager;

				if (Manager != null) {
					Manager.CloseWindowRequired += Manager_CloseWindowRequired;
					Manager.PropertyChanged += Manager_PropertyChanged;
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}
		#endregion
		#endregion
		#region "Methods"
		#region Protected
		#endregion
		#region Public
		#endregion
		#region Private
		private String strFind = String.Empty;

		/// <summary>
		/// Items are cleared and the font is set before the row count is measured, because
		/// ItemHeight depends on the font.
		/// </summary>
		public FormList(IListWindowManager manager) {
			InitializeComponent();
			listBox.Items.Clear();
			listBox.Font = PresentationLayerHelper.cFont_Family10Normal;

			// Number of whole rows that fit in the list box's height at construction.
			_itemsPerPage = listBox.Height / listBox.ItemHeight;

			Manager = manager;
		}

		protected override void OnClosing(CancelEventArgs e) {
			base.OnClosing(e);

			// Hands the result of the dialog to the manager so callers can read it after the
			// window closes.
			if (Manager != null)
				Manager.DialogResult = DialogResult;
		}

		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e) {
			if (e.PropertyName == "Objects" || e.PropertyName == "AllProperties") {
				listBox.Items.Clear();

				var objects = Manager.Objects;

				// A list box cannot show a null entry, so each null becomes the placeholder.
				if (objects != null && objects.Length > 0) {
					foreach (var item in objects) {
						if (item == null) {
							listBox.Items.Add(_cNullObject);
						}
						else {
							listBox.Items.Add(item);
						}
					}
				}

				listBox.Select();
				listBox.Focus();
			}

			if (e.PropertyName == "SelectedObject" || e.PropertyName == "AllProperties") {
				var selectedObject = Manager.SelectedObject;

				// A selected object that is not in the list is replaced by the first entry, with
				// the placeholder written as null; assigning it to the manager raises
				// SelectedObject again, and that second pass highlights it.
				if (selectedObject != null) {
					if (listBox.Items.Contains(selectedObject))
						listBox.SelectedItem = selectedObject;

					else if (listBox.Items.Count > 0)
						Manager.SelectedObject = listBox.Items[0] == _cNullObject ? null : listBox.Items[0];
				}
				else {
					// With no selected object the placeholder is highlighted if present; otherwise
					// the first entry, which cannot be the placeholder here, is pushed to the
					// manager.
					if (listBox.Items.Contains(_cNullObject)) {
						listBox.SelectedItem = _cNullObject;
					}
					else if (listBox.Items.Count > 0) {
						Manager.SelectedObject = listBox.Items[0];
					}
				}
			}

			if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties") {
				if (Manager.UseTouchScreenExtension) {
					if (_padListBox == null) {
						_padListBox = new ItemPickerPad();
						_padListBox.ContentAlign = System.Drawing.ContentAlignment.MiddleCenter;
					}
					 
					TouchScreenExtension.AddOverlay(listBox, _padListBox);
				} else 
					TouchScreenExtension.RemoveOverlay(listBox);
			}
		}

		/// <summary>
		/// Lets the manager close the window.
		/// </summary>
		private void Manager_CloseWindowRequired(object sender, EventArgs e) {
			Close();
		}
		#region Events for ListBox
		private void listBox_SelectedIndexChanged(object sender, EventArgs e) {
			if (Manager == null)
				return;

			// The placeholder is translated back to null before it reaches the manager.
			if (listBox.SelectedItem == _cNullObject)
				Manager.SelectedObject = null;

			else
				Manager.SelectedObject = listBox.SelectedItem;
		}
		#endregion
		/// <summary>
		/// Also wired to the form's own MouseDoubleClick; buttonOK comes from the base window, and
		/// the window closes with OK only when that button is enabled.
		/// </summary>
		private void listBox_MouseDoubleClick(object sender, MouseEventArgs e) {
			if (listBox.SelectedItem == _cNullObject)
				Manager.SelectedObject = null;
			else
				Manager.SelectedObject = listBox.SelectedItem;

			if (buttonOK.Enabled) {
				DialogResult = DialogResult.OK;
				Close();
			}
		}
		#region Evenements de recherches
		private void RazFind() {
			strFind = String.Empty;
			tmrFind.Stop();
		}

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
		#region Evenements List
		/// <summary>
		/// Same type-ahead as the list data control: a two-second prefix buffer, with a fallback to
		/// the last character and a selection made only for prefixes of two or more characters.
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

			if (listBox.SelectionMode == SelectionMode.MultiExtended)
				listBox.ClearSelected();

			listBox.SelectedIndex = newIndex;



			e.Handled = true;
		}
		#endregion
		#region Events
		#region Protected
		#endregion
		#region Private
		#endregion
		#endregion
		#endregion
		#endregion

		protected override void Dispose(bool disposing) {
			if (disposing) {

				// The overlay is removed before its pad is disposed, and clearing Manager after
				// base disposal unsubscribes from both manager events.
				TouchScreenExtension.RemoveOverlay(listBox);

				if (_padListBox != null) {
					_padListBox.Dispose();
					_padListBox = null;
				}

				if (components != null)
					components.Dispose();
			}

			base.Dispose(disposing);
			Manager = null;
		}

		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			this.listBox = new System.Windows.Forms.ListBox();
			this.tmrFind = new System.Windows.Forms.Timer(this.components);
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(592, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(592, 301);
			// 
			// labelGlossaryDefinition
			// 
			this.labelGlossaryDefinition.AutoEllipsis = true;
			this.labelGlossaryDefinition.Location = new System.Drawing.Point(54, 308);
			this.labelGlossaryDefinition.Size = new System.Drawing.Size(360, 52);
			// 
			// pictureBoxObjectImage
			// 
			this.pictureBoxObjectImage.Location = new System.Drawing.Point(8, 315);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.listBox);
			// 
			// listBox
			// 
			this.listBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.listBox.FormattingEnabled = true;
			this.listBox.IntegralHeight = false;
			this.listBox.Location = new System.Drawing.Point(1, 1);
			this.listBox.Name = "listBox";
			this.listBox.Size = new System.Drawing.Size(589, 270);
			this.listBox.TabIndex = 0;
			this.listBox.SelectedIndexChanged += new System.EventHandler(this.listBox_SelectedIndexChanged);
			this.listBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.listBox_KeyPress);
			this.listBox.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listBox_MouseDoubleClick);
			// 
			// tmrFind
			// 
			this.tmrFind.Tick += new System.EventHandler(this.tmrFind_Tick);
			// 
			// FormList
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(592, 366);
			this.Name = "FormList";
			this.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listBox_MouseDoubleClick);
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
	}
}
