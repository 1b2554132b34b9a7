/*
 * Shows a choice list as a combo box driven by an ISimpleListControManager, placed either in a
 * plain panel or in a framed mandatory panel. Manager_PropertyChanged pulls manager state into the
 * control: which panel is used, the list items with an optional blank first entry, free-text mode
 * when a StringValueManager is present, the caption, the selection and the sizes. User edits flow
 * back through comboBox_changed, which writes a ListItem, typed text or null into Manager.Value;
 * the _managerRefreshing flag blocks that write-back while the handler itself is changing the
 * combo. Focus helpers select the text on entry and on the first click, and Dispose detaches the
 * manager and touch-screen support.
 */
using System;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;

namespace Torvozo.PresentationLayer
{
    /// <summary>
    /// Control for a simple list
    /// </summary>
    public class ControlListSimple : ControlBaseCapture
    {
        /// <summary>
        /// Set for the whole of Manager_PropertyChanged, so the combo events it triggers by
        /// changing items, text or selection are not written back into the manager.
        /// </summary>
        private bool _managerRefreshing;
        private ISimpleListControManager _manager;
        /// <summary>
        /// Maps each ListItem Id to its item, so a value given either as an Id string or as a
        /// ListItem can find its matching combo entry.
        /// </summary>
        private Dictionary<string, ListItem> _currentListItems = new Dictionary<string, ListItem>();
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelCapture;
        private MandatoryPanel panelMandatory;
        private System.Windows.Forms.ComboBox comboBox;
        private System.Windows.Forms.Panel panelUsual;

        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        public ControlListSimple() : this(null)
        {
        }

        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        /// <param name="manager">Manager</param>
        public ControlListSimple(ISimpleListControManager manager) : base(manager)
        {
            //>> Designer support

            InitializeComponent();

            // Re-applies layout values after InitializeComponent while layout is suspended, and
            // overrides some of them: panel widths become 146 instead of 30, the control's maximum
            // height becomes 21 instead of 25, and its size becomes 180 by 25.
            this.panelCapture.SuspendLayout();
            this.panelMandatory.SuspendLayout();
            this.SuspendLayout();

            // panelCapture 
            this.panelCapture.AutoSize = true;
            this.panelCapture.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelCapture.Location = new System.Drawing.Point(0, 0);
            this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
            this.panelCapture.MaximumSize = new System.Drawing.Size(0, 25);
            this.panelCapture.MinimumSize = new System.Drawing.Size(19, 25);
            this.panelCapture.Size = new System.Drawing.Size(146, 25);
            this.panelCapture.TabIndex = 2;
            // panelUsual
            this.panelUsual.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelUsual.Location = new System.Drawing.Point(0, 25);
            this.panelUsual.Margin = new System.Windows.Forms.Padding(0);
            this.panelUsual.MaximumSize = new System.Drawing.Size(0, 21);
            this.panelUsual.MinimumSize = new System.Drawing.Size(19, 21);
            this.panelUsual.Size = new System.Drawing.Size(146, 21);
            this.panelUsual.TabIndex = 0;
            // panelMandatory
            this.panelMandatory.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelMandatory.Location = new System.Drawing.Point(0, 0);
            this.panelMandatory.Margin = new System.Windows.Forms.Padding(0);
            this.panelMandatory.MaximumSize = new System.Drawing.Size(0, 25);
            this.panelMandatory.MinimumSize = new System.Drawing.Size(19, 25);
            this.panelMandatory.Padding = new System.Windows.Forms.Padding(2);
            this.panelMandatory.Size = new System.Drawing.Size(146, 25);
            this.panelMandatory.TabIndex = 1;
            // comboBox
            this.comboBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox.Location = new System.Drawing.Point(2, 2);
            this.comboBox.Margin = new System.Windows.Forms.Padding(0);
            this.comboBox.SelectedValue = null;
            this.comboBox.Size = new System.Drawing.Size(142, 21);
            this.comboBox.TabIndex = 0;
            // ControlListSimple
            this.MaximumSize = new System.Drawing.Size(0, 21);
            this.MinimumSize = new System.Drawing.Size(64, 21);
            this.Size = new System.Drawing.Size(180, 25);

            this.SpecificCaptureControl = this.panelCapture;

            this.panelCapture.ResumeLayout(false);
            this.panelMandatory.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
            //<< Designer support

            Manager = manager;
        }

