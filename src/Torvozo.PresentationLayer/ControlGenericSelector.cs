using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvoZo.Resources;

namespace Torvozo.PresentationLayer
{
	/// <summary>
	/// Shows one generic displayer per control manager of its manager, one under the other, with
	/// buttons to add managers (by search or fast) and to delete the displayer that has the focus.
	/// </summary>
	public class ControlGenericSelector : UserControl
	{
		static string _localizationPrefix = typeof(ControlGenericSelector).Name + "_";

		private enum LocalizedTextEnum
		{
			AddWithSearch,
			AddFast,
			Delete
		}

		/// <summary>
		/// The key is the class name, an underscore and the enum member name, for example
		/// "ControlGenericSelector_Delete".
		/// </summary>
		private static string GetLocalizedText(LocalizedTextEnum localizedText)
		{
			try
			{
				return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _localizationPrefix + localizedText.ToString(), defaultValue: string.Empty);
			}
			catch (ObjectDisposedException)
			{
				return string.Empty;
			}
		}

		private GroupBox groupBox;
		private FlowLayoutPanel flowLayoutPanel;
		private ToolStrip toolStrip;
		private ToolStripButton buttonAddWithSearch;
		private ToolStripButton buttonAddFast;
		private ToolStripButton buttonDelete;
		private List<Image> _images = new List<Image>();
		private List<ControlGenericDisplayer> _createdDisplayers = new List<ControlGenericDisplayer>();
		private ControlGenericDisplayer _currentDisplayer;

		public ControlGenericSelector()
			: this(null)
		{
		}

		public ControlGenericSelector(IGenericSelectorControlManager manager)
		{
			InitializeComponent();
			if (!DesignMode)
			{
				buttonAddWithSearch.Image = GetImage(@"TorvoZo.Resources.Actions.View");
				buttonAddFast.Image = GetImage(@"TorvoZo.Resources.Actions.Add");
				buttonDelete.Image = GetImage(@"TorvoZo.Resources.Actions.Delete");
			}
			Manager = manager;
		}

		private Image GetImage(string name)
		{
			Image image = ResourceAccessorNew.MyInstance.GetBitmap(name, 32, 32);
			if (image != null)
			{
				_images.Add(image);
			}
			return image;
		}

		IGenericSelectorControlManager _manager;
		public IGenericSelectorControlManager Manager
		{
			get
			{
				return _manager;
			}
			set
			{
				if (Manager != null)
				{
					Manager.PropertyChanged -= Manager_PropertyChanged;
				}
				_manager = value;
				if (Manager != null)
				{
					Manager.PropertyChanged += Manager_PropertyChanged;
				}
				Manager_PropertyChanged(this, new PropertyChangedEventArgs("AllProperties"));
			}
		}

