namespace Torvozo.PresentationLayer
{
    using Torvozo.Internationalization;
    using TorvoZo.Windows.Forms;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Represents a control to interactively work with number values.
    /// </summary>
    public class ControlNumeric : ControlBaseCapture
    {
        /// <summary>
        /// Stays null here and is only disposed when set. The child controls are disposed through
        /// the base class instead.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// The manager refresh the representations for the <see cref="Manager"/> properties.
        /// </summary>
        private bool _managerRefreshing;

        /// <summary>
        /// Holds the typed manager. The same instance is also handed to the base class so both
        /// sides share one manager.
        /// </summary>
        private INumericControlManager _manager;

        private Panel panelCapture;

        private CheckBox checkBoxUnknown;

        private TorvoZo.Windows.Forms.NumericBox numericBox;

        /// <summary>
        /// Initializes a new instance of the <see cref="ControlNumeric"/> class without a <see cref="INumericControlManager"/>.
        /// </summary>
        public ControlNumeric() : this(null) {}

        /// <summary>
        /// Initializes a new instance of the <see cref="ControlNumeric"/> class with the specified <see cref="INumericControlManager"/>.
        /// </summary>
        /// <param name="manager">The manager.</param>
        public ControlNumeric(INumericControlManager manager) : base(manager)
        {
            // Creates the child controls and hooks ValueChanged, CheckedChanged and Load. The
            // property block below then sets MaximumSize values that InitializeComponent does not
            // set.
            InitializeComponent();

            // Layout is suspended on both the panel and the control so the size changes below
            // cause only one layout pass.
            this.panelCapture.SuspendLayout();
            this.SuspendLayout();

            // 
            // numericBox
            // 
            this.numericBox.Dock = DockStyle.Fill;
            this.numericBox.Location = new Point(15, 0);
            this.numericBox.Margin = new Padding(0);
            // A maximum height of 20 with a width of 0 caps only the height. The box can still
            // grow in width with Dock.Fill.
            this.numericBox.MaximumSize = new Size(0, 20);
            this.numericBox.MinimumSize = new Size(21, 20);
            this.numericBox.Size = new Size(102, 20);
            this.numericBox.TabIndex = 3;

            // 
            // checkBoxUnknown
            // 
            this.checkBoxUnknown.Dock = DockStyle.Left;
            this.checkBoxUnknown.Location = new Point(0, 0);
            // Fixing the minimum and maximum size at 15 by 21 keeps the checkbox width constant.
            // The width computation in Manager_PropertyChanged relies on this.
            this.checkBoxUnknown.MaximumSize = new Size(15, 21);
            this.checkBoxUnknown.MinimumSize = new Size(15, 21);
            this.checkBoxUnknown.Size = new Size(15, 21);
            this.checkBoxUnknown.TabIndex = 0;

            // 
            // panelCapture
            // 
            this.panelCapture.AutoSize = true;
            this.panelCapture.Dock = DockStyle.Fill;
            this.panelCapture.Location = new Point(0, 0);
            this.panelCapture.Margin = new Padding(0);
            this.panelCapture.Size = new Size(117, 21);
            this.panelCapture.TabIndex = 2;
 
            // 
            // ControlNumeric
            // 
            this.MaximumSize = new Size(0, 21);
            this.MinimumSize = new Size(67, 21);
            this.Size = new Size(151, 21);
            // The base class places this panel as the input area next to the caption label.
            this.SpecificCaptureControl = this.panelCapture;

            this.panelCapture.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

            // Must be called here because certain layout values rely on the values set above.
            Manager = manager;
        }

