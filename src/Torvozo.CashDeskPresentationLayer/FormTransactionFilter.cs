/*
 * Shows a window for editing a transaction filter and keeps it in step with an
 * ITransactionFilterWindowManager in both directions. The window has two value boxes, each paired
 * with an "indifferent" check box. Control event handlers write edits to the manager, and
 * Manager_PropertyChanged copies the manager's PropertyChanged notifications back into the
 * controls. Assigning Manager subscribes to the new manager and pushes the pseudo-name
 * "AllProperties", which loads every control at once. The controls must exist before a manager is
 * assigned, so the constructor calls InitializeComponent first.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Torvozo.Internationalization;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// This window shows the CashDeskFilterwindow which allows to filter some transaction-values with an indifferent- or neutral-element.
	/// </summary>
	public class FormTransactionFilter : SecondaryWindowForm
	{
		#region Members

		/// <summary>
		/// Member order fixes the text index that FindMessage passes: TransactionNumber is 0,
		/// TransactionAmount is 1 and Indifferent is 2.
		/// </summary>
		private enum LocalizationEnum
		{
			TransactionNumber,
			TransactionAmount,
			Indifferent
		}

		private const int _cLocalizationDomain  = 4;

		/// <summary>
		/// Backing field for Manager; it is null before the constructor assigns it and again after
		/// Dispose.
		/// </summary>
		private ITransactionFilterWindowManager _manager;
		#endregion

		#region designer members
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.CheckBox checkBoxIndifferentNumber;
		private System.Windows.Forms.CheckBox checkBoxIndifferentAmount;
		private TorvoZo.Windows.Forms.NumericBox numericBoxAmount;
		private System.Windows.Forms.Label labelAmountValue;
		private TorvoZo.Windows.Forms.NumericBox numericBoxNumber;
		private System.Windows.Forms.Label labelNumber;
		private System.Windows.Forms.Label labelAmount;
		#endregion

		#region Properties
		/// <summary>
		/// This property contains the TransactionFilterWindowManager of the CrashDeskFilterWindow and manages all values from and to this window.
		/// </summary>
		public ITransactionFilterWindowManager Manager 
		{
			get 
			{
				return _manager;
			}
			set 
			{
				// The old manager is read before it is overwritten so its handler can be detached;
				// otherwise the old manager would keep calling into this form.
				if(Manager != null)
				{
					Manager.PropertyChanged -= Manager_PropertyChanged;
				}

				_manager = value;
				// The base form gets the same manager, so both levels refer to one object.
				base.Manager = _manager;

				if(Manager != null)
				{
					Manager.PropertyChanged += Manager_PropertyChanged;
					// "AllProperties" matches every branch in Manager_PropertyChanged, so a newly
					// assigned manager fills all controls in one call.
					Manager_PropertyChanged(Manager, new System.ComponentModel.PropertyChangedEventArgs("AllProperties"));
				}
			}
		}
		#endregion

		#region Constructors
		/// <summary>
		/// the default constructor of the CashDeskFilterwindow creates a default instance of the TransactionFilterWindowManager.
		/// </summary>
		public FormTransactionFilter()
			: this(new TransactionFilterWindowManager())
		{
		}

		/// <summary>
		/// this constructor takes an specific instance of the TransactionFilterWindowManager.
		/// </summary>
		/// <param name="manager">This parameter is the manager of the CashDeskFilterWindow</param>
		public FormTransactionFilter(ITransactionFilterWindowManager manager)
		{
			InitializeComponent();

			// Outside design mode the captions come from the localized table and replace the
			// designer's English defaults.
			if(!DesignMode)
			{
				labelNumber.Text                        = FindMessage(LocalizationEnum.TransactionNumber) + LocalizedText.Colon;
				checkBoxIndifferentNumber.Text          = FindMessage(LocalizationEnum.Indifferent);
				labelAmount.Text                        = FindMessage(LocalizationEnum.TransactionAmount) + LocalizedText.Colon;
				checkBoxIndifferentAmount.Text          = FindMessage(LocalizationEnum.Indifferent);
			}
	

			// Assigned last because the property change handler writes into the controls created
			// above.
			Manager = manager;

		}
		#endregion

		# region Methods

		#region static
		private static string FindMessage(FormTransactionFilter.LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}
		#endregion

		protected override void OnShown(EventArgs e)
		{
			base.OnShown(e);
			// When the window first appears, keyboard focus starts on the number's indifferent
			// check box.
			checkBoxIndifferentNumber.Select();
			checkBoxIndifferentNumber.Focus();
		}

		#region events
		/// <summary>
		/// this event occures after every property change in the TransactionFilterWindowManager.
		/// </summary>
		/// <param name="sender">this parameter is the manager of the window that fires the event.</param>
		/// <param name="e">this parameter is the event.</param>
		private void Manager_PropertyChanged(Object sender, System.ComponentModel.PropertyChangedEventArgs e)
		{
			// Each branch handles one manager property or the catch-all "AllProperties". Setting a
			// CheckBox's Checked to the value it already has raises no CheckedChanged, so the echo
			// back to the manager stops there.
			if(e.PropertyName == "IndifferentNumber"  || e.PropertyName == "AllProperties")
			{
				checkBoxIndifferentNumber.Checked = Manager.IndifferentNumber;
			}

			if(e.PropertyName == "Number"  || e.PropertyName == "AllProperties")
			{
				numericBoxNumber.Value = Manager.Number;
			}

			if(e.PropertyName == "IndifferentAmount"  || e.PropertyName == "AllProperties")
			{
				checkBoxIndifferentAmount.Checked = Manager.IndifferentAmount;
			}

			if(e.PropertyName == "Amount"  || e.PropertyName == "AllProperties")
			{
				numericBoxAmount.Value = (double)Manager.Amount;
			}
			if(e.PropertyName == "AmountLabel"  || e.PropertyName == "AllProperties")
			{
				labelAmountValue.Text = Manager.AmountLabel;
			}
			if (e.PropertyName == "UseTouchScreenExtension" || e.PropertyName == "AllProperties")
			{
                if (Manager.UseTouchScreenExtension)
				{
					TouchScreenExtension.Add(numericBoxAmount);
					TouchScreenExtension.Add(numericBoxNumber);
				}
				else
				{
					TouchScreenExtension.Remove(numericBoxAmount);
					TouchScreenExtension.Remove(numericBoxNumber);
				}
			}

			if (e.PropertyName == "EnabledControls" || e.PropertyName == "AllProperties")
			{
				// EnabledControls is read as bit flags, and a control is enabled only when its
				// flag is set. For example, Number | Amount enables both value boxes and disables
				// both check boxes.
				checkBoxIndifferentNumber.Enabled	= (Manager.EnabledControls & Controls4TransactionFilterWindowEnum.IndifferentNumber) != 0;
				numericBoxNumber.Enabled			= (Manager.EnabledControls & Controls4TransactionFilterWindowEnum.Number) != 0;
				checkBoxIndifferentAmount.Enabled	= (Manager.EnabledControls & Controls4TransactionFilterWindowEnum.IndifferentAmount) != 0;
				numericBoxAmount.Enabled			= (Manager.EnabledControls & Controls4TransactionFilterWindowEnum.Amount) != 0;
			}
		}

		#region controls events
		private void checkBoxIndifferentNumber_CheckedChanged(object sender, System.EventArgs e)
		{
			// The handlers do nothing while no manager is set, that is, before the constructor
			// assigns one and after Dispose.
			if(Manager != null)
			{
				Manager.IndifferentNumber = checkBoxIndifferentNumber.Checked;
			}
		}

		private void numericBoxNumber_ValueChanged(object sender, System.EventArgs e)
		{
			if(Manager == null) 
			{
				return;
			}
			try
			{
				// Casting the double truncates toward zero; for example, 42.7 becomes 42.
				Int32 value = (Int32)numericBoxNumber.Value;

				// Only values strictly between Int32.MinValue and Int32.MaxValue are stored. The
				// extremes themselves are replaced by the manager's current number.
				if(value <= Int32.MinValue || value >= Int32.MaxValue)
				{
					//prevent exception
					numericBoxNumber.Value = Manager.Number;
				}
				else
				{
					Manager.Number = value;
				}
			}
			catch
			{
				// Any failure while converting or storing restores the box from the manager, so
				// the box and the manager stay equal.
				numericBoxNumber.Value = Manager.Number;
			}
		}

		private void checkBoxIndifferentAmount_CheckedChanged(object sender, System.EventArgs e)
		{
			if(Manager != null)
			{
				Manager.IndifferentAmount = checkBoxIndifferentAmount.Checked;
			}
		}

		private void numericBoxAmount_ValueChanged(object sender, System.EventArgs e)
		{
			if(Manager == null) 
			{
				return;
			}
			try
			{
				// new Decimal(double) throws OverflowException for values outside the decimal
				// range or for values that are not a number; the catch below then restores the
				// previous amount.
				decimal value = new Decimal(numericBoxAmount.Value);

				// Decimal.MinValue and Decimal.MaxValue are rejected too, which leaves the
				// manager's amount unchanged.
				if(value <= Decimal.MinValue || value >= Decimal.MaxValue)
				{
					//prevent exception
					numericBoxAmount.Value = (double)Manager.Amount;
				}
				else
				{
					Manager.Amount = value;
				}
			}
			catch
			{
				numericBoxAmount.Value = (double)Manager.Amount;
			}
		}
		#endregion
		#endregion

		#region Destruction
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Touch screen support is removed from both boxes before the components are
				// disposed. The Manager = null at the end detaches the handler and also clears
				// base.Manager.
				TouchScreenExtension.Remove(numericBoxAmount);
				TouchScreenExtension.Remove(numericBoxNumber);
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
			Manager = null;
		}
		#endregion
		#endregion

		#region Designer-Code
		private void InitializeComponent()
		{
			this.checkBoxIndifferentNumber = new System.Windows.Forms.CheckBox();
			this.checkBoxIndifferentAmount = new System.Windows.Forms.CheckBox();
			this.numericBoxAmount = new TorvoZo.Windows.Forms.NumericBox();
			this.labelAmountValue = new System.Windows.Forms.Label();
			this.numericBoxNumber = new TorvoZo.Windows.Forms.NumericBox();
			this.labelNumber = new System.Windows.Forms.Label();
			this.labelAmount = new System.Windows.Forms.Label();
			
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).BeginInit();
			this.panelHeader.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelUserControl.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelHeader
			// 
			this.panelHeader.Size = new System.Drawing.Size(592, 26);
			// 
			// panelMain
			// 
			this.panelMain.Size = new System.Drawing.Size(592, 301);
			// 
			// panelUserControl
			// 
			this.panelUserControl.Controls.Add(this.checkBoxIndifferentNumber);
			this.panelUserControl.Controls.Add(this.checkBoxIndifferentAmount);
			this.panelUserControl.Controls.Add(this.numericBoxAmount);
			this.panelUserControl.Controls.Add(this.labelAmountValue);
			this.panelUserControl.Controls.Add(this.numericBoxNumber);
			this.panelUserControl.Controls.Add(this.labelNumber);
			this.panelUserControl.Controls.Add(this.labelAmount);
			// 
			// checkBoxIndifferentNumber
			// 
			this.checkBoxIndifferentNumber.AutoSize = true;
			this.checkBoxIndifferentNumber.Location = new System.Drawing.Point(147, 8);
			this.checkBoxIndifferentNumber.Name = "checkBoxIndifferentNumber";
			this.checkBoxIndifferentNumber.Size = new System.Drawing.Size(78, 17);
			this.checkBoxIndifferentNumber.TabIndex = 1;
			this.checkBoxIndifferentNumber.Text = "Indifferent";
			this.checkBoxIndifferentNumber.UseVisualStyleBackColor = true;
			this.checkBoxIndifferentNumber.CheckedChanged += new System.EventHandler(this.checkBoxIndifferentNumber_CheckedChanged);
			// 
			// checkBoxIndifferentAmount
			// 
			this.checkBoxIndifferentAmount.AutoSize = true;
			this.checkBoxIndifferentAmount.Location = new System.Drawing.Point(147, 32);
			this.checkBoxIndifferentAmount.Name = "checkBoxIndifferentAmount";
			this.checkBoxIndifferentAmount.Size = new System.Drawing.Size(78, 17);
			this.checkBoxIndifferentAmount.TabIndex = 4;
			this.checkBoxIndifferentAmount.Text = "Indifferent";
			this.checkBoxIndifferentAmount.UseVisualStyleBackColor = true;
			this.checkBoxIndifferentAmount.CheckedChanged += new System.EventHandler(this.checkBoxIndifferentAmount_CheckedChanged);
			// 
			// numericBoxAmount
			// 
			this.numericBoxAmount.AllowDecimalSeparator = true;
			this.numericBoxAmount.AllowNegativeSign = true;
			this.numericBoxAmount.Location = new System.Drawing.Point(268, 30);
			this.numericBoxAmount.Name = "numericBoxAmount";
			this.numericBoxAmount.Size = new System.Drawing.Size(197, 21);
			this.numericBoxAmount.TabIndex = 5;
			this.numericBoxAmount.Text = "0";
			this.numericBoxAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxAmount.Value = 0D;
			this.numericBoxAmount.ValueChanged += new System.EventHandler(this.numericBoxAmount_ValueChanged);
			// 
			// labelAmountValue
			// 
			this.labelAmountValue.AutoSize = true;
			this.labelAmountValue.Location = new System.Drawing.Point(469, 34);
			this.labelAmountValue.Name = "labelAmountValue";
			this.labelAmountValue.Size = new System.Drawing.Size(53, 13);
			this.labelAmountValue.TabIndex = 6;
			this.labelAmountValue.Text = "-> 0,00 €";
			// 
			// numericBoxNumber
			// 
			this.numericBoxNumber.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.numericBoxNumber.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)0));
			this.numericBoxNumber.Location = new System.Drawing.Point(268, 6);
			this.numericBoxNumber.Name = "numericBoxNumber";
			this.numericBoxNumber.Size = new System.Drawing.Size(312, 21);
			this.numericBoxNumber.TabIndex = 2;
			this.numericBoxNumber.Text = "1";
			this.numericBoxNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.numericBoxNumber.Value = 1D;
			this.numericBoxNumber.ValueChanged += new System.EventHandler(this.numericBoxNumber_ValueChanged);
			// 
			// labelNumber
			// 
			this.labelNumber.AutoSize = true;
			this.labelNumber.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)0));
			this.labelNumber.Location = new System.Drawing.Point(7, 10);
			this.labelNumber.Name = "labelNumber";
			this.labelNumber.Size = new System.Drawing.Size(107, 13);
			this.labelNumber.TabIndex = 0;
			this.labelNumber.Text = "Transaction Number:";
			// 
			// labelAmount
			// 
			this.labelAmount.AutoSize = true;
			this.labelAmount.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)0));
			this.labelAmount.Location = new System.Drawing.Point(7, 34);
			this.labelAmount.Name = "labelAmount";
			this.labelAmount.Size = new System.Drawing.Size(107, 13);
			this.labelAmount.TabIndex = 3;
			this.labelAmount.Text = "Transaction Amount:";
			// 
			// FormTransactionFilter
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(592, 366);
			this.Name = "FormTransactionFilter";
			this.Text = "FormTransactionFilter";
			
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxObjectImage)).EndInit();
			this.panelHeader.ResumeLayout(false);
			this.panelHeader.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelUserControl.ResumeLayout(false);
			this.panelUserControl.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
        #endregion

	}
}
