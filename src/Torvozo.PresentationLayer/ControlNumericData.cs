/*
 * Keeps a NumericBox, with its name label, percent sign and formatted-value label, in step with an
 * INumericDataControlManager. Assigning Manager subscribes to the manager's PropertyChanged event
 * and replays every section of Manager_PropertyChanged once through the "AllProperties" name;
 * later events run only the section for the named property. User edits flow back through
 * numericBox_ValueChanged into Manager.Value, and UpdateNumericBoxFromManager pushes the manager's
 * value into the box. OnEnter, ControlValueClick and ControlValueLeave share the _firstEnter flag,
 * and OnVisibleChanged attaches a parent-form Activated handler that shows the touch keyboard.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

#pragma warning disable 1591

namespace Torvozo.PresentationLayer
{
    #region public class ControlNumericData : UserControl
    /// <summary>
    /// Control to capture numeric data.
    /// </summary>
    public class ControlNumericData : UserControl
    {
        //fields (members need by object)
        private INumericDataControlManager _manager;
        /// <summary>
        /// Form whose Activated event currently has ParentForm_Activated attached, kept so the
        /// handler can be detached from the same form later.
        /// </summary>
        private Form _parentForm;
        /// <summary>
        /// True until the first click after the control is entered, so that click selects the whole
        /// value again instead of only placing the caret.
        /// </summary>
        private bool _firstEnter = true;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.Label labelPercentage;
        /// <summary>
        /// The only input of the control; its Value is a double while the manager works with
        /// decimal, so every exchange between them converts.
        /// </summary>
        private TorvoZo.Windows.Forms.NumericBox numericBox;
        private System.Windows.Forms.Panel panelLabelName;
        private System.Windows.Forms.Label labelName;
        private System.Windows.Forms.Label labelFormatedValue;
        private System.Windows.Forms.Panel panelValue;
        private System.Windows.Forms.Panel panelFormatedValue;
        private System.Windows.Forms.Panel panelPercentage;
        private System.Windows.Forms.Panel panelCapturedValue;

        #region public ControlNumericData()
        /// <summary>
        /// Initializes a new instance of the <see cref="ControlNumericData"/> class.
        /// </summary>
        public ControlNumericData()
            : this(null)
        {
        }//ControlNumericData()
        #endregion //public ControlNumericData()

        #region public ControlNumericData(INumericDataControlManager manager)
        /// <summary>
        /// Initializes a new instance of the <see cref="ControlNumericData"/> class.
        /// </summary>
        /// <param name="manager">Name of the manager.</param>
        public ControlNumericData(INumericDataControlManager manager)
            : base()
        {
            // Child controls must exist before Manager is assigned, because the setter immediately
            // replays all properties into them.
            this.InitializeComponent();
            Manager = manager;
        }//ControlNumericData(INumericDataControlManager)
        #endregion //public ControlNumericData(INumericDataControlManager manager)

        #region public INumericDataControlManager Manager
        /// <summary>
        /// Gets or sets the manager.
        /// </summary>
        /// <value>The manager.</value>
        public INumericDataControlManager Manager
        {
            //***get
            get
            {
                return _manager;
            }//Manager.get

            //***set
            set
            {
                // The old manager is unsubscribed first so that swapping managers never leaves two
                // subscriptions feeding this control.
                if (Manager != null)//***if
                {
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }//Manager!=null
                _manager = value;
                if (Manager != null)//***if
                {
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    // The "AllProperties" name matches every section of the handler, so the new
                    // manager's whole state is applied at once.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }//Manager.set
        }//Manager
        #endregion //public INumericDataControlManager Manager

        #region private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        /// <summary>
        /// Handles the PropertyChanged event of the Manager control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.ComponentModel.PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // The handler is also called directly, not only as an event handler, so it must cope
            // with having no manager.
            if (Manager == null)
            {
                return;
            }
            #region decimalAllowed
            if (e.PropertyName == "DecimalAllowed" || e.PropertyName == "AllProperties")
            {
                numericBox.AllowDecimalSeparator = Manager.DecimalAllowed;
            }
            #endregion
            #region maxValue
            if (e.PropertyName == "MaxValue" || e.PropertyName == "AllProperties")
            {
                decimal maxValue = Manager.MaxValue;
                decimal currentValue = 0;

                // Clamping happens only when the bounds are ordered and the current value parses
                // as a decimal; with MinValue 0, MaxValue 100 and Value 150, Value becomes 100,
                // while inverted bounds such as 10 and 5 leave the value alone.
                if ((Manager.MinValue <= maxValue)
                    && (Manager.Value != null)
                    && (decimal.TryParse(Manager.Value.ToString(), out currentValue))
                    && (currentValue > maxValue))
                {
                    Manager.Value = maxValue;
                }
            }
            #endregion

            #region minValue
            if (e.PropertyName == "MinValue" || e.PropertyName == "AllProperties")
            {
                decimal minValue = Manager.MinValue;
                decimal currentValue = 0;//Parse

                // Same check mirrored for the lower bound: with MinValue 0, MaxValue 100 and Value
                // -3, Value becomes 0.
                if ((Manager.MaxValue >= minValue)
                    && (Manager.Value != null)
                    && (decimal.TryParse(Manager.Value.ToString(), out currentValue))
                    && (currentValue < minValue))
                {
                    Manager.Value = minValue;
                }

                // A minus sign can be typed only when the range reaches below zero; MinValue 0
                // blocks it, MinValue -1 allows it.
                numericBox.AllowNegativeSign = minValue < 0;
            }
            #endregion

            #region valueModified
            if (e.PropertyName == "Modified" || e.PropertyName == "AllProperties")
            {
                // Raises this control's Click event so listeners learn that the modified state
                // changed.
                this.OnClick(EventArgs.Empty);
            }
            #endregion

            #region name
            if (e.PropertyName == "Name" || e.PropertyName == "AllProperties")
            {
                string tempName = Manager.Name;
                if (!string.IsNullOrEmpty(tempName))
                {
                    // The name is shown followed by the localized colon text; an empty or null
                    // name hides the whole top panel instead.
                    labelName.Text = tempName + LocalizedText.Colon;
                    panelLabelName.Visible = true;
                }
                else
                {
                    // With the top-docked name panel hidden, the fill-docked value panel takes the
                    // freed height.
                    panelLabelName.Visible = false;
                }
            }
            #endregion

            #region percentage
            if (e.PropertyName == "PercentageAllowed" || e.PropertyName == "AllProperties")
            {
                // Only the visibility of the percent sign changes; the numeric value itself is not
                // scaled.
                if (Manager.PercentageAllowed)
                {
                    panelPercentage.Visible = true;
                }
                else
                {
                    panelPercentage.Visible = false;
                }
            }
            #endregion

            #region formattedValue
            if (e.PropertyName == "FormatedValue" || e.PropertyName == "AllProperties")
            {
                string tempFormattedValue = Manager.FormatedValue;
                // The label text is updated even when empty, so an old formatted value never
                // lingers behind a hidden panel.
                this.labelFormatedValue.Text = tempFormattedValue;
                if (!string.IsNullOrEmpty(tempFormattedValue))
                {
                    panelFormatedValue.Visible = true;
                }
                else
                {
                    panelFormatedValue.Visible = false;
                }
            }

            #endregion

            #region useTouchScreenExtension
            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                if (Manager.UseTouchScreenExtension)
                {
                    // Registers the box with the touch keyboard; Dispose removes it again.
                    TouchScreenExtension.Add(numericBox);
                }
                else
                {
                    TouchScreenExtension.Remove(numericBox);
                }
            }
            #endregion

            #region value
            if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
            {
                object temp = Manager.Value;
                // Only a boxed decimal refreshes the box here; a value of any other type leaves
                // the box as it is.
                if (temp != null && temp is decimal)
                {
                    UpdateNumericBoxFromManager();
                }
            }
            #endregion
        }//Manager_PropertyChanged()
        #endregion //private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)

        #region private void UpdateNumericBoxFromManager()
        /// <summary>
        /// Updates the the numericBox from the Manager.
        /// </summary>
        private void UpdateNumericBoxFromManager()
        {
            // Starts from the box's own value, which is kept when the manager's value cannot be
            // converted.
            double percentage = numericBox.Value;
            try
            {
                // The unboxing cast succeeds only for a boxed decimal; a null or any other type
                // throws and falls into the catch.
                percentage = decimal.ToDouble((decimal)Manager.Value);
            }
            catch
            {
                // Fallback: the value's text is parsed as a double, so a string "12.5" gives 12.5
                // under a culture that uses '.' as the decimal separator.
                if (Manager.Value == null || !double.TryParse(Manager.Value.ToString(), out percentage))
                {
                    percentage = numericBox.Value;
                }
            }
            // Writing only on a difference keeps a same-value refresh from setting the box again.
            if (numericBox.Value != percentage)
            {
                numericBox.Value = percentage;
            }
        }//UpdateNumericBoxFromManager
        #endregion

        #region protected override void OnVisibleChanged(EventArgs e)
        /// <summary>
        /// Handles the change of visible event setting or unsetting parent form Activated event handle.
        /// </summary>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);

            // Attach the handler only while both this control and its form are visible, and detach
            // it in every other case.
            if (this.ParentForm != null)
            {
                _parentForm = this.ParentForm;
                if (this.Visible && _parentForm.Visible)
                {
                    _parentForm.Activated += ParentForm_Activated;
                }
                else
                {
                    _parentForm.Activated -= ParentForm_Activated;
                }
            }
            else if (_parentForm != null)
            {
                // The control has left its form, so the handler is detached from the form
                // remembered earlier.
                _parentForm.Activated -= ParentForm_Activated;
                _parentForm = null;
            }
        }//OnVisibleChanged(EventArgs)
        #endregion OnVisibleChanged

        #region private void ParentForm_Activated(object sender, EventArgs e)
        /// <summary>
        /// Handles the event activated event of the parent form, to give initial focus to the text box when parente form is shown.
        /// </summary>
        private void ParentForm_Activated(object sender, EventArgs e)
        {
            // Return if there is no active parent form or if there is any text box manager implementation or if this control
            // is not the active control in the parent form
            if (_parentForm != null && Manager != null && Manager.UseTouchScreenExtension && 
                _parentForm.ActiveControl == this && this.numericBox.Focused)
            {
                // Ensure keyboard is shown on initial focus 
                TouchScreenExtension.ShowTouchScreenExtension(numericBox);
            }
        }//ParentForm_Activated(object, EventArgs)
        #endregion

        #region protected override void OnEnter(EventArgs e)
        /// <summary>
        /// OnEnter (overrided)
        /// Selects de value text and focus into it.
        /// </summary>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);
            SelectText();
            // SelectText clears the flag, so it is set again here so that the first click after
            // entering still reselects the text in ControlValueClick.
            _firstEnter = true;
        }//OnEnter(EventArgs e)
        #endregion

        #region private void ControlValueClick(object sender, EventArgs e)
        /// <summary>
        /// Sets initial focus on the first enter to the control text box.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ControlValueClick(object sender, EventArgs e)
        {
            // The first click after entering selects the text again, since the click's caret drops
            // the selection OnEnter made; later clicks in the same visit place the caret.
            if (_firstEnter)
            {
                SelectText();
                _firstEnter = false;
            }
        }//ControlValueClick(object,EventArgs)
        #endregion

        #region private void ControlValueLeave(object sender, EventArgs e)
        /// <summary>
        /// Handles the Leave event of the ControlValue control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void ControlValueLeave(object sender, EventArgs e)
        {
            _firstEnter = true;
        }//ControlValueLeave(object,EventArgs)
        #endregion

        #region private void SelectText()
        /// <summary>
        /// Selects the content of the numeric box.
        /// </summary>
        private void SelectText()
        {
            // Selects the whole text, for example start 0 and length 4 for "1234", so typing
            // replaces the old value.
            this.numericBox.Select();
            this.numericBox.SelectionStart = 0;
            this.numericBox.SelectionLength = this.numericBox.Text.Length;
            this.numericBox.Focus();
            // Callers that need the flag set afterwards must set it after this call, as OnEnter
            // does.
            _firstEnter = false;
        }//SelectText()
        #endregion

        private void numericBox_ValueChanged(object sender, EventArgs e)
        {
            if (Manager == null)
            {
                return;
            }
            // The double-to-decimal constructor throws OverflowException for NaN, infinity or
            // values beyond the decimal range; the box is then reset as above MaxValue.
            decimal value;
            try
            {
                // The decimal constructor from a double is where values outside the decimal range
                // are caught.
                value = new decimal(this.numericBox.Value);
            }
            catch (OverflowException)
            {
                UpdateNumericBoxFromManager();
                return;
            }
            // An entry above MaxValue is undone by restoring the box from the manager's current
            // value: with MaxValue 100, typing 150 brings back the last accepted value.
            if (value > Manager.MaxValue)
            {
                UpdateNumericBoxFromManager();
            }
            else
            {
                Manager.Value = value;
            }
            // Reached both when the value was accepted and when it was undone above MaxValue.
            Manager.Modified = true;
            // Just to mantain code compatible with the controls above
            this.OnClick(EventArgs.Empty);
        }

        #region protected override void Dispose(bool disposing)
        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="ControlNumericData"/> and 
        /// optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Dispose here your managed resources
                TouchScreenExtension.Remove(numericBox);
                // Detaches from the remembered form so that form keeps no reference to this
                // disposed control.
                if (_parentForm != null)
                {
                    _parentForm.Activated -= ParentForm_Activated;
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
            // Clearing Manager after base disposal goes through the setter, which unsubscribes
            // from the manager, and a null value skips the property replay.
            Manager = null;
        }//Dispose(bool)
        #endregion

        #region private void InitializeComponent()
        /// <summary>
        /// Required method for Designer support - do not modify the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panelMain = new System.Windows.Forms.Panel();
            this.panelValue = new System.Windows.Forms.Panel();
            this.panelCapturedValue = new System.Windows.Forms.Panel();
            this.numericBox = new TorvoZo.Windows.Forms.NumericBox();
            this.panelPercentage = new System.Windows.Forms.Panel();
            this.labelPercentage = new System.Windows.Forms.Label();
            this.panelFormatedValue = new System.Windows.Forms.Panel();
            this.labelFormatedValue = new System.Windows.Forms.Label();
            this.panelLabelName = new System.Windows.Forms.Panel();
            this.labelName = new System.Windows.Forms.Label();
            this.panelMain.SuspendLayout();
            this.panelValue.SuspendLayout();
            this.panelCapturedValue.SuspendLayout();
            this.panelPercentage.SuspendLayout();
            this.panelFormatedValue.SuspendLayout();
            this.panelLabelName.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelMain
            // 
            this.panelMain.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelMain.Controls.Add(this.panelValue);
            this.panelMain.Controls.Add(this.panelLabelName);
            this.panelMain.Location = new System.Drawing.Point(3, 3);
            this.panelMain.Name = "panelMain";
            this.panelMain.Size = new System.Drawing.Size(429, 46);
            this.panelMain.TabIndex = 8;
            // 
            // panelValue
            // 
            this.panelValue.Controls.Add(this.panelCapturedValue);
            this.panelValue.Controls.Add(this.panelPercentage);
            this.panelValue.Controls.Add(this.panelFormatedValue);
            this.panelValue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelValue.Location = new System.Drawing.Point(0, 26);
            this.panelValue.Name = "panelValue";
            this.panelValue.Size = new System.Drawing.Size(429, 20);
            this.panelValue.TabIndex = 12;
            // 
            // panelCapturedValue
            // 
            this.panelCapturedValue.Controls.Add(this.numericBox);
            this.panelCapturedValue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelCapturedValue.Location = new System.Drawing.Point(0, 0);
            this.panelCapturedValue.Name = "panelCapturedValue";
            this.panelCapturedValue.Size = new System.Drawing.Size(288, 20);
            this.panelCapturedValue.TabIndex = 0;
            // 
            // numericBox
            // 
            this.numericBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.numericBox.HideSelection = false;
            this.numericBox.Location = new System.Drawing.Point(0, 0);
            this.numericBox.Name = "numericBox";
            this.numericBox.Size = new System.Drawing.Size(288, 20);
            this.numericBox.TabIndex = 0;
            this.numericBox.Text = "0";
            this.numericBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericBox.Value = 0D;
            this.numericBox.ValueChanged += new System.EventHandler(this.numericBox_ValueChanged);
            this.numericBox.Click += new System.EventHandler(this.ControlValueClick);
            this.numericBox.Leave += new System.EventHandler(this.ControlValueLeave);
            // 
            // panelPercentage
            // 
            this.panelPercentage.BackColor = System.Drawing.SystemColors.Control;
            this.panelPercentage.Controls.Add(this.labelPercentage);
            this.panelPercentage.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelPercentage.Location = new System.Drawing.Point(288, 0);
            this.panelPercentage.Name = "panelPercentage";
            this.panelPercentage.Size = new System.Drawing.Size(21, 20);
            this.panelPercentage.TabIndex = 1;
            // 
            // labelPercentage
            // 
            this.labelPercentage.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPercentage.Location = new System.Drawing.Point(0, -1);
            this.labelPercentage.Name = "labelPercentage";
            this.labelPercentage.Size = new System.Drawing.Size(21, 21);
            this.labelPercentage.TabIndex = 0;
            this.labelPercentage.Text = "%";
            this.labelPercentage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // panelFormatedValue
            // 
            this.panelFormatedValue.Controls.Add(this.labelFormatedValue);
            this.panelFormatedValue.Dock = System.Windows.Forms.DockStyle.Right;
            this.panelFormatedValue.Location = new System.Drawing.Point(309, 0);
            this.panelFormatedValue.Name = "panelFormatedValue";
            this.panelFormatedValue.Size = new System.Drawing.Size(120, 20);
            this.panelFormatedValue.TabIndex = 2;
            // 
            // labelFormatedValue
            // 
            this.labelFormatedValue.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.labelFormatedValue.AutoSize = true;
            this.labelFormatedValue.Location = new System.Drawing.Point(3, 3);
            this.labelFormatedValue.Name = "labelFormatedValue";
            this.labelFormatedValue.Size = new System.Drawing.Size(49, 13);
            this.labelFormatedValue.TabIndex = 0;
            this.labelFormatedValue.Text = "-> 0,00 €";
            // 
            // panelLabelName
            // 
            this.panelLabelName.Controls.Add(this.labelName);
            this.panelLabelName.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelLabelName.Location = new System.Drawing.Point(0, 0);
            this.panelLabelName.Name = "panelLabelName";
            this.panelLabelName.Size = new System.Drawing.Size(429, 26);
            this.panelLabelName.TabIndex = 11;
            // 
            // labelName
            // 
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(0, 0);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(429, 26);
            this.labelName.TabIndex = 0;
            this.labelName.Text = "labelName";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // ControlNumericData
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.panelMain);
            this.Name = "ControlNumericData";
            this.Size = new System.Drawing.Size(435, 52);
            this.panelMain.ResumeLayout(false);
            this.panelValue.ResumeLayout(false);
            this.panelCapturedValue.ResumeLayout(false);
            this.panelCapturedValue.PerformLayout();
            this.panelPercentage.ResumeLayout(false);
            this.panelFormatedValue.ResumeLayout(false);
            this.panelFormatedValue.PerformLayout();
            this.panelLabelName.ResumeLayout(false);
            this.ResumeLayout(false);

        }//InitializeComponent()
        #endregion

    }//ControlNumericData
    #endregion //public class ControlNumericData : UserControl
}