        /// <summary>
        /// Manager
        /// </summary>
        public ISimpleListControManager Manager
        {
            get
            {
                return this._manager;
            }
            set
            {
                // The getter still returns the previous manager, so its handlers are removed
                // before the field is replaced.
                if (Manager != null)
                {
                    Manager.ValueCheckedFailed -= this.Manager_ValueCheckedFailed;
                    Manager.PropertyChanged -= this.Manager_PropertyChanged;
                }

                this._manager = value;
                base.Manager = this._manager;

                if (Manager != null)
                {
                    Manager.ValueCheckedFailed += this.Manager_ValueCheckedFailed;
                    Manager.PropertyChanged += this.Manager_PropertyChanged;
                    // Replaying "AllProperties" runs every branch of the handler, so the control
                    // matches the new manager at once.
                    this.Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        private void Manager_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            this._managerRefreshing = true;

            // A non-null string value manager switches the control to free-text entry: the combo
            // becomes editable and values not found in the list are kept as text.
            IStringControlManager baseValueManager = Manager.StringValueManager;

            if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
            {
                // A read-only manager disables the whole control, combo included.
                this.Enabled = Manager.AllowUpdate;
            }

            ListItem[] list = Manager.List;
            // Mandatory framing applies only when the manager asks for it and the list is null or
            // empty or free text is allowed. For example, a flagged manager with three items and
            // no string manager still shows the plain panel.
            bool displayAsMandatory = Manager.DisplayAsMandatory && ((list == null) || (list.Length == 0) || (baseValueManager != null));

            if (e.PropertyName == "DisplayAsMandatory" || e.PropertyName == "AllProperties")
            {
                // The combo is moved between panels, not copied. It sits at (2, 2) inside the
                // mandatory panel's 2-pixel padding, or at (0, 0) in the plain panel; the Contains
                // checks keep it from being removed from a panel that does not hold it or added
                // twice.
                if (displayAsMandatory)
                {
                    this.comboBox.Location = new System.Drawing.Point(2, 2);
                    if (this.panelUsual.Contains(this.comboBox))
                    {
                        this.panelUsual.Controls.Remove(this.comboBox);
                    }
                    if (!this.panelMandatory.Contains(this.comboBox))
                    {
                        this.panelMandatory.Controls.Add(this.comboBox);
                    }
                }
                else
                {
                    this.comboBox.Location = new System.Drawing.Point(0, 0);
                    if (this.panelMandatory.Contains(this.comboBox))
                    {
                        this.panelMandatory.Controls.Remove(this.comboBox);
                    }
                    if (!this.panelUsual.Contains(this.comboBox))
                    {
                        this.panelUsual.Controls.Add(this.comboBox);
                    }
                }

                // Display panel
                this.panelMandatory.Visible = displayAsMandatory;
                this.panelUsual.Visible = !displayAsMandatory;
            }

            if (e.PropertyName == "List" || e.PropertyName == "WithNullObject" || e.PropertyName == "AllProperties")
            {
                // The lookup map and the combo items are rebuilt from scratch, so the map never
                // keeps items from an earlier list.
                _currentListItems.Clear();
                comboBox.Items.Clear();
                if ((list != null) && (list.Length > 0))
                {
                    foreach (ListItem item in list)
                    {
                        // Dictionary keys can't be null, so each item needs an Id. A repeated Id
                        // keeps the last item in the map, although the combo still lists every
                        // item.
                        _currentListItems[item.Id] = item;
                    }
                    comboBox.Items.AddRange(list);
                }
                if (Manager.WithNullObject)
                {
                    // The blank entry is an empty string, not a ListItem, inserted at index 0
                    // ahead of the list; choosing it lets comboBox_changed clear the value.
                    comboBox.Items.Insert(0, string.Empty);
                }
            }

            if (e.PropertyName == "StringValueManager" || e.PropertyName == "AllProperties")
            {
                if (baseValueManager == null)
                {
                    // Without a string manager the list is pick-only, and a MaxLength of 0 sets no
                    // text limit.
                    this.comboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                    this.comboBox.MaxLength = 0;
                }
                else
                {
                    this.comboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown;
                    // Free text takes its limit from the string manager only when that limit is
                    // positive; zero or less leaves the text unlimited.
                    if (baseValueManager.MaxLength > 0)
                    {
                        this.comboBox.MaxLength = baseValueManager.MaxLength;
                    }
                    else
                    {
                        this.comboBox.MaxLength = 0;
                    }
                }
            }

            if (e.PropertyName == "Text" || e.PropertyName == "AllProperties")
            {
                string displayText = Manager.Text;
                if (!string.IsNullOrEmpty(displayText))
                {
                    baseLabelText.Text = displayText + LocalizedText.Colon;
                }
                else
                {
                    baseLabelText.Text = string.Empty;
                }
            }

            if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
            {
                object value = Manager.Value;

                string id = null;

                // The value may be a ListItem or its Id string; any other type is treated as no
                // value.
                if (value is ListItem)
                {
                    id = ((ListItem)value).Id;
                }
                else if (value is string)
                {
                    id = (string)value;
                }
                else
                {
                    id = null;
                }

                // Selection is chosen in this order: a known Id selects its item; an unknown Id is
                // shown as text, but only in free-text mode; no value without a blank entry
                // selects the first item; otherwise nothing is selected. For example, value "B"
                // with items A and B selects B, while value "Z" in a pick-only list clears the
                // selection.
                if (!string.IsNullOrEmpty(id) && this._currentListItems.ContainsKey(id))
                {
                    comboBox.SelectedItem = this._currentListItems[id];
                }
                else if (!string.IsNullOrEmpty(id) && (baseValueManager != null))
                {
                    comboBox.Text = id;
                }
                else if (string.IsNullOrEmpty(id) && (!Manager.WithNullObject) && (Manager.List != null) && (Manager.List.Length > 0))
                {
                    // Items[0] is the first list item here, because the blank entry is absent when
                    // WithNullObject is false.
                    comboBox.SelectedItem = comboBox.Items[0];
                }
                else
                {
                    comboBox.SelectedItem = null;
                }
            }

            if (e.PropertyName == "AllProperties" || e.PropertyName == "DisplayAsMandatory")
            {
                // The capture panel adopts the limits of the visible panel, 25 high when mandatory
                // and 21 when plain. The control's own height limits and size then follow the
                // panel's height while keeping their widths.
                if (displayAsMandatory)
                {
                    this.panelCapture.MaximumSize = this.panelMandatory.MaximumSize;
                    this.panelCapture.MinimumSize = this.panelMandatory.MinimumSize;
                }
                else
                {
                    this.panelCapture.MaximumSize = this.panelUsual.MaximumSize;
                    this.panelCapture.MinimumSize = this.panelUsual.MinimumSize;
                }

                this.panelCapture.Size = this.panelCapture.MinimumSize;

                this.MaximumSize = new Size(this.MaximumSize.Width, this.panelCapture.Height);
                this.MinimumSize = new Size(this.MinimumSize.Width, this.panelCapture.Height);
                this.Size = new Size(this.Size.Width, this.panelCapture.Height);
            }

            // Cleared so that user changes in the combo reach the manager again.
            this._managerRefreshing = false;
        }

        private void Manager_ValueCheckedFailed(object sender, ValueCheckedFailedEventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // Selecting the text lets the user retype the rejected value straight away.
            SelectText();
        }

        /// <summary>
        /// Raises the Enter event
        /// </summary>
        /// <param name="e">Event Args</param>
        protected override void OnEnter(EventArgs e)
        {
            // The text is selected on entry, and then _firstEnter is re-armed so the first click
            // inside the combo selects it again; later clicks leave the caret where the user
            // placed it.
            base.OnEnter(e);
            this.SelectText();
            this._firstEnter = true;
        }

        private bool _firstEnter = true;
        private void ControlValueClick(object sender, EventArgs e)
        {
            if (_firstEnter)
            {
                this.SelectText();
                _firstEnter = false;
            }
        }

        private void ControlValueLeave(object sender, EventArgs e)
        {
            this._firstEnter = true;
        }

        private void SelectText()
        {
            if (Manager == null)
            {
                return;
            }
            // In free-text mode with no item selected, the typed text is highlighted in full;
            // otherwise the combo is simply activated.
            if ((Manager.StringValueManager != null) && (comboBox.SelectedItem == null))
            {
                comboBox.SelectionStart = 0;
                comboBox.SelectionLength = comboBox.Text.Length;
                comboBox.Focus();
            }
            else
            {
                comboBox.Select();
                comboBox.Focus();
            }
            _firstEnter = false;
        }

        private void comboBox_changed(object sender, EventArgs e)
        {
            if ((Manager == null) || (_managerRefreshing))
            {
                return;
            }

            // Write-back follows this order: a selected ListItem wins, then non-empty typed text
            // when free text is allowed, and otherwise the value is cleared. For example, picking
            // the blank entry yields empty text and sets Value to null.
            if (comboBox.SelectedItem is ListItem)
            {
                Manager.Value = comboBox.SelectedItem;
                return;
            }

            if (!string.IsNullOrEmpty(comboBox.Text) && (Manager.StringValueManager != null))
            {
                Manager.Value = comboBox.Text;
                return;
            }

            // The null check avoids assigning null again when the value is already cleared.
            if (Manager.Value != null)
            {
                Manager.Value = null;
            }

        }

        private void ControlMandatory_Layout(object sender, LayoutEventArgs e)
        {
            // Layout and resize of the mandatory panel both hand the panel to the same
            // PresentationLayerHelper update.
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        private void ControlMandatory_Resize(object sender, EventArgs e)
        {
            PresentationLayerHelper.UpdateMandatoryPanelOnResize((Control)sender);
        }

        private void ControlListSimple_EnabledChanged(object sender, EventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // Re-running the DisplayAsMandatory branch refreshes panel placement and sizes after
            // the enabled state changes.
            this.Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("DisplayAsMandatory"));
        }

        private void ControlListSimple_Load(object sender, EventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // Touch-screen support is attached or removed once, when the control loads, according
            // to the manager's flag.
            if (Manager.UseTouchScreenExtension)
            {
                TouchScreenExtension.Add(this.comboBox);
            }
            else
            {
                TouchScreenExtension.Remove(this.comboBox);
            }
        }

        /// <summary>
        /// Raises the Paint event
        /// </summary>
        /// <param name="e">Paint Event Args</param>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // An editable combo that has lost focus can keep its text highlighted; clearing the
            // selection length on paint removes that highlight.
            if (!this.comboBox.Focused && (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.DropDown) && (this.comboBox.SelectionLength > 0))
            {
                this.comboBox.SelectionLength = 0;
            }
        }

        /// <summary>
        /// Release object
        /// </summary>
        /// <param name="disposing">Disposing</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The combo is detached from touch-screen support before disposal; clearing
                // Manager afterwards removes the event handlers from the manager.
                TouchScreenExtension.Remove(this.comboBox);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
            Manager = null;
        }

