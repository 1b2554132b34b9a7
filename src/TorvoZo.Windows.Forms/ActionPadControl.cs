using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Controls found by name (see <see cref="ActionPad.FindControlsByName"/>).
	/// </summary>
	public class ControlList : List<Control>
	{
	}

	/// <summary>
	/// A pad of action buttons: holds the <see cref="ActionPadPanel"/>s loaded from action pad files
	/// (MyXaml), shows one of them at a time and raises <see cref="ButtonClicked"/> (the sender is
	/// the button) for a click on any button of its panels.
	/// </summary>
	public class ActionPad : ScalingPanel
	{
		private string _fileName = string.Empty;
		private Control _currentPanel;

		/// <summary>
		/// Raised when a button of one of the panels is clicked; the sender is the button.
		/// </summary>
		public event EventHandler ButtonClicked;

		/// <summary>
		/// The action pad file; setting a file name loads its panels.
		/// </summary>
		[DefaultValue("")]
		public string FileName
		{
			get { return _fileName; }
			set
			{
				_fileName = value ?? string.Empty;
				if (_fileName.Length > 0 && !DesignMode)
				{
					LoadPanel(_fileName);
				}
			}
		}

		/// <summary>
		/// The panel shown; null when none.
		/// </summary>
		[Browsable(false)]
		public Control CurrentPanel
		{
			get { return (_currentPanel != null && Controls.Contains(_currentPanel)) ? _currentPanel : null; }
		}

		/// <summary>
		/// Adds the panels of an action pad file and shows its start panel.
		/// </summary>
		public void LoadPanel(string fileName)
		{
			MyXaml.Parser parser = new MyXaml.Parser();
			ActionPadContents contents = ActionPadUtils.LoadActionPadContents(parser, fileName);
			if (contents == null)
			{
				return;
			}
			Control startPanel = null;
			foreach (string panelName in contents.Panels)
			{
				object built;
				ActionPadPanel panel = parser.References.TryGetValue(panelName, out built) ? built as ActionPadPanel : null;
				if (panel == null)
				{
					continue;
				}
				panel.Visible = false;
				panel.Dock = DockStyle.Fill;
				Controls.Add(panel);
				if (startPanel == null || panelName == contents.StartPanel)
				{
					startPanel = panel;
				}
			}
			if (startPanel != null)
			{
				SwitchPanel(startPanel);
			}
		}

		/// <summary>
		/// Adds the panels of an action pad document (see <see cref="LoadPanel(string)"/>).
		/// </summary>
		public void LoadPanel(XmlDocument document)
		{
			string fileName = Path.GetTempFileName();
			try
			{
				document.Save(fileName);
				LoadPanel(fileName);
			}
			finally
			{
				File.Delete(fileName);
			}
		}

		/// <summary>
		/// Shows the panel of that name, if the pad holds one.
		/// </summary>
		public void SwitchPanel(string panelName)
		{
			ControlList panels = FindControlsByName(panelName);
			if (panels.Count > 0)
			{
				SwitchPanel(panels[0]);
			}
		}

		/// <summary>
		/// Shows that panel (added to the pad if it is not in it yet) and hides the others.
		/// </summary>
		public void SwitchPanel(Control panel)
		{
			if (panel == null)
			{
				return;
			}
			SuspendLayout();
			if (!Controls.Contains(panel))
			{
				Controls.Add(panel);
			}
			foreach (Control control in Controls)
			{
				control.Visible = control == panel;
			}
			_currentPanel = panel;
			panel.BringToFront();
			ResumeLayout();
		}

		/// <summary>
		/// The panels of the pad with that name.
		/// </summary>
		public ControlList FindControlsByName(string name)
		{
			ControlList controls = new ControlList();
			foreach (Control control in Controls)
			{
				if (control.Name == name)
				{
					controls.Add(control);
				}
			}
			return controls;
		}

		/// <summary>
		/// Removes all panels from the pad (they are not disposed).
		/// </summary>
		public void ClearAllPanels()
		{
			Controls.Clear();
			_currentPanel = null;
		}

		protected override void OnControlAdded(ControlEventArgs e)
		{
			ActionPadPanel panel = e.Control as ActionPadPanel;
			if (panel != null)
			{
				panel.ButtonClicked += Panel_ButtonClicked;
			}
			base.OnControlAdded(e);
		}

		protected override void OnControlRemoved(ControlEventArgs e)
		{
			ActionPadPanel panel = e.Control as ActionPadPanel;
			if (panel != null)
			{
				panel.ButtonClicked -= Panel_ButtonClicked;
			}
			if (e.Control == _currentPanel)
			{
				_currentPanel = null;
			}
			base.OnControlRemoved(e);
		}

		private void Panel_ButtonClicked(object sender, EventArgs e)
		{
			if (ButtonClicked != null)
			{
				ButtonClicked(sender, e);
			}
		}
	}
}
