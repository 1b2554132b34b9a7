namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using Torvozo.Internationalization;
    using TorvoZo.Windows.Forms;

    /// <summary>
    /// The issuing configuration window: the printer/coder (local or shared through a server), its
    /// port, intensities, ejection and reading options, the feed positions, and the media of the
    /// trays and their print settings (edited in their own windows). OK is accepted only when the
    /// manager finds the configuration valid; the control it names gets the focus.
    /// </summary>
    internal class FormIssuingConfiguration : SecondaryWindowForm
    {
        #region Fields

        private const int _cLocalizationDomain = 43;
        private IIssuingConfigurationWindowManager _manager;
        private bool _updating;
        private TableLayoutPanel tableLayoutPanel;
        private CheckBox checkBoxUseLocalPrinter;
        private ComboBox comboBoxPrinterType;
        private PictureBox pictureBoxPrinterType;
        private ComboBox comboBoxPrinterPort;
        private TextBox textBoxPrinterServer;
        private NumericUpDown numericUpDownKeycardPrintIntensity;
        private NumericUpDown numericUpDownKeycardEraseIntensity;
        private NumericUpDown numericUpDownBarcodePrintIntensity;
        private CheckBox checkBoxTicketSoftEject;
        private CheckBox checkBoxReadSerialNumberOnly;
        private CheckBox checkBoxEraseImprintBeforeIssuing;
        private CheckBox checkBoxBarcodeInfraredRead;
        private CheckBox checkBoxBarcodeVerification;
        private ComboBox comboBoxBatchPrintCut;
        private ComboBox comboBoxFeedPositionsForKeycards;
        private ComboBox comboBoxFeedPositionsForBarcodes;
        private ListBox listBoxTrays;
        private ListBox listBoxPrintMedias;

        private enum LocalizationEnum
        {
            UseLocalPrinter = 1,
            PrinterType = 2,
            PrinterPort = 3,
            PrinterServer = 4,
            KeycardPrintIntensity = 5,
            KeycardEraseIntensity = 6,
            BarcodePrintIntensity = 7,
            TicketSoftEject = 8,
            ReadSerialNumberOnly = 9,
            EraseImprintBeforeIssuing = 10,
            BarcodeInfraredRead = 11,
            BarcodeVerification = 12,
            BatchPrintCut = 13,
            FeedPositionsForKeycards = 14,
            FeedPositionsForBarcodes = 15,
            Trays = 16,
            PrintMedias = 17
        }

        #endregion

        public FormIssuingConfiguration()
            : this(new IssuingConfigurationWindowManager())
        {
        }

        public FormIssuingConfiguration(IIssuingConfigurationWindowManager manager)
        {
            InitializeComponent();
            Manager = manager;
        }

        private static string FindMessage(LocalizationEnum localizationNumber)
        {
            return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
        }

        public new IIssuingConfigurationWindowManager Manager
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
                Cursor restoreCursor = Cursor;
                Cursor = Cursors.WaitCursor;
                IssuingConfigurationValidityEnum validity = Manager.IsIssuingConfigurationValid();
                if (validity != IssuingConfigurationValidityEnum.AllIsOK)
                {
                    Control control = ControlOf(Manager.FocusedControl);
                    if (control != null && control.CanFocus)
                    {
                        control.Focus();
                    }
                    e.Cancel = true;
                }
                Cursor = restoreCursor;
            }
        }

        private Control ControlOf(Controls4IssuingConfigurationWindowEnum focusedControl)
        {
            switch (focusedControl)
            {
                case Controls4IssuingConfigurationWindowEnum.UseLocalPrinter: return checkBoxUseLocalPrinter;
                case Controls4IssuingConfigurationWindowEnum.PrinterType: return comboBoxPrinterType;
                case Controls4IssuingConfigurationWindowEnum.PrinterPort: return comboBoxPrinterPort;
                case Controls4IssuingConfigurationWindowEnum.PrinterServer: return textBoxPrinterServer;
                case Controls4IssuingConfigurationWindowEnum.TicketSoftEject: return checkBoxTicketSoftEject;
                case Controls4IssuingConfigurationWindowEnum.EraseImprintBeforeProduction: return checkBoxEraseImprintBeforeIssuing;
                default: return null;
            }
        }

        private void Manager_CloseWindowRequired(object sender, EventArgs e)
        {
            Close();
        }

        private static void Fill(ComboBox comboBox, OneToOneRelationStruct[] values, OneToOneRelationStruct selected)
        {
            comboBox.Items.Clear();
            if (values != null)
            {
                foreach (OneToOneRelationStruct value in values)
                {
                    comboBox.Items.Add(value);
                }
            }
            comboBox.SelectedIndex = comboBox.Items.IndexOf(selected);
        }

        private static void SetValue(NumericUpDown numericUpDown, int value)
        {
            numericUpDown.Value = Math.Max(numericUpDown.Minimum, Math.Min(numericUpDown.Maximum, value));
        }

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (_manager == null)
            {
                return;
            }
            string name = e.PropertyName;
            bool all = name == "AllProperties";
            _updating = true;
            if (all || name == "UseLocalPrinter")
            {
                checkBoxUseLocalPrinter.Checked = Manager.UseLocalPrinter;
                textBoxPrinterServer.Enabled = !Manager.UseLocalPrinter;
            }
            if (all || name == "AvailablePrinterTypes" || name == "PrinterType") Fill(comboBoxPrinterType, Manager.AvailablePrinterTypes, Manager.PrinterType);
            if (all || name == "PrinterTypeImage") pictureBoxPrinterType.Image = Manager.PrinterTypeImage;
            if (all || name == "AvailablePrinterPorts" || name == "PrinterPort") Fill(comboBoxPrinterPort, Manager.AvailablePrinterPorts, Manager.PrinterPort);
            if (all || name == "PrinterServer") textBoxPrinterServer.Text = Manager.PrinterServer;
            if (all || name == "KeycardPrintIntensity") SetValue(numericUpDownKeycardPrintIntensity, Manager.KeycardPrintIntensity);
            if (all || name == "KeycardEraseIntensity") SetValue(numericUpDownKeycardEraseIntensity, Manager.KeycardEraseIntensity);
            if (all || name == "BarcodePrintIntensity") SetValue(numericUpDownBarcodePrintIntensity, Manager.BarcodePrintIntensity);
            if (all || name == "TicketSoftEject") checkBoxTicketSoftEject.Checked = Manager.TicketSoftEject;
            if (all || name == "ReadSerialNumberOnly") checkBoxReadSerialNumberOnly.Checked = Manager.ReadSerialNumberOnly;
            if (all || name == "EraseImprintBeforeIssuing") checkBoxEraseImprintBeforeIssuing.Checked = Manager.EraseImprintBeforeIssuing;
            if (all || name == "BarcodeInfraredRead") checkBoxBarcodeInfraredRead.Checked = Manager.BarcodeInfraredRead;
            if (all || name == "BarcodeVerification") checkBoxBarcodeVerification.Checked = Manager.BarcodeVerification;
            if (all || name == "BatchPrintCut") comboBoxBatchPrintCut.SelectedItem = Manager.BatchPrintCut;
            if (all || name == "AvailableFeedPositions" || name == "FeedPositionsForKeycards") Fill(comboBoxFeedPositionsForKeycards, Manager.AvailableFeedPositions, Manager.FeedPositionsForKeycards);
            if (all || name == "AvailableFeedPositions" || name == "FeedPositionsForBarcodes") Fill(comboBoxFeedPositionsForBarcodes, Manager.AvailableFeedPositions, Manager.FeedPositionsForBarcodes);
            if (all || name == "IssuingMediaTrayConfigurations") FillTrays();
            if (all || name == "IssuingPrintMedias") FillPrintMedias();
            if (all || name == "FocusedControl")
            {
                Control control = ControlOf(Manager.FocusedControl);
                if (control != null && control.CanFocus)
                {
                    control.Focus();
                }
            }
            _updating = false;
        }

        private void FillTrays()
        {
            listBoxTrays.Items.Clear();
            if (Manager.IssuingMediaTrayConfigurations != null)
            {
                foreach (IssuingMediaConfiguration tray in Manager.IssuingMediaTrayConfigurations)
                {
                    listBoxTrays.Items.Add(new OneToOneRelationStruct(tray, string.Format(LocalizedText.StringConcatenationArrow, tray.FeedPositions.DisplayedName, tray.IssuingMedia.DisplayedName)));
                }
            }
        }

        private void FillPrintMedias()
        {
            listBoxPrintMedias.Items.Clear();
            if (Manager.IssuingPrintMedias != null)
            {
                foreach (IssuingMediaPrintConfiguration media in Manager.IssuingPrintMedias)
                {
                    listBoxPrintMedias.Items.Add(new OneToOneRelationStruct(media, string.Format("{0} ({1} / {2})", media.IssuingMedia.DisplayedName, media.PrintIntensity, media.EraseIntensity)));
                }
            }
        }

        private static OneToOneRelationStruct SelectedOf(ComboBox comboBox)
        {
            return comboBox.SelectedItem is OneToOneRelationStruct ? (OneToOneRelationStruct)comboBox.SelectedItem : new OneToOneRelationStruct();
        }

        private void Input_Changed(object sender, EventArgs e)
        {
            if (_updating || Manager == null)
            {
                return;
            }
            if (sender == checkBoxUseLocalPrinter) Manager.UseLocalPrinter = checkBoxUseLocalPrinter.Checked;
            else if (sender == comboBoxPrinterType) Manager.PrinterType = SelectedOf(comboBoxPrinterType);
            else if (sender == comboBoxPrinterPort) Manager.PrinterPort = SelectedOf(comboBoxPrinterPort);
            else if (sender == textBoxPrinterServer) Manager.PrinterServer = textBoxPrinterServer.Text;
            else if (sender == numericUpDownKeycardPrintIntensity) Manager.KeycardPrintIntensity = (int)numericUpDownKeycardPrintIntensity.Value;
            else if (sender == numericUpDownKeycardEraseIntensity) Manager.KeycardEraseIntensity = (int)numericUpDownKeycardEraseIntensity.Value;
            else if (sender == numericUpDownBarcodePrintIntensity) Manager.BarcodePrintIntensity = (int)numericUpDownBarcodePrintIntensity.Value;
            else if (sender == checkBoxTicketSoftEject) Manager.TicketSoftEject = checkBoxTicketSoftEject.Checked;
            else if (sender == checkBoxReadSerialNumberOnly) Manager.ReadSerialNumberOnly = checkBoxReadSerialNumberOnly.Checked;
            else if (sender == checkBoxEraseImprintBeforeIssuing) Manager.EraseImprintBeforeIssuing = checkBoxEraseImprintBeforeIssuing.Checked;
            else if (sender == checkBoxBarcodeInfraredRead) Manager.BarcodeInfraredRead = checkBoxBarcodeInfraredRead.Checked;
            else if (sender == checkBoxBarcodeVerification) Manager.BarcodeVerification = checkBoxBarcodeVerification.Checked;
            else if (sender == comboBoxBatchPrintCut && comboBoxBatchPrintCut.SelectedItem is BatchPrintCutEnum) Manager.BatchPrintCut = (BatchPrintCutEnum)comboBoxBatchPrintCut.SelectedItem;
            else if (sender == comboBoxFeedPositionsForKeycards) Manager.FeedPositionsForKeycards = SelectedOf(comboBoxFeedPositionsForKeycards);
            else if (sender == comboBoxFeedPositionsForBarcodes) Manager.FeedPositionsForBarcodes = SelectedOf(comboBoxFeedPositionsForBarcodes);
        }

        private void listBoxTrays_DoubleClick(object sender, EventArgs e)
        {
            if (Manager == null || !(listBoxTrays.SelectedItem is OneToOneRelationStruct))
            {
                return;
            }
            IssuingMediaConfiguration tray = (IssuingMediaConfiguration)((OneToOneRelationStruct)listBoxTrays.SelectedItem).RelatedObject;
            using (FormIssuingMediaConfiguration form = new FormIssuingMediaConfiguration(Manager, tray, Manager.AvailableFeedPositions, Manager.AvailableIssuingMedias))
            {
                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    // The window wrote into the tray configuration; handing the array back lets
                    // the manager see the change.
                    Manager.IssuingMediaTrayConfigurations = Manager.IssuingMediaTrayConfigurations;
                    FillTrays();
                }
            }
        }

        private void listBoxPrintMedias_DoubleClick(object sender, EventArgs e)
        {
            if (Manager == null || !(listBoxPrintMedias.SelectedItem is OneToOneRelationStruct))
            {
                return;
            }
            IssuingMediaPrintConfiguration media = (IssuingMediaPrintConfiguration)((OneToOneRelationStruct)listBoxPrintMedias.SelectedItem).RelatedObject;
            using (FormIssuingMediaPrintConfiguration form = new FormIssuingMediaPrintConfiguration(Manager, media, Manager.AvailableIssuingMedias))
            {
                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    Manager.IssuingPrintMedias = Manager.IssuingPrintMedias;
                    FillPrintMedias();
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            Manager = null;
        }

        private void AddRow(LocalizationEnum text, Control input)
        {
            int row = tableLayoutPanel.RowCount++;
            tableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            input.Anchor = AnchorStyles.Left | AnchorStyles.Right;
            input.TabIndex = row;
            CheckBox checkBox = input as CheckBox;
            if (checkBox != null)
            {
                checkBox.Text = FindMessage(text);
                checkBox.CheckedChanged += Input_Changed;
                tableLayoutPanel.Controls.Add(checkBox, 1, row);
                return;
            }
            Label label = new Label();
            label.AutoSize = true;
            label.Anchor = AnchorStyles.Left;
            label.Text = FindMessage(text) + LocalizedText.Colon;
            tableLayoutPanel.Controls.Add(label, 0, row);
            tableLayoutPanel.Controls.Add(input, 1, row);
            if (input is ComboBox)
            {
                ((ComboBox)input).DropDownStyle = ComboBoxStyle.DropDownList;
                ((ComboBox)input).SelectedIndexChanged += Input_Changed;
            }
            else if (input is NumericUpDown)
            {
                ((NumericUpDown)input).ValueChanged += Input_Changed;
            }
            else if (input is TextBox)
            {
                input.Leave += Input_Changed;
            }
        }

        private void InitializeComponent()
        {
            this.tableLayoutPanel = new TableLayoutPanel();
            this.checkBoxUseLocalPrinter = new CheckBox();
            this.comboBoxPrinterType = new ComboBox();
            this.pictureBoxPrinterType = new PictureBox();
            this.comboBoxPrinterPort = new ComboBox();
            this.textBoxPrinterServer = new TextBox();
            this.numericUpDownKeycardPrintIntensity = new NumericUpDown();
            this.numericUpDownKeycardEraseIntensity = new NumericUpDown();
            this.numericUpDownBarcodePrintIntensity = new NumericUpDown();
            this.checkBoxTicketSoftEject = new CheckBox();
            this.checkBoxReadSerialNumberOnly = new CheckBox();
            this.checkBoxEraseImprintBeforeIssuing = new CheckBox();
            this.checkBoxBarcodeInfraredRead = new CheckBox();
            this.checkBoxBarcodeVerification = new CheckBox();
            this.comboBoxBatchPrintCut = new ComboBox();
            this.comboBoxFeedPositionsForKeycards = new ComboBox();
            this.comboBoxFeedPositionsForBarcodes = new ComboBox();
            this.listBoxTrays = new ListBox();
            this.listBoxPrintMedias = new ListBox();
            this.panelUserControl.SuspendLayout();
            this.SuspendLayout();

            this.tableLayoutPanel.ColumnCount = 2;
            this.tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 190F));
            this.tableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel.Dock = DockStyle.Fill;
            this.tableLayoutPanel.AutoScroll = true;
            this.tableLayoutPanel.Padding = new Padding(6);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            foreach (NumericUpDown numericUpDown in new NumericUpDown[] { numericUpDownKeycardPrintIntensity, numericUpDownKeycardEraseIntensity, numericUpDownBarcodePrintIntensity })
            {
                numericUpDown.Maximum = 200;
            }
            foreach (BatchPrintCutEnum cut in Enum.GetValues(typeof(BatchPrintCutEnum)))
            {
                this.comboBoxBatchPrintCut.Items.Add(cut);
            }
            this.pictureBoxPrinterType.Size = new Size(32, 32);
            this.pictureBoxPrinterType.SizeMode = PictureBoxSizeMode.Zoom;
            this.listBoxTrays.Height = 60;
            this.listBoxTrays.DoubleClick += new EventHandler(this.listBoxTrays_DoubleClick);
            this.listBoxPrintMedias.Height = 60;
            this.listBoxPrintMedias.DoubleClick += new EventHandler(this.listBoxPrintMedias_DoubleClick);

            AddRow(LocalizationEnum.UseLocalPrinter, checkBoxUseLocalPrinter);
            AddRow(LocalizationEnum.PrinterType, comboBoxPrinterType);
            this.tableLayoutPanel.Controls.Add(this.pictureBoxPrinterType, 1, this.tableLayoutPanel.RowCount++);
            AddRow(LocalizationEnum.PrinterPort, comboBoxPrinterPort);
            AddRow(LocalizationEnum.PrinterServer, textBoxPrinterServer);
            AddRow(LocalizationEnum.KeycardPrintIntensity, numericUpDownKeycardPrintIntensity);
            AddRow(LocalizationEnum.KeycardEraseIntensity, numericUpDownKeycardEraseIntensity);
            AddRow(LocalizationEnum.BarcodePrintIntensity, numericUpDownBarcodePrintIntensity);
            AddRow(LocalizationEnum.TicketSoftEject, checkBoxTicketSoftEject);
            AddRow(LocalizationEnum.ReadSerialNumberOnly, checkBoxReadSerialNumberOnly);
            AddRow(LocalizationEnum.EraseImprintBeforeIssuing, checkBoxEraseImprintBeforeIssuing);
            AddRow(LocalizationEnum.BarcodeInfraredRead, checkBoxBarcodeInfraredRead);
            AddRow(LocalizationEnum.BarcodeVerification, checkBoxBarcodeVerification);
            AddRow(LocalizationEnum.BatchPrintCut, comboBoxBatchPrintCut);
            AddRow(LocalizationEnum.FeedPositionsForKeycards, comboBoxFeedPositionsForKeycards);
            AddRow(LocalizationEnum.FeedPositionsForBarcodes, comboBoxFeedPositionsForBarcodes);
            AddRow(LocalizationEnum.Trays, listBoxTrays);
            AddRow(LocalizationEnum.PrintMedias, listBoxPrintMedias);

            this.panelUserControl.Controls.Add(this.tableLayoutPanel);
            this.ClientSize = new Size(560, 640);
            this.Name = "FormIssuingConfiguration";
            this.panelUserControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