        /// <summary>
        /// Gets or sets the manager.
        /// </summary>
        /// <value>The manager.</value>
        public INumericControlManager Manager
        {
 			get { return _manager; }
			// Events are moved from the old manager to the new one before the base class sees the
			// new one. This stops a replaced manager from still steering this control.
			set 
            { 
                if (Manager != null)
                {
                    Manager.ValueCheckedFailed -= this.Manager_ValueCheckedFailed;
                    Manager.PropertyChanged -= this.Manager_PropertyChanged;
                }

                _manager = value; 
                // The base class gets the same instance, possibly null. That is how Dispose
                // detaches from both sides.
                base.Manager = _manager;

                if (Manager != null)
                {
                    Manager.ValueCheckedFailed += this.Manager_ValueCheckedFailed;
                    Manager.PropertyChanged += this.Manager_PropertyChanged;
                    // The "AllProperties" pseudo name makes the handler apply every property at
                    // once, so a newly attached manager is reflected fully.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        /// <summary>
        /// Handles the PropertyChanged event of the <see cref="_manager" />.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.ComponentModel.PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // A change event can still arrive while Manager is null, for example during Dispose.
            // Every branch below dereferences Manager.
            if (Manager == null) { return; }

            // Stop updating the value to the manager. The manager gave this value to represent, so do not feed him back.
            _managerRefreshing = true;

            // Enable/Disable this control.
            if (e.PropertyName == "AllowUpdate" || e.PropertyName == "AllProperties")
            {
                // Disabling the whole control also disables the checkbox and the numeric box.
                this.Enabled = Manager.AllowUpdate;
            }

            // Show/hide the unknown checkbox.
            bool isMandatory = Manager.IsMandatory;
            if (e.PropertyName == "IsMandatory" || e.PropertyName == "AllProperties")
            {
                // When the value is mandatory, the unknown option is hidden so null cannot be
                // chosen from the UI.
                checkBoxUnknown.Visible = !isMandatory;
            }

            // Allow/disallow the decimal separator.
            if (e.PropertyName == "DecimalAllowed" || e.PropertyName == "AllProperties")
            {
                // Set the numeric box for decimal support.
                numericBox.AllowDecimalSeparator = Manager.DecimalAllowed;
            }
            
            // Set the label text.
            if (e.PropertyName == "Text" || e.PropertyName == "AllProperties")
            {
                string text = Manager.Text;
                if (!string.IsNullOrEmpty(text))
                {
                    // Appends the localized colon only to a non-empty caption, so an empty caption
                    // shows no stray colon.
                    this.baseLabelText.Text = text + LocalizedText.Colon;
                }
                else
                {
                    this.baseLabelText.Text = string.Empty;
                }
            }

            // Only use limits which are creatable from our collection.
            if (e.PropertyName == "AllProperties" || e.PropertyName == "MaxValue" || e.PropertyName == "MinValue" || e.PropertyName == "Value")
            {
                decimal min = Manager.MinValue;
                // A decimal can never lie outside decimal.MinValue and decimal.MaxValue, so these
                // range checks never fire.
                if (min > decimal.MaxValue || min < decimal.MinValue)
                {
                    min = decimal.MinValue;
                }

                decimal max = Manager.MaxValue;
                if (max > decimal.MaxValue || max < decimal.MinValue)
                {
                    max = decimal.MaxValue;
                }

                // Reversed limits are swapped so the later comparisons work. For example, min 10
                // and max 5 become 5 and 10.
                if (min > max)
                {
                    decimal swap = min;
                    min = max;
                    max = swap;
                }

                // The raw value is kept in its own variable because the unknown checkbox reflects
                // null on the raw value, not on the corrected one.
                object value = Manager.Value;
                object valueToSet = value;
                // Out-of-range values fall back to 0 only when 0 lies strictly inside the range.
                // Otherwise they go to the nearer limit. Range 5 to 10 with value 12 gives 10.
                // Range -5 to 10 with value 12 gives 0.
                decimal defaultValue = 0;
                if (valueToSet != null)
                {
                    if (valueToSet is decimal)
                    {
                        if ((decimal)valueToSet > max)
                        {
                            valueToSet = (defaultValue < max && defaultValue > min) ? defaultValue : max;
                        }
                        else if ((decimal)valueToSet < min)
                        {
                            valueToSet = (defaultValue < max && defaultValue > min) ? defaultValue : min;
                        }
                    }
                    else
                    {
                        decimal newValue = new decimal();
                        // Non-decimal values are parsed from their text form. Text that cannot be
                        // parsed becomes the default or min.
                        if (decimal.TryParse((valueToSet.ToString()), out newValue))
                        {
                            if (newValue > max)
                            {
                                valueToSet = (defaultValue < max && defaultValue > min) ? defaultValue : max;
                            }
                            else if (newValue < min)
                            {
                                valueToSet = (defaultValue < max && defaultValue > min) ? defaultValue : min;
                            }
                        }
                        else
                        {
                            valueToSet = (defaultValue < max && defaultValue > min) ? defaultValue : min;
                        }
                    }
                }
                else
                {
                    // For a null value, a fallback is still computed. It is only shown after the
                    // checkbox disables the box.
                    valueToSet = (defaultValue < max && defaultValue > min) ? defaultValue : max;
                }

                // Setup numericBox
                // It must also happen for change min and max ValueChanged because depends of a valid value range.
                if (e.PropertyName == "MinValue" || e.PropertyName == "AllProperties")
                {
                    // The minus key is accepted only when the range reaches below zero.
                    numericBox.AllowNegativeSign = min < 0;
                }

                if (e.PropertyName == "Value" || e.PropertyName == "AllProperties")
                {
                    // Setup checkBoxUnknown
                    checkBoxUnknown.Checked = value == null;

                    // Setup numericBox
                    numericBox.Enabled = !checkBoxUnknown.Checked;

                    if (valueToSet != null)
                    {
                        // Starts from the current box value so a failed conversion leaves the
                        // display unchanged.
                        double dValue = numericBox.Value;
                        try
                        {
                            dValue = decimal.ToDouble((decimal)valueToSet);
                        }
                        catch
                        {
                            if (value == null || !double.TryParse(value.ToString(), out dValue))
                            {
                                dValue = numericBox.Value;
                            }
                        }
                        // The box is written only on a real difference, which avoids an extra
                        // ValueChanged and redraw.
                        if (numericBox.Value != dValue)
                        {
                            numericBox.Value = dValue;
                        }
                    }
                }
            }

            // Perform layout for minimum control size.
            if (e.PropertyName == "AllProperties" || e.PropertyName == "IsMandatory")
            {
                // Begin customized layout.
                panelCapture.SuspendLayout();

                // With the checkbox shown, 3 pixels separate it from the box. Without it, the
                // 3-pixel gap moves to the right of the box.
                if (!isMandatory)
                {
                    checkBoxUnknown.Margin = new Padding(3, 0, 3, 0);
                    numericBox.Margin = new Padding(3, 0, 0, 0);
                }
                else
                {
                    checkBoxUnknown.Margin = new Padding(0);
                    numericBox.Margin = new Padding(0, 0, 3, 0);
                }

                // Example with the checkbox shown and a box width of 102: 15 + 6 + 102 + 3 = 126
                // for the minimum width.
                int cbWidth = isMandatory ? 0 : checkBoxUnknown.Width + checkBoxUnknown.Margin.Horizontal;
                SpecificCaptureControl.MinimumSize = new Size(cbWidth + numericBox.Width + numericBox.Margin.Horizontal, Math.Max(this.baseLabelText.Height + this.baseLabelText.Margin.Vertical, numericBox.Height + numericBox.Margin.Vertical));
                // Sizes the panel to this control's MinimumSize, not to the value just computed
                // for the panel.
                SpecificCaptureControl.Size = this.MinimumSize;

                // End customized layout.
                panelCapture.ResumeLayout(false);
            }

            // Allow to update the value to the manager again.
            _managerRefreshing = false;
        }

        /// <summary>
        /// Handles the ValueCheckedFailed event of the <see cref="_manager" />.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ValueCheckedFailedEventArgs"/> instance containing the event data.</param>
        private void Manager_ValueCheckedFailed(object sender, ValueCheckedFailedEventArgs e)
        {
            if (Manager == null) { return; }

            // A failed check on a mandatory empty value focuses the checkbox. This lets the user
            // clear the unknown state. Any other failure focuses the number entry.
            if (Manager.IsMandatory && Manager.Value == null)
            {
                checkBoxUnknown.Select();
                checkBoxUnknown.Focus();
            }
            else
            {
                numericBox.Select();
                numericBox.Focus();
            }
        }

        /// <summary>
        /// Handles the ValueChanged event of the controls.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void controls_ValueChanged(object sender, EventArgs e)
        {
            // Display the new value in the manager.
            if (Manager == null || _managerRefreshing) { return; }

            // A checked unknown box always sends null, whatever the numeric box shows.
            if (checkBoxUnknown.Checked)
            {
                Manager.Value = null;
            }
            else
            {
                // new decimal(double) throws OverflowException for values beyond the decimal
                // range, NaN or infinity.
                decimal managerValue;
                try
                {
                    managerValue = new decimal(numericBox.Value);
                }
                catch (OverflowException)
                {
                    return;
                }
                // Prevent invalid text inputs.
                if (managerValue >= Manager.MinValue && managerValue <= Manager.MaxValue)
                {
                    Manager.Value = managerValue;
                }
            }
        }

        /// <summary>
        /// Handles the Load event of the ControlDateTimeSmall control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void ControlDateTimeSmall_Load(object sender, EventArgs e)
        {
            if (Manager == null) { return; }
            // The touch extension is decided once, at Load. A later change of
            // UseTouchScreenExtension is not applied.
            if (Manager.UseTouchScreenExtension)
            {
                TouchScreenExtension.Add(numericBox);
            }
            else
            {
                TouchScreenExtension.Remove(numericBox);
            }
        }

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="T:System.Windows.Forms.Control"/> and its child controls and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Detaches the touch extension from the numeric box whether or not it was added.
                TouchScreenExtension.Remove(numericBox);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);

            // Setting Manager to null unsubscribes the events, so the manager no longer calls into
            // this disposed control.
            Manager = null;
        }

