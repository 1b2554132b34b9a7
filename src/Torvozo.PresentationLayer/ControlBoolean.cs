using System;
using System.ComponentModel;
using System.Windows.Forms;
using Torvozo.Internationalization;

namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// Captioned check box whose caption, update right and value (a bool) come from an
	/// IBooleanControlManager; a click writes the new state back to it.
	/// </summary>
	public class ControlBoolean : ControlBaseCapture
	{
		private IBooleanControlManager _manager;
		private CheckBox checkBox;

		public ControlBoolean()
			: this(null)
		{
		}

		public ControlBoolean(IBooleanControlManager manager)
		{
			InitializeComponent();
			SpecificCaptureControl = checkBox;
			Manager = manager;
		}

		public new IBooleanControlManager Manager
		{
			get { return _manager; }
			set
			{
				if (Manager != null)
				{
					Manager.PropertyChanged -= Manager_PropertyChanged;
				}

				_manager = value;
				base.Manager = _manager;

				if (Manager != null)
				{
					Manager.PropertyChanged += Manager_PropertyChanged;
					Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
				}
			}
		}

		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (Manager == null)
			{
				return;
			}
			if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
			{
				Enabled = Manager.AllowUpdate;
			}
			if (e.PropertyName == "Text" || e.PropertyName == "AllProperties")
			{
				baseLabelText.Text = string.IsNullOrEmpty(Manager.Text) ? string.Empty : Manager.Text + LocalizedText.Colon;
			}
			if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
			{
				// Anything but true (null included) shows unchecked.
				checkBox.Checked = (Manager.Value is bool) && (bool)Manager.Value;
			}
		}

		private void CheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.Value = checkBox.Checked;
			}
		}

		protected override void Dispose(bool disposing)
		{
			base.Dispose(disposing);
			Manager = null;
		}

		private void InitializeComponent()
		{
			this.checkBox = new CheckBox();
			this.SuspendLayout();
			this.checkBox.AutoSize = true;
			this.checkBox.Dock = DockStyle.Left;
			this.checkBox.Name = "checkBox";
			this.checkBox.TabIndex = 0;
			this.checkBox.CheckedChanged += CheckBox_CheckedChanged;
			this.Name = "ControlBoolean";
			this.ResumeLayout(false);
		}
	}
}
