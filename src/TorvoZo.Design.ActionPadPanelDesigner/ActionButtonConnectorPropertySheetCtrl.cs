using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
	/// <summary>
	/// Property page for one ActionButtonConnector: the Appearance tab (name, text, tool tip,
	/// size) and the Action tab (action id), to which a derived page adds its own controls. As in
	/// ActionPadPanelPropertySheetCtrl, edits go to a clone of the first bound connector and each
	/// editor follows the clone through its change events.
	/// </summary>
	public class ActionButtonConnectorPropertySheetCtrl : PropertySheetControl
	{
		protected TabControl tabControl;
		protected TabPage tabPageAppearance;
		protected TabPage tabPageAction;
		private TableLayoutPanel tableAppearance;
		private TableLayoutPanel tableAction;
		private SizeControl controlSize;

		/// <summary>Each editor with the connector property it shows.</summary>
		private readonly List<KeyValuePair<Control, PropertyInfo>> _editors = new List<KeyValuePair<Control, PropertyInfo>>();
		private bool _updating;
		private bool _userTagTableChanged;

		public ActionButtonConnectorPropertySheetCtrl()
			: base()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			tabControl = new TabControl();
			tabPageAppearance = new TabPage();
			tabPageAction = new TabPage();
			tableAppearance = NewTable();
			tableAction = NewTable();
			controlSize = new SizeControl();
			panelUserControl.SuspendLayout();
			tabControl.SuspendLayout();
			SuspendLayout();

			AddEditor(tableAppearance, "Name", "Name", new TextBox());
			AddEditor(tableAppearance, "Text", "Text", new TextBox());
			AddEditor(tableAppearance, "Tool tip", "ToolTipText", new TextBox());
			AddEditor(tableAppearance, "Size", "Size", controlSize);
			AddEditor(tableAction, "Action", "ActionId", new TextBox());

			tabPageAppearance.Name = "tabPageAppearance";
			tabPageAppearance.Text = "Appearance";
			tabPageAppearance.Controls.Add(tableAppearance);
			tabPageAction.Name = "tabPageAction";
			tabPageAction.Text = "Action";
			tabPageAction.Controls.Add(tableAction);

			tabControl.Name = "tabControl";
			tabControl.Dock = DockStyle.Fill;
			tabControl.Controls.Add(tabPageAppearance);
			tabControl.Controls.Add(tabPageAction);
			panelUserControl.Controls.Add(tabControl);

			Name = "ActionButtonConnectorPropertySheetCtrl";
			Size = new Size(488, 458);
			NextEnabled = true;
			PreviousEnabled = true;
			tabControl.ResumeLayout(false);
			panelUserControl.ResumeLayout(false);
			ResumeLayout(false);
		}

		private static TableLayoutPanel NewTable()
		{
			TableLayoutPanel table = new TableLayoutPanel();
			table.Dock = DockStyle.Top;
			table.AutoSize = true;
			table.ColumnCount = 2;
			table.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 120F));
			table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
			return table;
		}

		private void AddEditor(TableLayoutPanel table, string label, string propertyName, Control editor)
		{
			PropertyInfo property = typeof(ActionButtonConnector).GetProperty(propertyName);
			MassEditionLabel massEditionLabel = new MassEditionLabel();
			massEditionLabel.Text = label;
			massEditionLabel.AutoSize = true;
			massEditionLabel.Anchor = AnchorStyles.Left;
			editor.Anchor = AnchorStyles.Left | AnchorStyles.Right;
			table.Controls.Add(massEditionLabel, 0, table.RowCount);
			table.Controls.Add(editor, 1, table.RowCount);
			table.RowCount++;
			if (editor is SizeControl)
				((SizeControl)editor).ValueChanged += Editor_ValueChanged;
			else
				editor.TextChanged += Editor_ValueChanged;
			_editors.Add(new KeyValuePair<Control, PropertyInfo>(editor, property));
			SetControlProperty(editor, property);
			SetLabelControls(massEditionLabel, editor);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				AddRemoveEventHandlers(true);
			}
			base.Dispose(disposing);
		}

		public override void SetFocusOnFirstProperty()
		{
			tabControl.SelectedTab = tabPageAppearance;
			_editors[0].Key.Focus();
		}

		protected override void BindProperties()
		{
			if (boundObjects.Count > 0)
			{
				AddRemoveEventHandlers(true);
				WorkingObject = (boundObjects[0] as ActionButtonConnector).Clone() as IStorableObject;
				_userTagTableChanged = false;
				AddRemoveEventHandlers(false);
				WorkingObject_Changed(WorkingObject, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Gives the bound buttons the copy's values; its user tag table (actions, translations),
		/// which has no setter, when the page changed it.
		/// </summary>
		public override void SaveBoundObjects()
		{
			ActionButtonConnector working = WorkingObject as ActionButtonConnector;
			if (working != null && _userTagTableChanged)
			{
				foreach (ActionButtonConnector bound in boundObjects)
				{
					if (bound == working) continue;
					List<string> keys = new List<string>();
					foreach (string key in bound.UserTagTable.Keys) keys.Add(key);
					foreach (string key in keys)
						if (!working.ContainsUserTagTableEntry(key)) bound.RemoveUserTagTableEntry(key);
					foreach (System.Collections.DictionaryEntry entry in working.UserTagTable)
					{
						if (!bound.ContainsUserTagTableEntry((string)entry.Key)) bound.AddUserTagTableEntry((string)entry.Key, (string)entry.Value);
						else if (bound.UserTagTable[(string)entry.Key] != (string)entry.Value) bound.ModifyUserTagTableEntry((string)entry.Key, (string)entry.Value);
					}
				}
			}
			_userTagTableChanged = false;
			base.SaveBoundObjects();
		}

		private void WorkingObject_UserTagTableChanged(object sender, EventArgs e)
		{
			_userTagTableChanged = true;
		}

		/// <summary>
		/// A true argument detaches the handlers from the working object, false attaches them.
		/// </summary>
		private void AddRemoveEventHandlers(bool remove)
		{
			ActionButtonConnector connector = WorkingObject as ActionButtonConnector;
			if (connector == null) return;
			if (remove)
				connector.UserTagTableChanged -= WorkingObject_UserTagTableChanged;
			else
				connector.UserTagTableChanged += WorkingObject_UserTagTableChanged;
			foreach (KeyValuePair<Control, PropertyInfo> editor in _editors)
			{
				EventInfo changed = typeof(ActionButtonConnector).GetEvent(editor.Value.Name + "Changed");
				if (remove)
					changed.RemoveEventHandler(connector, new EventHandler(WorkingObject_Changed));
				else
					changed.AddEventHandler(connector, new EventHandler(WorkingObject_Changed));
			}
		}

		private void WorkingObject_Changed(object sender, EventArgs e)
		{
			ActionButtonConnector connector = WorkingObject as ActionButtonConnector;
			if (connector == null) return;
			_updating = true;
			foreach (KeyValuePair<Control, PropertyInfo> editor in _editors)
			{
				object value = editor.Value.GetValue(connector, null);
				if (editor.Key is SizeControl)
					((SizeControl)editor.Key).Value = (Size)value;
				else if (editor.Key.Text != (string)value)
					editor.Key.Text = (string)value;
			}
			_updating = false;
		}

		private void Editor_ValueChanged(object sender, EventArgs e)
		{
			if (_updating || !(WorkingObject is ActionButtonConnector)) return;
			foreach (KeyValuePair<Control, PropertyInfo> editor in _editors)
			{
				if (editor.Key != sender) continue;
				object value = sender is SizeControl ? (object)((SizeControl)sender).Value : ((Control)sender).Text;
				editor.Value.SetValue(WorkingObject, value, null);
			}
		}
	}
}