        private void InitializeComponent()
        {
            this.panelCapture = new Panel();
            this.checkBoxUnknown = new CheckBox();
            this.numericBox = new TorvoZo.Windows.Forms.NumericBox();

            this.panelCapture.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelCapture
            // 
            this.panelCapture.AutoSize = true;
            this.panelCapture.Controls.Add(this.numericBox);
            this.panelCapture.Controls.Add(this.checkBoxUnknown);
            this.panelCapture.Dock = DockStyle.Fill;
            this.panelCapture.Location = new Point(0, 0);
            this.panelCapture.Margin = new Padding(0);
            this.panelCapture.Name = "panelCapture";
            this.panelCapture.Size = new Size(117, 21);
            this.panelCapture.TabIndex = 2;
 
            // 
            // numericBox
            // 
            this.numericBox.Dock = DockStyle.Fill;
            this.numericBox.Location = new Point(15, 0);
            this.numericBox.Margin = new Padding(0);
            this.numericBox.MinimumSize = new Size(21, 20);
            this.numericBox.Name = "numericBox";
            this.numericBox.Size = new Size(102, 20);
            this.numericBox.TabIndex = 3;
            this.numericBox.Text = "0";
            this.numericBox.TextAlign = HorizontalAlignment.Right;
            this.numericBox.Value = 0d;
            this.numericBox.ValueChanged += this.controls_ValueChanged;

            // 
            // checkBoxUnknown
            // 
            this.checkBoxUnknown.Dock = DockStyle.Left;
            this.checkBoxUnknown.Location = new Point(0, 0);
            this.checkBoxUnknown.Name = "checkBoxUnknown";
            this.checkBoxUnknown.Size = new Size(15, 21);
            this.checkBoxUnknown.TabIndex = 0;
            this.checkBoxUnknown.UseVisualStyleBackColor = true;
            this.checkBoxUnknown.CheckedChanged += this.controls_ValueChanged;

            // 
            // ControlNumeric
            // 
            this.MaximumSize = new Size(0, 21);
            this.MinimumSize = new Size(67, 21);
            this.Name = "ControlNumeric";
            this.Size = new Size(151, 21);
            this.SpecificCaptureControl = this.panelCapture;

            this.Load += this.ControlDateTimeSmall_Load;

            this.panelCapture.ResumeLayout(false);
            this.panelCapture.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
