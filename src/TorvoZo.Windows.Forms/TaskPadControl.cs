using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// The tab pages a task pad shows: General (its links), AddIn (extra tools) and
	/// TopicDescription (the General page with the topic's documentation, help and glossary).
	/// </summary>
	[Flags]
	public enum DisplayedTabPages
	{
		None = 0,
		General = 1,
		AddIn = 2,
		TopicDescription = 4
	}

	/// <summary>
	/// Base of the task pads a topic shows: a tab control with a General page (topic symbols,
	/// documentation panel, help and glossary links) and an AddIn page. A derived pad puts its
	/// links on these pages and chooses the pages shown through TabPages.
	/// </summary>
	public class TaskPadControl : UserControl
	{
		protected TabControl tabControlTaskPad;
		protected TabPage tabPageGeneral;
		protected TabPage tabPageAddIn;
		protected PictureBox pictureBoxSymbol1;
		protected PictureBox pictureBoxSymbol2;
		protected Panel panelDocumentation;
		protected LinkLabel linkLabelTopicHelp;
		protected LinkLabel linkLabelGlossary;
		private Label labelTopicName;

		private DisplayedTabPages _tabPages = DisplayedTabPages.General;

		public TaskPadControl()
		{
			InitializeComponent();
			TabPages = DisplayedTabPages.General;
		}

		/// <summary>
		/// The pages shown; a page left out is taken off the tab control.
		/// </summary>
		[DefaultValue(DisplayedTabPages.General)]
		public DisplayedTabPages TabPages
		{
			get { return _tabPages; }
			set
			{
				_tabPages = value;
				bool general = (value & (DisplayedTabPages.General | DisplayedTabPages.TopicDescription)) != DisplayedTabPages.None;
				ShowPage(tabPageGeneral, general, 0);
				ShowPage(tabPageAddIn, (value & DisplayedTabPages.AddIn) != DisplayedTabPages.None, general ? 1 : 0);
				bool description = (value & DisplayedTabPages.TopicDescription) != DisplayedTabPages.None;
				panelDocumentation.Visible = description;
				linkLabelTopicHelp.Visible = description;
				linkLabelGlossary.Visible = description;
			}
		}

		/// <summary>
		/// The name of the topic the pad belongs to, shown at the top of the General page.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string TopicName
		{
			get { return labelTopicName.Text; }
			set
			{
				labelTopicName.Text = value;
				tabPageGeneral.Text = value;
			}
		}

		private void ShowPage(TabPage page, bool shown, int index)
		{
			bool isShown = tabControlTaskPad.TabPages.Contains(page);
			if (shown && !isShown)
			{
				tabControlTaskPad.TabPages.Insert(Math.Min(index, tabControlTaskPad.TabPages.Count), page);
			}
			else if (!shown && isShown)
			{
				tabControlTaskPad.TabPages.Remove(page);
			}
		}

		private void InitializeComponent()
		{
			tabControlTaskPad = new TabControl();
			tabPageGeneral = new TabPage();
			tabPageAddIn = new TabPage();
			pictureBoxSymbol1 = new PictureBox();
			pictureBoxSymbol2 = new PictureBox();
			panelDocumentation = new Panel();
			linkLabelTopicHelp = new LinkLabel();
			linkLabelGlossary = new LinkLabel();
			labelTopicName = new Label();
			tabControlTaskPad.SuspendLayout();
			tabPageGeneral.SuspendLayout();
			SuspendLayout();

			labelTopicName.AutoSize = true;
			labelTopicName.Font = new Font(Font.FontFamily, 12F, FontStyle.Bold);
			labelTopicName.Location = new Point(60, 20);
			labelTopicName.Name = "labelTopicName";

			pictureBoxSymbol1.Location = new Point(6, 6);
			pictureBoxSymbol1.Name = "pictureBoxSymbol1";
			pictureBoxSymbol1.Size = new Size(48, 48);
			pictureBoxSymbol1.SizeMode = PictureBoxSizeMode.Zoom;
			pictureBoxSymbol1.TabStop = false;

			pictureBoxSymbol2.Location = new Point(6, 60);
			pictureBoxSymbol2.Name = "pictureBoxSymbol2";
			pictureBoxSymbol2.Size = new Size(48, 48);
			pictureBoxSymbol2.SizeMode = PictureBoxSizeMode.Zoom;
			pictureBoxSymbol2.TabStop = false;

			panelDocumentation.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			panelDocumentation.Location = new Point(60, 300);
			panelDocumentation.Name = "panelDocumentation";
			panelDocumentation.Size = new Size(400, 60);

			linkLabelTopicHelp.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			linkLabelTopicHelp.AutoSize = true;
			linkLabelTopicHelp.Location = new Point(60, 370);
			linkLabelTopicHelp.Name = "linkLabelTopicHelp";

			linkLabelGlossary.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			linkLabelGlossary.AutoSize = true;
			linkLabelGlossary.Location = new Point(200, 370);
			linkLabelGlossary.Name = "linkLabelGlossary";

			tabPageGeneral.Controls.Add(labelTopicName);
			tabPageGeneral.Controls.Add(pictureBoxSymbol1);
			tabPageGeneral.Controls.Add(pictureBoxSymbol2);
			tabPageGeneral.Controls.Add(panelDocumentation);
			tabPageGeneral.Controls.Add(linkLabelTopicHelp);
			tabPageGeneral.Controls.Add(linkLabelGlossary);
			tabPageGeneral.Name = "tabPageGeneral";
			tabPageGeneral.Text = "General";
			tabPageGeneral.UseVisualStyleBackColor = true;

			tabPageAddIn.Name = "tabPageAddIn";
			tabPageAddIn.Text = "Add-In";
			tabPageAddIn.UseVisualStyleBackColor = true;

			tabControlTaskPad.Controls.Add(tabPageGeneral);
			tabControlTaskPad.Controls.Add(tabPageAddIn);
			tabControlTaskPad.Dock = DockStyle.Fill;
			tabControlTaskPad.Name = "tabControlTaskPad";

			Controls.Add(tabControlTaskPad);
			Name = "TaskPadControl";
			Size = new Size(480, 400);
			tabPageGeneral.ResumeLayout(false);
			tabPageGeneral.PerformLayout();
			tabControlTaskPad.ResumeLayout(false);
			ResumeLayout(false);
		}
	}
}
