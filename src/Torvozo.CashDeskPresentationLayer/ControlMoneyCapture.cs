/*
 * A single row of a money entry list. It is either a header row with the captions "Quantity" and
 * "Amount", or a capture row with a name label and two numeric boxes. The row mirrors an
 * IMoneyCaptureControlManager: the Manager setter subscribes to PropertyChanged and immediately
 * replays "AllProperties" so the row shows the current state, and later notifications update only
 * the affected parts. Edits made in the boxes are written back as decimals and set Modified;
 * _managerRefreshing prevents this write-back while the row is itself pushing manager values into
 * the boxes. The row also watches its parent form so it can show the touch pad when the form is
 * reactivated with an entry box focused.
 */
namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.Windows.Forms;
    using System.ComponentModel;
    using TorvoZo.Windows.Forms;
    using System.Collections.Generic;
    using Torvozo.Internationalization;
    using Torvozo.PresentationLayer;

#region public class ControlMoneyCapture : UserControl

    /// <summary>
    /// This is a Money quantity and value entry control.
    /// </summary>
    public class ControlMoneyCapture : UserControl
    {
        #region private fields members

        // the manager 
        private bool _managerRefreshing = false;
        /// <summary>
        /// Change this only through the Manager property, so the PropertyChanged subscription stays
        /// balanced.
        /// </summary>
        private IMoneyCaptureControlManager _manager;
        /// <summary>
        /// Remembers the form whose Activated event was hooked, so unhooking targets that form even
        /// after ParentForm has become null.
        /// </summary>
        private Form _parentForm = null;

        /// <summary>Required designer variable.</summary>
        private System.ComponentModel.IContainer components = null;
        #endregion
        
        #region public constructor

        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        public ControlMoneyCapture() : this(null) { }
  
        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        /// <param name="manager">reference to the manager</param>
        public ControlMoneyCapture(IMoneyCaptureControlManager manager)
            : base()
        {
            // Required for designer support.
            InitializeComponent();

            // for linking with the manager
            Manager = manager;
        }
 
 
        #endregion

        #region public properties

        /// <summary>
        /// Gets or sets the manager of this control
        /// </summary>
        public IMoneyCaptureControlManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
                // Unhooks the previous manager first; otherwise it would keep calling into this
                // control and keep it reachable.
                if (Manager != null)
                {
                    Manager.PropertyChanged -= Manager_PropertyChanged;
                }

                _manager = value;

                if (Manager != null)
                {
                    Manager.PropertyChanged += Manager_PropertyChanged;
                    // The "AllProperties" name matches every branch in Manager_PropertyChanged, so
                    // one call pushes the mode, name, both values, Modified and touch state into
                    // the UI. If the value is null nothing is refreshed, and the boxes keep the
                    // last values they showed.
                    Manager_PropertyChanged(Manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }
        #endregion

        #region event handling for the manager

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // check we have an manager
            if (Manager == null) return;

            // Both ValueChanged handlers return while this flag is set, so values pushed from the
            // manager are not written back and do not set Modified.
            _managerRefreshing = true; 

            // check if the header changed
            if (e.PropertyName == "MoneyCaptureType" || e.PropertyName == "AllProperties")
            {
                // Any other enum value leaves both panels as they were; the designer starts with
                // the entry panel shown and the header panel hidden.
                switch (Manager.MoneyCaptureType)
                {
                    case MoneyCaptureTypeEnum.Header:
                        {
                            tableLayoutPanelHeader.Visible = true;
                            tableLayoutPanelEntry.Visible = false;
                        }
                        break;

                    case MoneyCaptureTypeEnum.Capture:
                        {
                            tableLayoutPanelHeader.Visible = false;
                            tableLayoutPanelEntry.Visible = true;
                        }
                        break;
                }
            }
 
            // check if the name property is changed
            if (e.PropertyName == "Name" || e.PropertyName == "AllProperties")
            {
                string name = Manager.Name;
                // A null or empty name hides the label. For example, "Coins" is shown as "Coins"
                // followed by LocalizedText.Colon.
                if (!String.IsNullOrEmpty(name))
                {
                    this.labelName.Text = name + LocalizedText.Colon;
                    labelName.Visible = true;
                }
                else labelName.Visible = false;
            }

            // check if the value changed
            if (e.PropertyName == "Value1" || e.PropertyName == "AllProperties")
            {
                // The decimal value is converted to double for display, so it may be rounded if it
                // has more significant digits than a double holds.
                this.numericBoxEntry1.Value = (double)Manager.Value1;
            }

            if (e.PropertyName == "Value2" || e.PropertyName == "AllProperties")
            {
                this.numericBoxEntry2.Value = (double)Manager.Value2;
            }

            // check if the modified flag changed
            if (e.PropertyName == "Modified" || e.PropertyName == "AllProperties")
            {
                // Raises this control's Click event whenever Modified is reported, whether the
                // flag was set or cleared.
                this.OnClick(EventArgs.Empty);
            }

            if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
            {
                // Both boxes use the same numeric pad keyboard. When the extension is off, both
                // are unregistered again.
                if (Manager.UseTouchScreenExtension == true)
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.numericBoxEntry1, PresentationLayerHelper.NumericPadKeyboard);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Add(this.numericBoxEntry2, PresentationLayerHelper.NumericPadKeyboard);
                }
                else
                {
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(numericBoxEntry1);
                    TorvoZo.Windows.Forms.TouchScreenExtension.Remove(numericBoxEntry2);
                }
            }

            _managerRefreshing = false;
        }

        private void numericBoxEntry1_ValueChanged(object sender, EventArgs e)
        {
            // Converting double to decimal throws OverflowException for NaN, infinity or values
            // outside the decimal range, so such a value is not taken.
            if (Manager == null || _managerRefreshing || !(Math.Abs(numericBoxEntry1.Value) < (double)decimal.MaxValue)) return;
            // Value1 is written before Modified, so listeners see the value change first. With
            // MoneyCaptureControlManager, Modified raises a notification only on its first change,
            // so only the first edit comes back here and raises Click.
            Manager.Value1 = (decimal)numericBoxEntry1.Value;
            Manager.Modified = true;
        }

        private void numericBoxEntry2_ValueChanged(object sender, EventArgs e)
        {
            // Uses the same guard as the first box. NaN fails the < comparison, so the negated
            // test rejects it together with infinities and magnitudes of decimal.MaxValue or more;
            // for example, 1e30 is rejected because it exceeds about 7.9e28.
            if (Manager == null || _managerRefreshing || !(Math.Abs(numericBoxEntry2.Value) < (double)decimal.MaxValue)) return;
            Manager.Value2 = (decimal)numericBoxEntry2.Value;
            Manager.Modified = true;
        }

        #endregion

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Is disposing</param>
        protected override void Dispose(bool disposing)
        {
            // Touch pad registrations and the form subscription are released only on the disposing
            // path.
            if (disposing)
            {
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(numericBoxEntry1);
                TorvoZo.Windows.Forms.TouchScreenExtension.Remove(numericBoxEntry2);

                if (_parentForm != null)
                    _parentForm.Activated -= new EventHandler(ParentForm_Activated);

                if (components != null) components.Dispose();
            }

            base.Dispose(disposing);
            // Assigning null goes through the setter, which unhooks this control from the
            // manager's PropertyChanged; the manager itself is not disposed here.
            Manager = null;
        }

        /// <summary>
        /// Keeps Activated hooked only while both this control and its form are visible. Removing a
        /// delegate that was never added does nothing, so the unhook branches need no guard.
        /// </summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);

            if (this.ParentForm != null)
            {
                _parentForm = this.ParentForm;

                if (this.Visible && _parentForm.Visible)
                {
                    _parentForm.Activated += new EventHandler(ParentForm_Activated);
                }
                else
                {
                    _parentForm.Activated -= new EventHandler(ParentForm_Activated);
                }
            }
            else
            {
                // With no parent form, unhooks the remembered form and forgets it.
                if (_parentForm != null)
                    _parentForm.Activated -= new EventHandler(ParentForm_Activated);
                _parentForm = null;
            }
        }


        #region Component Designer generated code

        /// <summary>
        /// Both table panels fill the control and share column widths of 250 px, 40% and 60%, so
        /// the header captions sit directly above the two boxes.
        /// </summary>
        private void InitializeComponent()
        {
            this.labelHeader1 = new System.Windows.Forms.Label();
            this.labelHeader2 = new System.Windows.Forms.Label();
            this.labelName = new System.Windows.Forms.Label();
            this.numericBoxEntry2 = new TorvoZo.Windows.Forms.NumericBox();
            this.numericBoxEntry1 = new TorvoZo.Windows.Forms.NumericBox();
            this.tableLayoutPanelEntry = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanelHeader = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanelEntry.SuspendLayout();
            this.tableLayoutPanelHeader.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelHeader1
            // 
            this.labelHeader1.AutoSize = true;
            this.labelHeader1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelHeader1.Location = new System.Drawing.Point(253, 0);
            this.labelHeader1.Name = "labelHeader1";
            this.labelHeader1.Size = new System.Drawing.Size(74, 26);
            this.labelHeader1.TabIndex = 0;
            this.labelHeader1.Text = "Quantity";
            this.labelHeader1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelHeader2
            // 
            this.labelHeader2.AutoSize = true;
            this.labelHeader2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelHeader2.Location = new System.Drawing.Point(333, 0);
            this.labelHeader2.Name = "labelHeader2";
            this.labelHeader2.Size = new System.Drawing.Size(116, 26);
            this.labelHeader2.TabIndex = 1;
            this.labelHeader2.Text = "Amount";
            this.labelHeader2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelName
            // 
            this.labelName.AutoSize = true;
            this.labelName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelName.Location = new System.Drawing.Point(3, 0);
            this.labelName.Name = "labelName";
            this.labelName.Size = new System.Drawing.Size(244, 26);
            this.labelName.TabIndex = 0;
            this.labelName.Text = "labelName";
            this.labelName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // numericBoxEntry2
            // 
            this.numericBoxEntry2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.numericBoxEntry2.Location = new System.Drawing.Point(333, 3);
            this.numericBoxEntry2.Name = "numericBoxEntry2";
            this.numericBoxEntry2.Size = new System.Drawing.Size(116, 20);
            this.numericBoxEntry2.TabIndex = 7;
            this.numericBoxEntry2.Text = "0";
            this.numericBoxEntry2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericBoxEntry2.Value = 0;
            this.numericBoxEntry2.ValueChanged += new System.EventHandler(this.numericBoxEntry2_ValueChanged);
            // 
            // numericBoxEntry1
            // 
            this.numericBoxEntry1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.numericBoxEntry1.Location = new System.Drawing.Point(253, 3);
            this.numericBoxEntry1.Name = "numericBoxEntry1";
            this.numericBoxEntry1.Size = new System.Drawing.Size(74, 20);
            this.numericBoxEntry1.TabIndex = 8;
            this.numericBoxEntry1.Text = "0";
            this.numericBoxEntry1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericBoxEntry1.Value = 0;
            this.numericBoxEntry1.ValueChanged += new System.EventHandler(this.numericBoxEntry1_ValueChanged);
            // 
            // tableLayoutPanelEntry
            // 
            this.tableLayoutPanelEntry.ColumnCount = 3;
            this.tableLayoutPanelEntry.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 250F));
            this.tableLayoutPanelEntry.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.tableLayoutPanelEntry.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.tableLayoutPanelEntry.Controls.Add(this.labelName, 0, 0);
            this.tableLayoutPanelEntry.Controls.Add(this.numericBoxEntry1, 1, 0);
            this.tableLayoutPanelEntry.Controls.Add(this.numericBoxEntry2, 2, 0);
            this.tableLayoutPanelEntry.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelEntry.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanelEntry.Name = "tableLayoutPanelEntry";
            this.tableLayoutPanelEntry.RowCount = 1;
            this.tableLayoutPanelEntry.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelEntry.Size = new System.Drawing.Size(452, 26);
            this.tableLayoutPanelEntry.TabIndex = 9;
            // 
            // tableLayoutPanelHeader
            // 
            this.tableLayoutPanelHeader.ColumnCount = 3;
            this.tableLayoutPanelHeader.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 250F));
            this.tableLayoutPanelHeader.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40F));
            this.tableLayoutPanelHeader.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60F));
            this.tableLayoutPanelHeader.Controls.Add(this.labelHeader1, 1, 0);
            this.tableLayoutPanelHeader.Controls.Add(this.labelHeader2, 2, 0);
            this.tableLayoutPanelHeader.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanelHeader.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanelHeader.Name = "tableLayoutPanelHeader";
            this.tableLayoutPanelHeader.RowCount = 1;
            this.tableLayoutPanelHeader.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanelHeader.Size = new System.Drawing.Size(452, 26);
            this.tableLayoutPanelHeader.TabIndex = 10;
            this.tableLayoutPanelHeader.Visible = false;
            // 
            // ControlMoneyEntry
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelEntry);
            this.Controls.Add(this.tableLayoutPanelHeader);
            this.Name = "ControlMoneyEntry";
            this.Size = new System.Drawing.Size(452, 26);
            this.tableLayoutPanelEntry.ResumeLayout(false);
            this.tableLayoutPanelEntry.PerformLayout();
            this.tableLayoutPanelHeader.ResumeLayout(false);
            this.tableLayoutPanelHeader.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// Requires the form's ActiveControl to be this row itself. The first box is checked first,
        /// and at most one pad is shown.
        /// </summary>
        private void ParentForm_Activated(object sender, EventArgs e)
        {
            // show the touch extension only if the parent form gets activated while this control has the focus
            if (_parentForm != null && this.Manager != null && this.Manager.UseTouchScreenExtension == true &&
                    _parentForm.ActiveControl == this && numericBoxEntry1.Focused)
            {
                TorvoZo.Windows.Forms.TouchScreenExtension.ShowTouchScreenExtension(this.numericBoxEntry1);
            }
            else if (_parentForm != null && this.Manager != null && this.Manager.UseTouchScreenExtension == true &&
                    _parentForm.ActiveControl == this && numericBoxEntry2.Focused)
            {
                TorvoZo.Windows.Forms.TouchScreenExtension.ShowTouchScreenExtension(this.numericBoxEntry2);
            }
        }

        private Label labelHeader2;
        private Label labelHeader1;
        private Label labelName;
        private NumericBox numericBoxEntry1;
        private NumericBox numericBoxEntry2;
        private TableLayoutPanel tableLayoutPanelEntry;
        private TableLayoutPanel tableLayoutPanelHeader;
    }
    #endregion
}