        private void InitializeComponent()
        {
            this.panelCapture = new System.Windows.Forms.Panel();
            this.panelUsual = new System.Windows.Forms.Panel();
            this.panelMandatory = new MandatoryPanel();
            this.comboBox = new System.Windows.Forms.ComboBox();
            this.panelCapture.SuspendLayout();
            this.panelMandatory.SuspendLayout();
            this.SuspendLayout();
            // panelCapture
            this.panelCapture.Controls.Add(this.panelUsual);
            this.panelCapture.Controls.Add(this.panelMandatory);
            this.panelCapture.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelCapture.Location = new System.Drawing.Point(0, 0);
            this.panelCapture.Margin = new System.Windows.Forms.Padding(0);
            this.panelCapture.MaximumSize = new System.Drawing.Size(0, 25);
            this.panelCapture.MinimumSize = new System.Drawing.Size(19, 25);
            this.panelCapture.Name = "panelCapture";
            this.panelCapture.Size = new System.Drawing.Size(30, 25);
            this.panelCapture.TabIndex = 2;
            // panelUsual
            this.panelUsual.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelUsual.Location = new System.Drawing.Point(0, 25);
            this.panelUsual.Margin = new System.Windows.Forms.Padding(0);
            this.panelUsual.MaximumSize = new System.Drawing.Size(0, 21);
            this.panelUsual.MinimumSize = new System.Drawing.Size(19, 21);
            this.panelUsual.Name = "panelUsual";
            this.panelUsual.Size = new System.Drawing.Size(30, 21);
            this.panelUsual.TabIndex = 0;
            // panelMandatory
            this.panelMandatory.Controls.Add(this.comboBox);
            this.panelMandatory.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelMandatory.Location = new System.Drawing.Point(0, 0);
            this.panelMandatory.Margin = new System.Windows.Forms.Padding(0);
            this.panelMandatory.MaximumSize = new System.Drawing.Size(0, 25);
            this.panelMandatory.MinimumSize = new System.Drawing.Size(19, 25);
            this.panelMandatory.Name = "panelMandatory";
            this.panelMandatory.Padding = new System.Windows.Forms.Padding(2);
            this.panelMandatory.Size = new System.Drawing.Size(30, 25);
            this.panelMandatory.TabIndex = 1;
            this.panelMandatory.Layout += new System.Windows.Forms.LayoutEventHandler(this.ControlMandatory_Layout);
            this.panelMandatory.Resize += new System.EventHandler(this.ControlMandatory_Resize);
            // comboBox
            this.comboBox.Dock = System.Windows.Forms.DockStyle.Top;
            this.comboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.comboBox.Location = new System.Drawing.Point(2, 2);
            this.comboBox.Margin = new System.Windows.Forms.Padding(0);
            this.comboBox.Name = "comboBox";
            this.comboBox.Size = new System.Drawing.Size(26, 21);
            this.comboBox.TabIndex = 0;
            this.comboBox.SelectedValueChanged += new System.EventHandler(this.comboBox_changed);
            this.comboBox.TextChanged += new System.EventHandler(this.comboBox_changed);
            this.comboBox.Click += new System.EventHandler(this.ControlValueClick);
            this.comboBox.Leave += new System.EventHandler(this.ControlValueLeave);
            // ControlListSimple
            this.MaximumSize = new System.Drawing.Size(0, 25);
            this.MinimumSize = new System.Drawing.Size(64, 21);
            this.Name = "ControlListSimple";
            this.Size = new System.Drawing.Size(64, 25);
            this.SpecificCaptureControl = this.panelCapture;
            this.Load += new System.EventHandler(this.ControlListSimple_Load);
            this.EnabledChanged += new System.EventHandler(this.ControlListSimple_EnabledChanged);
            this.panelCapture.ResumeLayout(false);
            this.panelMandatory.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
