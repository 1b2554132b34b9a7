namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using System.Globalization;
    using System.Windows.Forms;
    using Torvozo.Internationalization;
    using TorvoZo.Windows.Forms;

    /// <summary>
    /// The money window: payment type, amount, number of documents and comment of a cash drawer
    /// movement. OK is accepted only when the manager finds the entry valid.
    /// </summary>
    internal class FormMoney : SecondaryWindowForm
    {
        #region Fields

        private const int _cLocalizationDomain = 42;
        private IMoneyWindowManager _manager;
        private TableLayoutPanel tableLayoutPanel;
        private Label labelPaymentType;
        private ComboBox comboBoxPaymentType;
        private Label labelAmount;
        private TextBox textBoxAmount;
        private Label labelDocumentCount;
        private NumericUpDown numericUpDownDocumentCount;
        private Label labelComment;
        private TextBox textBoxComment;
        private ListBox listBoxMovements;
        private bool _updating;

        private enum LocalizationEnum
        {
            PaymentType = 1,
            Amount = 2,
            DocumentCount = 3,
            Comment = 4
        }

        #endregion

        public FormMoney()
            : this(new MoneyWindowManager())
        {
        }

        public FormMoney(IMoneyWindowManager manager)
        {
            InitializeComponent();
            if (!DesignMode)
            {
                labelPaymentType.Text = FindMessage(LocalizationEnum.PaymentType) + LocalizedText.Colon;
                labelAmount.Text = FindMessage(LocalizationEnum.Amount) + LocalizedText.Colon;
                labelDocumentCount.Text = FindMessage(LocalizationEnum.DocumentCount) + LocalizedText.Colon;
                labelComment.Text = FindMessage(LocalizationEnum.Comment) + LocalizedText.Colon;
            }
            Manager = manager;
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        public new IMoneyWindowManager Manager
        {
            get { return _manager; }
            set
            {
                if (_manager != null)
                {
                    _manager.CloseWindowRequired -= Manager_CloseWindowRequired;
                    _manager.PropertyChanged -= Manager_PropertyChanged;
                }
                _manager = value;
                base.Manager = _manager;
                if (_manager != null)
                {
                    _manager.CloseWindowRequired += Manager_CloseWindowRequired;
                    _manager.PropertyChanged += Manager_PropertyChanged;
                    Manager_PropertyChanged(_manager, new PropertyChangedEventArgs("AllProperties"));
                }
            }
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            base.OnClosing(e);
            if (Manager == null)
            {
                return;
            }
            Manager.DialogResult = DialogResult;
            if (DialogResult == DialogResult.OK)
            {
                StoreAmount();
                if (Manager.IsMoneyValid() != MoneyValidityEnum.AllIsValid)
                {
                    // The amount is the only entry the validation reports on.
                    textBoxAmount.Focus();
                    textBoxAmount.SelectAll();
                    e.Cancel = true;
                }
            }
        }

        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            Close();
        }

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (_manager == null)
            {
                return;
            }
            _updating = true;
            bool all = e.PropertyName == "AllProperties";
            if (all || e.PropertyName == "AvailablePaymentTypes")
            {
                comboBoxPaymentType.Items.Clear();
                if (Manager.AvailablePaymentTypes != null)
                {
                    foreach (OneToOneRelationStruct paymentType in Manager.AvailablePaymentTypes)
                    {
                        comboBoxPaymentType.Items.Add(paymentType);
                    }
                }
            }
            if (all || e.PropertyName == "AvailablePaymentTypes" || e.PropertyName == "PaymentType")
            {
                int index = comboBoxPaymentType.Items.IndexOf(Manager.PaymentType);
                comboBoxPaymentType.SelectedIndex = index;
            }
            if (all || e.PropertyName == "Amount")
            {
                textBoxAmount.Text = Manager.Amount.ToString("0.00", CultureInfo.CurrentCulture);
            }
            if (all || e.PropertyName == "DocumentCount")
            {
                numericUpDownDocumentCount.Value = Math.Max(numericUpDownDocumentCount.Minimum, Math.Min(numericUpDownDocumentCount.Maximum, Manager.DocumentCount));
            }
            if (all || e.PropertyName == "Comment")
            {
                textBoxComment.Text = Manager.Comment;
            }
            if (all || e.PropertyName == "MoneyMovements")
            {
                listBoxMovements.Items.Clear();
                if (Manager.MoneyMovements != null)
                {
                    foreach (OneToOneRelationStruct movement in Manager.MoneyMovements)
                    {
                        listBoxMovements.Items.Add(movement);
                    }
                }
                listBoxMovements.Visible = listBoxMovements.Items.Count > 0;
            }
            if (all || e.PropertyName == "EnabledActions" || e.PropertyName == "PaymentType")
            {
                EnabledActions4MoneyWindowEnum actions = Manager.EnabledActions;
                bool paymentTypeShown = (actions & (EnabledActions4MoneyWindowEnum.UseAvailablePaymentTypes | EnabledActions4MoneyWindowEnum.UsePaymentType)) != 0;
                labelPaymentType.Visible = comboBoxPaymentType.Visible = paymentTypeShown;
                comboBoxPaymentType.Enabled = (actions & EnabledActions4MoneyWindowEnum.UsePaymentType) != 0 || (actions & EnabledActions4MoneyWindowEnum.UseAvailablePaymentTypes) != 0;
                bool documentCountShown = (actions & EnabledActions4MoneyWindowEnum.DocumenTypeVisible) != 0 || Manager.IsDocumentCountVisible();
                labelDocumentCount.Visible = numericUpDownDocumentCount.Visible = documentCountShown;
            }
            if (all || e.PropertyName == "UseTouchScreenExtension")
            {
                foreach (Control control in new Control[] { comboBoxPaymentType, textBoxAmount, numericUpDownDocumentCount, textBoxComment })
                {
                    if (Manager.UseTouchScreenExtension)
                    {
                        TouchScreenExtension.Add(control);
                    }
                    else
                    {
                        TouchScreenExtension.Remove(control);
                    }
                }
            }
            _updating = false;
        }

        private void StoreAmount()
        {
            decimal amount;
            if (decimal.TryParse(textBoxAmount.Text, NumberStyles.Number, CultureInfo.CurrentCulture, out amount))
            {
                Manager.Amount = amount;
            }
            else
            {
                // An entry that is no number counts as no amount.
                Manager.Amount = 0m;
            }
        }

        private void comboBoxPaymentType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (_updating || Manager == null || !(comboBoxPaymentType.SelectedItem is OneToOneRelationStruct))
            {
                return;
            }
            Manager.PaymentType = (OneToOneRelationStruct)comboBoxPaymentType.SelectedItem;
        }

        private void textBoxAmount_Leave(object sender, EventArgs e)
        {
            if (!_updating && Manager != null)
            {
                StoreAmount();
            }
        }

        private void numericUpDownDocumentCount_ValueChanged(object sender, EventArgs e)
        {
            if (!_updating && Manager != null)
            {
                Manager.DocumentCount = (int)numericUpDownDocumentCount.Value;
            }
        }

        private void textBoxComment_TextChanged(object sender, EventArgs e)
        {
            if (!_updating && Manager != null)
            {
                Manager.Comment = textBoxComment.Text;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (Control control in new Control[] { comboBoxPaymentType, textBoxAmount, numericUpDownDocumentCount, textBoxComment })
                {
                    TouchScreenExtension.Remove(control);
                }
            }
            base.Dispose(disposing);
            Manager = null;
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel = new TableLayoutPanel();
            this.labelPaymentType = new Label();
            this.comboBoxPaymentType = new ComboBox();
            this.labelAmount = new Label();
            this.textBoxAmount = new TextBox();
            this.labelDocumentCount = new Label();
            this.numericUpDownDocumentCount = new NumericUpDown();
            this.labelComment = new Label();
            this.textBoxComment = new TextBox();
            this.listBoxMovements = new ListBox();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();

            this.tableLayoutPanel.ColumnCount = 2;
            this.tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 170F));
            this.tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel.Dock = DockStyle.Fill;
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.tableLayoutPanel.Padding = new Padding(6);
            Label[] labels = { labelPaymentType, labelAmount, labelDocumentCount, labelComment };
            Control[] inputs = { comboBoxPaymentType, textBoxAmount, numericUpDownDocumentCount, textBoxComment };
            for (int row = 0; row < labels.Length; row++)
            {
                labels[row].AutoSize = true;
                labels[row].Anchor = AnchorStyles.Left;
                inputs[row].Anchor = AnchorStyles.Left | AnchorStyles.Right;
                inputs[row].TabIndex = row;
                this.tableLayoutPanel.Controls.Add(labels[row], 0, row);
                this.tableLayoutPanel.Controls.Add(inputs[row], 1, row);
            }
            // The movements of the shift so far, under the entry.
            this.listBoxMovements.Name = "listBoxMovements";
            this.listBoxMovements.Dock = DockStyle.Fill;
            this.listBoxMovements.TabStop = false;
            for (int row = 0; row < labels.Length; row++)
            {
                this.tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            }
            this.tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel.Controls.Add(this.listBoxMovements, 0, labels.Length);
            this.tableLayoutPanel.SetColumnSpan(this.listBoxMovements, 2);
            this.labelPaymentType.Text = "Payment type:";
            this.labelAmount.Text = "Amount:";
            this.labelDocumentCount.Text = "Documents:";
            this.labelComment.Text = "Comment:";
            this.comboBoxPaymentType.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBoxPaymentType.Name = "comboBoxPaymentType";
            this.comboBoxPaymentType.SelectedIndexChanged += new EventHandler(this.comboBoxPaymentType_SelectedIndexChanged);
            this.textBoxAmount.Name = "textBoxAmount";
            this.textBoxAmount.TextAlign = HorizontalAlignment.Right;
            this.textBoxAmount.Leave += new EventHandler(this.textBoxAmount_Leave);
            this.numericUpDownDocumentCount.Name = "numericUpDownDocumentCount";
            this.numericUpDownDocumentCount.Maximum = 9999;
            this.numericUpDownDocumentCount.ValueChanged += new EventHandler(this.numericUpDownDocumentCount_ValueChanged);
            this.textBoxComment.Name = "textBoxComment";
            this.textBoxComment.MaxLength = 255;
            this.textBoxComment.TextChanged += new EventHandler(this.textBoxComment_TextChanged);

            this.panelUserControl.Controls.Add(this.tableLayoutPanel);
            this.ClientSize = new System.Drawing.Size(492, 300);
            this.Name = "FormMoney";
            this.panelUserControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
