/*
 * A cash float screen: a tab control whose first page has a numeric box for the old cash float
 * above a "New Cash Float" group box containing a top-down flow panel. GetControlBaseCapture wraps
 * a money-capture manager in a ControlMoneyCapture, records both objects in paired lists, and
 * hooks ControlKeyDown into the new control and every control nested inside it. As a result,
 * Return pressed in any of those controls reaches ControlKeyDown, which marks the key as handled
 * only when DoManagerSelect reports that a manager is attached.
 */
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    using System.Windows.Forms;
    using System.ComponentModel;
    using TorvoZo.Windows.Forms;
    using System.Collections.Generic;
    using Torvozo.Internationalization;

#region public class ControlCashFloat : UserControl

    /// <summary>
    /// This is a Cashfloat Control to Allow the User to enter the cash value.
    /// </summary>
    public class ControlCashFloat : UserControl
    {
        #region private field members

        // the cash float manager controlling this control
        private ICashFloatControlManager _manager;

        #endregion

        #region public constructor


        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        public ControlCashFloat() : this(null) { }

        /// <summary>
        /// Holds the managers whose capture controls GetControlBaseCapture created, in creation
        /// order; index i matches index i of _createdControlMoneyCapture because both adds happen
        /// in the same step.
        /// </summary>
        private List<IMoneyCaptureControlManager> _createdMoneyCaptureControlManagerEvents = new List<IMoneyCaptureControlManager>();
        /// <summary>
        /// Holds the capture controls built by GetControlBaseCapture, each with the KeyDown handler
        /// already attached.
        /// </summary>
        private List<ControlMoneyCapture> _createdControlMoneyCapture = new List<ControlMoneyCapture>();
        /// <summary>
        /// Create a new instance of the control
        /// </summary>
        /// <param name="manager">the reference to the CashFloat manager</param>
        public ControlCashFloat(ICashFloatControlManager manager)
            : base()
        {
            // Required for designer support.
            InitializeComponent();

            // for linking with the manager
            this.Manager = manager;
        }
 
#endregion

#region public properties

        /// <summary>
        /// Gets the cash float manager of this control
        /// </summary>
        public ICashFloatControlManager Manager
        {
            get
            {
                return _manager;
            }
            set
            {
            }
        }
        #endregion

        #region private method members

        /// <summary>
        /// Returns null for a null manager without recording anything. Otherwise the capture
        /// control is built first, so its designer children already exist when the KeyDown handler
        /// is hooked recursively into them.
        /// </summary>
        private ControlMoneyCapture GetControlBaseCapture(IMoneyCaptureControlManager moneyCaptureControlManager)
        {
            if (moneyCaptureControlManager == null) return null;
            ControlMoneyCapture controlMoneyCapture = new ControlMoneyCapture(moneyCaptureControlManager);
            if (controlMoneyCapture != null)
            { 
                _createdControlMoneyCapture.Add(controlMoneyCapture);
                // Passing false subscribes. Calling this twice on the same control would raise
                // ControlKeyDown twice per key press, because += does not check for duplicates.
                AddRemoveKeyDownEventHandlers(controlMoneyCapture, false);
                _createdMoneyCaptureControlManagerEvents.Add(moneyCaptureControlManager);
            }
            return controlMoneyCapture;
        }

        /// <summary>
        /// Walks depth first over the control and all its descendants and either adds or removes
        /// the same handler. Removing with true therefore undoes an earlier add on the same tree.
        /// </summary>
        private void AddRemoveKeyDownEventHandlers(Control control, bool remove)
        {
            if (control == null) return;

            if (!remove)
                control.KeyDown += ControlKeyDown;
            else
                control.KeyDown -= ControlKeyDown;

            // Leaf controls have an empty Controls collection, which ends the recursion.
            if (control.Controls != null && control.Controls.Count > 0)
            {
                foreach (Control childControl in control.Controls)
                    AddRemoveKeyDownEventHandlers(childControl, remove);
            }
        }

        private void ControlKeyDown(object sender, KeyEventArgs e)
        {
            // Only acts on a Return key that no earlier handler has already consumed. Other keys
            // pass through untouched.
            if (!e.Handled && e.KeyCode == Keys.Return)
            {
                e.Handled = DoManagerSelect();
            }
        }

        /// <summary>
        /// Returns true only when Manager is non-null. A false result leaves e.Handled false, so
        /// the Return key stays unhandled.
        /// </summary>
        private bool DoManagerSelect()
        {
            if (Manager == null) return false;
            return true;
        }


        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Is disposing</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes components only when disposing from code and the container exists, then
            // always lets the base class release its own resources.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>Required designer variable.</summary>
        System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.tabControlCashFloat = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.panelMoney = new System.Windows.Forms.Panel();
            this.panelRadioButton = new System.Windows.Forms.Panel();
            this.numericBoxAmount = new TorvoZo.Windows.Forms.NumericBox();
            this.labelOlCashFloat = new System.Windows.Forms.Label();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.groupBoxCashFloat = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanelBody = new System.Windows.Forms.FlowLayoutPanel();
            this.tabControlCashFloat.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.panelMoney.SuspendLayout();
            this.panelRadioButton.SuspendLayout();
            this.groupBoxCashFloat.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControlCashFloat
            // 
            this.tabControlCashFloat.Controls.Add(this.tabPage1);
            this.tabControlCashFloat.Controls.Add(this.tabPage2);
            this.tabControlCashFloat.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlCashFloat.Location = new System.Drawing.Point(0, 0);
            this.tabControlCashFloat.Name = "tabControlCashFloat";
            this.tabControlCashFloat.SelectedIndex = 0;
            this.tabControlCashFloat.Size = new System.Drawing.Size(564, 381);
            this.tabControlCashFloat.TabIndex = 1;
            // 
            // tabPage1
            // 
            this.tabPage1.BackColor = System.Drawing.SystemColors.Control;
            this.tabPage1.Controls.Add(this.panelMoney);
            this.tabPage1.Controls.Add(this.panelRadioButton);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(556, 355);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "tabPage1";
            // 
            // panelMoney
            // 
            this.panelMoney.Controls.Add(this.groupBoxCashFloat);
            this.panelMoney.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelMoney.Location = new System.Drawing.Point(3, 27);
            this.panelMoney.Name = "panelMoney";
            this.panelMoney.Size = new System.Drawing.Size(550, 325);
            this.panelMoney.TabIndex = 11;
            // 
            // panelRadioButton
            // 
            this.panelRadioButton.Controls.Add(this.numericBoxAmount);
            this.panelRadioButton.Controls.Add(this.labelOlCashFloat);
            this.panelRadioButton.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelRadioButton.Location = new System.Drawing.Point(3, 3);
            this.panelRadioButton.Name = "panelRadioButton";
            this.panelRadioButton.Size = new System.Drawing.Size(550, 24);
            this.panelRadioButton.TabIndex = 10;
            // 
            // numericBoxAmount
            // 
            this.numericBoxAmount.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.numericBoxAmount.Location = new System.Drawing.Point(96, 1);
            this.numericBoxAmount.Name = "numericBoxAmount";
            this.numericBoxAmount.Size = new System.Drawing.Size(451, 20);
            this.numericBoxAmount.TabIndex = 6;
            this.numericBoxAmount.Text = "0";
            this.numericBoxAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.numericBoxAmount.Value = 0;
            // 
            // labelOlCashFloat
            // 
            this.labelOlCashFloat.AutoSize = true;
            this.labelOlCashFloat.Location = new System.Drawing.Point(3, 4);
            this.labelOlCashFloat.Name = "labelOlCashFloat";
            this.labelOlCashFloat.Size = new System.Drawing.Size(79, 13);
            this.labelOlCashFloat.TabIndex = 3;
            this.labelOlCashFloat.Text = "Old Cash Float:";
            // 
            // tabPage2
            // 
            this.tabPage2.BackColor = System.Drawing.SystemColors.Control;
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(558, 358);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "tabPage2";
            // 
            // groupBoxCashFloat
            // 
            this.groupBoxCashFloat.Controls.Add(this.flowLayoutPanelBody);
            this.groupBoxCashFloat.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxCashFloat.Location = new System.Drawing.Point(0, 0);
            this.groupBoxCashFloat.Name = "groupBoxCashFloat";
            this.groupBoxCashFloat.Size = new System.Drawing.Size(550, 325);
            this.groupBoxCashFloat.TabIndex = 0;
            this.groupBoxCashFloat.TabStop = false;
            this.groupBoxCashFloat.Text = "New Cash Float";
            // 
            // flowLayoutPanelBody
            // 
            this.flowLayoutPanelBody.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanelBody.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
            this.flowLayoutPanelBody.Location = new System.Drawing.Point(3, 16);
            this.flowLayoutPanelBody.Name = "flowLayoutPanelBody";
            this.flowLayoutPanelBody.Size = new System.Drawing.Size(544, 306);
            this.flowLayoutPanelBody.TabIndex = 3;
            // 
            // ControlCashFloat
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControlCashFloat);
            this.Name = "ControlCashFloat";
            this.Size = new System.Drawing.Size(564, 381);
            this.tabControlCashFloat.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.panelMoney.ResumeLayout(false);
            this.panelRadioButton.ResumeLayout(false);
            this.panelRadioButton.PerformLayout();
            this.groupBoxCashFloat.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        #endregion

        private System.Windows.Forms.GroupBox groupBoxCashFloat;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelBody;
        private System.Windows.Forms.Panel panelMoney;
        private System.Windows.Forms.Panel panelRadioButton;
        private NumericBox numericBoxAmount;
        private System.Windows.Forms.Label labelOlCashFloat;
        private System.Windows.Forms.TabControl tabControlCashFloat;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
    }
    #endregion
}
