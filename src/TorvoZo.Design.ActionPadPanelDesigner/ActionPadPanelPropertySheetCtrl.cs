/*
 * Builds a one-tab property sheet for an ActionPadPanel and keeps its editors in two-way sync with
 * a connector. BindProperties clones the first bound connector into WorkingObject, subscribes to
 * the clone's change events and pushes the current values into the editors. After that, an
 * editor's handler writes to the clone, whose setter raises a change event, whose handler writes
 * the value back to the editor. The round trip ends there because the connector ignores values
 * equal to the current ones. Dispose detaches those handlers.
 */
using System;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using System.ComponentModel;


namespace TorvoZo.Design.ActionPadPanelDesigner
{
	
	internal class ActionPadPanelPropertySheetCtrl : 
		TorvoZo.Windows.Forms.PropertySheetControl
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.TabControl tabControl;

		// Appearance
		private MassEditionLabel labelName;
		private System.Windows.Forms.TextBox textBoxName;
		private MassEditionLabel labelSize;
		private SizeControl controlSize;
		private MassEditionLabel labelAnchor;
		private AnchorControl controlAnchor;
		private System.Windows.Forms.TabPage tabPageAppearance;
		private TorvoZo.Windows.Forms.MassEditionLabel labelSmartResize;
		private System.Windows.Forms.Panel panelSmartResize;
		private System.Windows.Forms.RadioButton radioSmartResizeDisabled;
		private System.Windows.Forms.RadioButton radioSmartResizeEnabled;
		private TorvoZo.Windows.Forms.MassEditionLabel labelShadeGroups;
		private System.Windows.Forms.Panel panelShadeGroups;
		private System.Windows.Forms.RadioButton radioShadeGroupsDisabled;
		private System.Windows.Forms.RadioButton radioShadeGroupsEnabled;

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ActionPadPanelPropertySheetCtrl));
			this.tabControl = new System.Windows.Forms.TabControl();
			this.tabPageAppearance = new System.Windows.Forms.TabPage();
			this.labelShadeGroups = new TorvoZo.Windows.Forms.MassEditionLabel();
			this.panelShadeGroups = new System.Windows.Forms.Panel();
			this.radioShadeGroupsDisabled = new System.Windows.Forms.RadioButton();
			this.radioShadeGroupsEnabled = new System.Windows.Forms.RadioButton();
			this.panelSmartResize = new System.Windows.Forms.Panel();
			this.radioSmartResizeDisabled = new System.Windows.Forms.RadioButton();
			this.radioSmartResizeEnabled = new System.Windows.Forms.RadioButton();
			this.labelSmartResize = new TorvoZo.Windows.Forms.MassEditionLabel();
			this.controlAnchor = new TorvoZo.Windows.Forms.AnchorControl();
			this.labelAnchor = new TorvoZo.Windows.Forms.MassEditionLabel();
			this.labelSize = new TorvoZo.Windows.Forms.MassEditionLabel();
			this.controlSize = new TorvoZo.Windows.Forms.SizeControl();
			this.labelName = new TorvoZo.Windows.Forms.MassEditionLabel();
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.panelUserControl.SuspendLayout();
			this.tabControl.SuspendLayout();
			this.tabPageAppearance.SuspendLayout();
			this.panelShadeGroups.SuspendLayout();
			this.panelSmartResize.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.tabControl);
			resources.ApplyResources(this.panelUserControl, "panelUserControl");
			// 
			// tabControl
			// 
			this.tabControl.Controls.Add(this.tabPageAppearance);
			resources.ApplyResources(this.tabControl, "tabControl");
			this.tabControl.Multiline = true;
			this.tabControl.Name = "tabControl";
			this.tabControl.SelectedIndex = 0;
			this.tabControl.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight;
			// 
			// tabPageAppearance
			// 
			this.tabPageAppearance.Controls.Add(this.labelShadeGroups);
			this.tabPageAppearance.Controls.Add(this.panelShadeGroups);
			this.tabPageAppearance.Controls.Add(this.panelSmartResize);
			this.tabPageAppearance.Controls.Add(this.labelSmartResize);
			this.tabPageAppearance.Controls.Add(this.controlAnchor);
			this.tabPageAppearance.Controls.Add(this.labelAnchor);
			this.tabPageAppearance.Controls.Add(this.labelSize);
			this.tabPageAppearance.Controls.Add(this.controlSize);
			this.tabPageAppearance.Controls.Add(this.labelName);
			this.tabPageAppearance.Controls.Add(this.textBoxName);
			resources.ApplyResources(this.tabPageAppearance, "tabPageAppearance");
			this.tabPageAppearance.Name = "tabPageAppearance";
			// 
			// labelShadeGroups
			// 
			resources.ApplyResources(this.labelShadeGroups, "labelShadeGroups");
			this.labelShadeGroups.Name = "labelShadeGroups";
			this.labelShadeGroups.LinkClicked += new System.EventHandler(this.labelShadeGroups_LinkClicked);
			// 
			// panelShadeGroups
			// 
			this.panelShadeGroups.Controls.Add(this.radioShadeGroupsDisabled);
			this.panelShadeGroups.Controls.Add(this.radioShadeGroupsEnabled);
			resources.ApplyResources(this.panelShadeGroups, "panelShadeGroups");
			this.panelShadeGroups.Name = "panelShadeGroups";
			// 
			// radioShadeGroupsDisabled
			// 
			resources.ApplyResources(this.radioShadeGroupsDisabled, "radioShadeGroupsDisabled");
			this.radioShadeGroupsDisabled.Name = "radioShadeGroupsDisabled";
			this.radioShadeGroupsDisabled.TabStop = true;
			this.radioShadeGroupsDisabled.UseVisualStyleBackColor = true;
			// 
			// radioShadeGroupsEnabled
			// 
			resources.ApplyResources(this.radioShadeGroupsEnabled, "radioShadeGroupsEnabled");
			this.radioShadeGroupsEnabled.Name = "radioShadeGroupsEnabled";
			this.radioShadeGroupsEnabled.TabStop = true;
			this.radioShadeGroupsEnabled.UseVisualStyleBackColor = true;
			this.radioShadeGroupsEnabled.CheckedChanged += new System.EventHandler(this.radioShadeGroupsEnabled_CheckedChanged);
			// 
			// panelSmartResize
			// 
			this.panelSmartResize.Controls.Add(this.radioSmartResizeDisabled);
			this.panelSmartResize.Controls.Add(this.radioSmartResizeEnabled);
			resources.ApplyResources(this.panelSmartResize, "panelSmartResize");
			this.panelSmartResize.Name = "panelSmartResize";
			// 
			// radioSmartResizeDisabled
			// 
			resources.ApplyResources(this.radioSmartResizeDisabled, "radioSmartResizeDisabled");
			this.radioSmartResizeDisabled.Name = "radioSmartResizeDisabled";
			this.radioSmartResizeDisabled.TabStop = true;
			this.radioSmartResizeDisabled.UseVisualStyleBackColor = true;
			// 
			// radioSmartResizeEnabled
			// 
			resources.ApplyResources(this.radioSmartResizeEnabled, "radioSmartResizeEnabled");
			this.radioSmartResizeEnabled.Name = "radioSmartResizeEnabled";
			this.radioSmartResizeEnabled.TabStop = true;
			this.radioSmartResizeEnabled.UseVisualStyleBackColor = true;
			this.radioSmartResizeEnabled.CheckedChanged += new System.EventHandler(this.radioSmartResizeEnabled_CheckedChanged);
			// 
			// labelSmartResize
			// 
			resources.ApplyResources(this.labelSmartResize, "labelSmartResize");
			this.labelSmartResize.Name = "labelSmartResize";
			this.labelSmartResize.LinkClicked += new System.EventHandler(this.labelSmartResize_LinkClicked);
			// 
			// controlAnchor
			// 
			resources.ApplyResources(this.controlAnchor, "controlAnchor");
			this.controlAnchor.Name = "controlAnchor";
			this.controlAnchor.Value = System.Windows.Forms.AnchorStyles.None;
			this.controlAnchor.ValueChanged += new System.EventHandler(this.controlAnchor_ValueChanged);
			// 
			// labelAnchor
			// 
			resources.ApplyResources(this.labelAnchor, "labelAnchor");
			this.labelAnchor.Name = "labelAnchor";
			// 
			// labelSize
			// 
			resources.ApplyResources(this.labelSize, "labelSize");
			this.labelSize.Name = "labelSize";
			// 
			// controlSize
			// 
			resources.ApplyResources(this.controlSize, "controlSize");
			this.controlSize.Name = "controlSize";
			this.controlSize.Value = new System.Drawing.Size(0, 0);
			this.controlSize.ValueChanged += new System.EventHandler(this.controlSize_ValueChanged);
			// 
			// labelName
			// 
			resources.ApplyResources(this.labelName, "labelName");
			this.labelName.Name = "labelName";
			// 
			// textBoxName
			// 
			resources.ApplyResources(this.textBoxName, "textBoxName");
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.TextChanged += new System.EventHandler(this.textBoxText_NameChanged);
			this.textBoxName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxName_KeyPress);
			// 
			// ActionPadPanelPropertySheetCtrl
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Name = "ActionPadPanelPropertySheetCtrl";
			this.NextEnabled = true;
			this.PreviousEnabled = true;
			resources.ApplyResources(this, "$this");
			this.panelUserControl.ResumeLayout(false);
			this.tabControl.ResumeLayout(false);
			this.tabPageAppearance.ResumeLayout(false);
			this.tabPageAppearance.PerformLayout();
			this.panelShadeGroups.ResumeLayout(false);
			this.panelShadeGroups.PerformLayout();
			this.panelSmartResize.ResumeLayout(false);
			this.panelSmartResize.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion

		public ActionPadPanelPropertySheetCtrl() : base()
		{
			// InitializeComponent must run first, because the registrations below take the
			// controls it creates and would otherwise receive nulls.
			InitializeComponent();

			// Register the properties and labels
			// Properties of WrappedControl (ActionPadPanel)
			SetControlProperty(
				textBoxName,
				typeof(ActionPadPanelConnector).GetProperty("Name"));
			// Each property is looked up by name on the connector; a name that matches no public
			// connector property makes GetProperty return null.
			SetControlProperty(
				controlSize,
				typeof(ActionPadPanelConnector).GetProperty("Size"));
			SetControlProperty(
				controlAnchor,
				typeof(ActionPadPanelConnector).GetProperty("Anchor"));
            // The boolean is bound to the Enabled radio alone, and the handlers below keep the
            // Disabled radio opposite it.
            SetControlProperty(
                radioSmartResizeEnabled,
                typeof(ActionPadPanelConnector).GetProperty("SmartResize"));
		    SetControlProperty(
                radioShadeGroupsEnabled,
                typeof(ActionPadPanelConnector).GetProperty("ShadeGroups"));

			// Labels
			SetLabelControls(labelName, textBoxName);
			SetLabelControls(labelSize, controlSize);
			SetLabelControls(labelAnchor, controlAnchor);
		    SetLabelControls(labelSmartResize, panelSmartResize);
		    SetLabelControls(labelShadeGroups, panelShadeGroups);
        }

		// OVERRIDES -----------------------------------------------------------------

		protected override void OnLoad(System.EventArgs e)
		{
			base.OnLoad (e);
			// The texts that InitializeComponent applied from resources are already in place here
			// and serve as the defaults passed to GetText.
			Localize();		
		}


		private void Localize()
		{
			// Localization purpose:
			// this method assigns the default values to different ressource keys
			// that can be introduced afterwards in the language files
			labelAnchor.Text = TorvoZo.Resources.Localization.GetText(labelAnchor.Text, "ActionPadPanelPropertySheet_LabelAnchor_Text");
			labelName.Text = TorvoZo.Resources.Localization.GetText(labelName.Text, "ActionPadPanelPropertySheet_LabelName_Text");
			labelShadeGroups.Text = TorvoZo.Resources.Localization.GetText(labelShadeGroups.Text, "ActionPadPanelPropertySheet_LabelShadeGroups_Text");
			labelSize.Text = TorvoZo.Resources.Localization.GetText(labelSize.Text, "ActionPadPanelPropertySheet_LabelSize_Text");
			labelSmartResize.Text = TorvoZo.Resources.Localization.GetText(labelSmartResize.Text, "ActionPadPanelPropertySheet_LabelSmartResize_Text");
			radioShadeGroupsDisabled.Text = TorvoZo.Resources.Localization.GetText(radioShadeGroupsDisabled.Text, "ActionPadPanelPropertySheet_RadioShadeGroupsDisabled_Text");
			radioShadeGroupsEnabled.Text = TorvoZo.Resources.Localization.GetText(radioShadeGroupsEnabled.Text, "ActionPadPanelPropertySheet_RadioShadeGroupsEnabled_Text");
			radioSmartResizeDisabled.Text = TorvoZo.Resources.Localization.GetText(radioSmartResizeDisabled.Text, "ActionPadPanelPropertySheet_RadioSmartResizeDisabled_Text");
			radioSmartResizeEnabled.Text = TorvoZo.Resources.Localization.GetText(radioSmartResizeEnabled.Text, "ActionPadPanelPropertySheet_RadioSmartResizeEnabled_Text");
			tabPageAppearance.Text = TorvoZo.Resources.Localization.GetText(tabPageAppearance.Text, "ActionPadPanelPropertySheet_TabPageAppearance_Text");
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Detaches this sheet's handlers from the cloned WorkingObject, so the clone no
				// longer calls back into a disposed control.
				this.AddRemoveEventHandlers(true);
				if( components != null )
				{
					components.Dispose();
			    }
			}
			base.Dispose( disposing );
		}

		public override void SetFocusOnFirstProperty()
		{
			// The tab is selected first because a control on a hidden tab page can't take focus.
			tabControl.SelectedTab = tabPageAppearance;
			textBoxName.Focus();
		}

		protected override void BindProperties()
		{
			// Only the first bound object is edited, and it must be an ActionPadPanelConnector.
			// Edits go to a clone, so the bound connector's panel is left as it was. With nothing
			// bound, WorkingObject and the editors keep their previous state.
			if (boundObjects.Count > 0)
			{
				// Clone working object
				WorkingObject = (boundObjects[0] as ActionPadPanelConnector).Clone() as IStorableObject;

				// On the fly synchronization easier
				AddRemoveEventHandlers(false);

				// Update view
				WorkingObject_NameChanged(WorkingObject, System.EventArgs.Empty);
				// Calling the handlers directly copies each current value into its editor;
				// Location, Dock and TabIndex are carried by the clone but have no editor here.
				WorkingObject_SizeChanged(WorkingObject, System.EventArgs.Empty);
				WorkingObject_AnchorChanged(WorkingObject, System.EventArgs.Empty);
			    WorkingObject_SmartResizeChanged(WorkingObject, System.EventArgs.Empty);
			    WorkingObject_ShadeGroupsChanged(WorkingObject, System.EventArgs.Empty);
			}
		}

		private void AddRemoveEventHandlers(bool remove)
		{
			// Does nothing until a working object exists, so Dispose on a never-bound sheet only
			// skips this step.
			ActionPadPanelConnector wrappedPanel = WorkingObject as ActionPadPanelConnector;

			if (wrappedPanel != null)
			{
				if (remove)
				{
					wrappedPanel.NameChanged -= new System.EventHandler(this.WorkingObject_NameChanged);
					wrappedPanel.SizeChanged -= new System.EventHandler(this.WorkingObject_SizeChanged);
					wrappedPanel.AnchorChanged -= new System.EventHandler(this.WorkingObject_AnchorChanged);
				    wrappedPanel.SmartResizeChanged -= new System.EventHandler(this.WorkingObject_SmartResizeChanged);
				    wrappedPanel.ShadeGroupsChanged -= new System.EventHandler(this.WorkingObject_ShadeGroupsChanged);
                }
				else
				{
					wrappedPanel.NameChanged += new System.EventHandler(this.WorkingObject_NameChanged);
					wrappedPanel.SizeChanged += new System.EventHandler(this.WorkingObject_SizeChanged);
					wrappedPanel.AnchorChanged += new System.EventHandler(this.WorkingObject_AnchorChanged);
				    wrappedPanel.SmartResizeChanged += new System.EventHandler(this.WorkingObject_SmartResizeChanged);
				    wrappedPanel.ShadeGroupsChanged += new System.EventHandler(this.WorkingObject_ShadeGroupsChanged);
                }
			}
		}

		private void textBoxText_NameChanged(object sender, System.EventArgs e)
		{
			// Fires on every keystroke, so each character typed renames the clone at once. An echo
			// from WorkingObject_NameChanged setting this text carries the same name, which the
			// setter ignores.
			if (WorkingObject is ActionPadPanelConnector)
				(WorkingObject as ActionPadPanelConnector).Name = textBoxName.Text;
		}

		private void textBoxName_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Allows only letters, digits and backspace
			if (!char.IsLetterOrDigit(e.KeyChar))
			{
				// Marking a key handled stops the text box from inserting it: '_' or a space is
				// dropped, while 'é' passes because IsLetterOrDigit accepts Unicode letters.
				if (e.KeyChar == 8) e.Handled = false;
				else e.Handled = true;
			}
		}

		private void WorkingObject_NameChanged(object sender, System.EventArgs e)
		{
			if (WorkingObject is ActionPadPanelConnector)
				this.textBoxName.Text = (WorkingObject as ActionPadPanelConnector).Name;
		}

		private void controlSize_ValueChanged(object sender, System.EventArgs e)
		{
			// The clone raises SizeChanged, and WorkingObject_SizeChanged sets the same size back;
			// any resulting ValueChanged reaches the connector with an equal value and stops.
			if (WorkingObject is ActionPadPanelConnector)
				(WorkingObject as ActionPadPanelConnector).Size = controlSize.Value;
		}

		private void WorkingObject_SizeChanged(object sender, System.EventArgs e)
		{
			if (WorkingObject is ActionPadPanelConnector)
				controlSize.Value = (WorkingObject as ActionPadPanelConnector).Size;
		}

		private void controlAnchor_ValueChanged(object sender, System.EventArgs e)
		{
			if (WorkingObject is ActionPadPanelConnector)
				(WorkingObject as ActionPadPanelConnector).Anchor = controlAnchor.Value;
		}

		private void WorkingObject_AnchorChanged(object sender, System.EventArgs e)
		{
			if (WorkingObject is ActionPadPanelConnector)
				controlAnchor.Value = (WorkingObject as ActionPadPanelConnector).Anchor;
		}

	    private void WorkingObject_SmartResizeChanged(object sender, System.EventArgs e)
	    {
	        ActionPadPanelConnector panel = WorkingObject as ActionPadPanelConnector;
	        if (panel != null)
	        {
	            // Setting Enabled can trigger radioSmartResizeEnabled_CheckedChanged, which writes
	            // an unchanged value the connector ignores. Disabled is then set explicitly, so
	            // both radios are right even when Enabled did not change.
	            radioSmartResizeEnabled.Checked = panel.SmartResize;
	            radioSmartResizeDisabled.Checked = !radioSmartResizeEnabled.Checked;
	        }
	    }

	    private void WorkingObject_ShadeGroupsChanged(object sender, System.EventArgs e)
	    {
	        ActionPadPanelConnector panel = WorkingObject as ActionPadPanelConnector;
	        if (panel != null)
	        {
	            radioShadeGroupsEnabled.Checked = panel.ShadeGroups;
	            radioShadeGroupsDisabled.Checked = !radioShadeGroupsEnabled.Checked;
	        }
	    }

        private void labelSmartResize_LinkClicked(object sender, System.EventArgs e)
        {
            // The name "SmartResize" must match the connector's property, or GetProperty yields
            // null.
            SetWorkingObjectValue(
                typeof(ActionPadPanelConnector).GetProperty("SmartResize"),
                false);
        }

	    private void radioSmartResizeEnabled_CheckedChanged(object sender, System.EventArgs e)
	    {
	        // Only the Enabled radio has this handler. Clicking Disabled unchecks Enabled because
	        // both sit in the same panel, so this fires with Checked false and sets SmartResize to
	        // false.
	        ActionPadPanelConnector panel = WorkingObject as ActionPadPanelConnector;
	        if (panel != null)
	        {
	            panel.SmartResize = radioSmartResizeEnabled.Checked;
	            radioSmartResizeDisabled.Checked = !radioSmartResizeEnabled.Checked;
	        }
	    }

        private void labelShadeGroups_LinkClicked(object sender, System.EventArgs e)
        {
            SetWorkingObjectValue(
                typeof(ActionPadPanelConnector).GetProperty("ShadeGroups"),
                false);
        }

	    private void radioShadeGroupsEnabled_CheckedChanged(object sender, System.EventArgs e)
	    {
	        // As with SmartResize, clicking either radio flips Enabled, and its Checked value
	        // becomes ShadeGroups.
	        ActionPadPanelConnector panel = WorkingObject as ActionPadPanelConnector;
	        if (panel != null)
	        {
	            panel.ShadeGroups = radioShadeGroupsEnabled.Checked;
	            radioShadeGroupsDisabled.Checked = !radioShadeGroupsEnabled.Checked;
	        }
	    }
	}
}