		private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			bool all = e.PropertyName == "AllProperties";
			if (all || e.PropertyName == "ControlManagers")
			{
				CreateDisplayers();
			}
			if (all || e.PropertyName == "Name")
			{
				groupBox.Text = Manager != null ? Manager.Name : string.Empty;
			}
			if (all || e.PropertyName == "CustomAddWithSearchToolTipText")
			{
				buttonAddWithSearch.ToolTipText = GetToolTipText(Manager != null ? Manager.CustomAddWithSearchToolTipText : null, LocalizedTextEnum.AddWithSearch);
			}
			if (all || e.PropertyName == "CustomAddFastToolTipText")
			{
				buttonAddFast.ToolTipText = GetToolTipText(Manager != null ? Manager.CustomAddFastToolTipText : null, LocalizedTextEnum.AddFast);
			}
			if (all || e.PropertyName == "CustomDeleteToolTipText")
			{
				buttonDelete.ToolTipText = GetToolTipText(Manager != null ? Manager.CustomDeleteToolTipText : null, LocalizedTextEnum.Delete);
			}
			UpdateButtons();
		}

		/// <summary>
		/// A null or empty custom text falls back to the localized text.
		/// </summary>
		private static string GetToolTipText(string customText, LocalizedTextEnum localizedText)
		{
			return !string.IsNullOrEmpty(customText) ? customText : GetLocalizedText(localizedText);
		}

		private void UpdateButtons()
		{
			bool allowManagement = Manager != null && Manager.AllowManagement;
			toolStrip.Visible = allowManagement;
			buttonDelete.Enabled = allowManagement && _currentDisplayer != null;
		}

		/// <summary>
		/// Replaces the displayers by one displayer per current control manager; the managers
		/// themselves belong to the selector manager and are not disposed here.
		/// </summary>
		private void CreateDisplayers()
		{
			flowLayoutPanel.SuspendLayout();
			_currentDisplayer = null;
			flowLayoutPanel.Controls.Clear();
			foreach (ControlGenericDisplayer displayer in _createdDisplayers)
			{
				displayer.Enter -= Displayer_Enter;
				displayer.Dispose();
			}
			_createdDisplayers.Clear();
			if (Manager != null && Manager.ControlManagers != null)
			{
				foreach (IGenericDisplayerControlManager controlManager in Manager.ControlManagers)
				{
					ControlGenericDisplayer displayer = new ControlGenericDisplayer(controlManager);
					displayer.Enter += Displayer_Enter;
					_createdDisplayers.Add(displayer);
					flowLayoutPanel.Controls.Add(displayer);
				}
			}
			SizeDisplayers();
			flowLayoutPanel.ResumeLayout(true);
		}

		/// <summary>
		/// Each displayer as wide as the list (its own size, not one grown from its docked content);
		/// it caps its height at its columns' once laid out.
		/// </summary>
		private void SizeDisplayers()
		{
			foreach (ControlGenericDisplayer displayer in _createdDisplayers)
			{
				displayer.AutoSize = false;
				displayer.Size = new Size(Math.Max(0, flowLayoutPanel.ClientSize.Width - displayer.Margin.Horizontal - SystemInformation.VerticalScrollBarWidth), flowLayoutPanel.ClientSize.Height);
			}
		}

		private void Displayer_Enter(object sender, EventArgs e)
		{
			_currentDisplayer = sender as ControlGenericDisplayer;
			UpdateButtons();
		}

		private void buttonAddWithSearch_Click(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.AddNewControlManagers(true);
			}
		}

		private void buttonAddFast_Click(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.AddNewControlManagers(false);
			}
		}

		private void buttonDelete_Click(object sender, EventArgs e)
		{
			if (Manager != null && _currentDisplayer != null)
			{
				Manager.DeleteControlManager(_currentDisplayer.Manager);
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				Manager = null;
				foreach (ControlGenericDisplayer displayer in _createdDisplayers)
				{
					displayer.Enter -= Displayer_Enter;
					displayer.Dispose();
				}
				_createdDisplayers.Clear();
				foreach (Image image in _images)
				{
					image.Dispose();
				}
				_images.Clear();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.groupBox = new GroupBox();
			this.flowLayoutPanel = new FlowLayoutPanel();
			this.toolStrip = new ToolStrip();
			this.buttonAddWithSearch = new ToolStripButton();
			this.buttonAddFast = new ToolStripButton();
			this.buttonDelete = new ToolStripButton();
			this.groupBox.SuspendLayout();
			this.toolStrip.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBox
			// 
			this.groupBox.Controls.Add(this.flowLayoutPanel);
			this.groupBox.Dock = DockStyle.Fill;
			this.groupBox.Name = "groupBox";
			this.groupBox.TabIndex = 0;
			// 
			// flowLayoutPanel
			// 
			this.flowLayoutPanel.AutoScroll = true;
			this.flowLayoutPanel.Dock = DockStyle.Fill;
			this.flowLayoutPanel.FlowDirection = FlowDirection.TopDown;
			this.flowLayoutPanel.Name = "flowLayoutPanel";
			this.flowLayoutPanel.TabIndex = 0;
			this.flowLayoutPanel.WrapContents = false;
			this.flowLayoutPanel.SizeChanged += (sender, e) => SizeDisplayers();
			// 
			// toolStrip
			// 
			this.toolStrip.AutoSize = false;
			this.toolStrip.BackColor = Color.Transparent;
			this.toolStrip.Dock = DockStyle.Right;
			this.toolStrip.GripStyle = ToolStripGripStyle.Hidden;
			this.toolStrip.Items.AddRange(new ToolStripItem[] { this.buttonAddWithSearch, this.buttonAddFast, this.buttonDelete });
			this.toolStrip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
			this.toolStrip.Name = "toolStrip";
			this.toolStrip.RenderMode = ToolStripRenderMode.System;
			this.toolStrip.Size = new Size(44, 150);
			this.toolStrip.TabIndex = 1;
			// 
			// buttons
			// 
			foreach (ToolStripButton button in new ToolStripButton[] { this.buttonAddWithSearch, this.buttonAddFast, this.buttonDelete })
			{
				button.DisplayStyle = ToolStripItemDisplayStyle.Image;
				button.ImageScaling = ToolStripItemImageScaling.None;
				button.ImageTransparentColor = Color.Magenta;
				button.Size = new Size(36, 36);
			}
			this.buttonAddWithSearch.Name = "buttonAddWithSearch";
			this.buttonAddWithSearch.Click += new EventHandler(this.buttonAddWithSearch_Click);
			this.buttonAddFast.Name = "buttonAddFast";
			this.buttonAddFast.Click += new EventHandler(this.buttonAddFast_Click);
			this.buttonDelete.Name = "buttonDelete";
			this.buttonDelete.Click += new EventHandler(this.buttonDelete_Click);
			// 
			// ControlGenericSelector
			// 
			this.Controls.Add(this.groupBox);
			this.Controls.Add(this.toolStrip);
			this.Name = "ControlGenericSelector";
			this.Size = new Size(300, 150);
			this.groupBox.ResumeLayout(false);
			this.toolStrip.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}
}
