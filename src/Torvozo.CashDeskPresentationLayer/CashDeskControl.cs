namespace Torvozo.CashDeskPresentationLayer
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using Torvozo.PresentationLayer;
    using TorvoZo.Windows.Forms;

    /// <summary>
    /// The main sales screen of the cash desk, the view of an <see cref="ICashDeskWindowManager"/>:
    /// the status band (clock, information texts, server states), the list of the transaction's
    /// operations, the current operation with its quantity, texts and prices, the transaction
    /// total, the connection lines, the application logo, the light and the cash desk action pad.
    /// Clicks and selections go back to the manager; the manager's PropertyChanged refreshes the
    /// part concerned ("AllProperties" refreshes all).
    /// </summary>
    public class CashDeskControl : CashDeskPanelBase
    {
        #region Fields

        private ICashDeskWindowManager _manager;
        private bool _useTouchScreenExtension;
        private bool _updatingSelection;
        private DateTime _lastDayChangeCheck = DateTime.Now;
        private StatusChannel statusChannel;
        private DataGridView gridOperations;
        private Panel panelCurrentOperation;
        private Label labelCurrentOperationQuantity;
        private Label labelCurrentOperationData1stLine;
        private Label labelCurrentOperationData2ndLine;
        private Label labelCurrentOperationData3rdLine;
        private Label labelCurrentOperationData4thLine;
        private Label labelCurrentOperationUnitPrice;
        private Label labelCurrentOperationPrice;
        private Panel panelTransaction;
        private PictureBox pictureBoxTransaction;
        private Label labelEndTransaction;
        private Label labelB2BCustomerInfo;
        private Label labelTransactionAmount;
        private Panel panelConnection;
        private PictureBox pictureBoxLogo;
        private Label labelConnection1stLine;
        private Label labelConnection2ndLine;
        private Panel panelLight;
        private Panel panelActionPad;
        private Timer timerChannel;
        private Timer timerDayChange;

        #endregion

        public CashDeskControl()
        {
            InitializeComponent();
        }

        #region Properties

        /// <summary>
        /// The manager shown; null shows nothing.
        /// </summary>
        [Browsable(false)]
        [DefaultValue(null)]
        public ICashDeskWindowManager Manager
        {
            get { return _manager; }
            set
            {
                if (_manager != null)
                {
                    _manager.PropertyChanged -= Manager_PropertyChanged;
                    if (_manager.Operations != null)
                    {
                        _manager.Operations.ListChanged -= Operations_ListChanged;
                    }
                }
                _manager = value;
                panelActionPad.Controls.Clear();
                if (_manager != null)
                {
                    _manager.PropertyChanged += Manager_PropertyChanged;
                    if (_manager.Operations != null)
                    {
                        _manager.Operations.ListChanged += Operations_ListChanged;
                    }
                    UpdateAll();
                }
                timerChannel.Enabled = _manager != null && !DesignMode;
                timerDayChange.Enabled = _manager != null && !DesignMode;
            }
        }

        /// <summary>
        /// Whether the inputs get the touch screen extension.
        /// </summary>
        [DefaultValue(false)]
        public bool UseTouchScreenExtension
        {
            get { return _useTouchScreenExtension; }
            set
            {
                _useTouchScreenExtension = value;
                if (value)
                {
                    TouchScreenExtension.Add(gridOperations);
                }
                else
                {
                    TouchScreenExtension.Remove(gridOperations);
                }
            }
        }

        #endregion

        /// <summary>
        /// Called by the form once shown: lays out the parts at their final size and shows the
        /// servers' states at once.
        /// </summary>
        public void UpdateAfterOnShown()
        {
            PerformLayout();
            if (_manager != null)
            {
                UpdateServersStatus(_manager.GetServersStatus());
            }
        }

        #region Manager to screen

        private void Manager_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (IsDisposed || _manager == null)
            {
                return;
            }
            if (InvokeRequired)
            {
                BeginInvoke(new PropertyChangedEventHandler(Manager_PropertyChanged), sender, e);
                return;
            }
            switch (e.PropertyName)
            {
                case "AllProperties": UpdateAll(); break;
                case "Operations": BindOperations(); break;
                case "SelectedOperation": UpdateSelection(); break;
                case "CashDeskPad": UpdateActionPad(); break;
                case "LightsMode": UpdateLight(); break;
                case "ServersStatus": UpdateServersStatus(_manager.ServersStatus); break;
                case "ChannelPadRefreshingIntervalInSeconds": UpdateTimers(); break;
                case "InformationDataTopRight":
                case "InformationDataMiddleLeft":
                case "InformationDataMiddleRight":
                case "InformationDataBottom": UpdateInformationData(); break;
                case "ApplicationLogo":
                case "Connection1stLine":
                case "Connection2ndLine": UpdateConnection(); break;
                case "EnabledActions":
                case "IsLocked": UpdateEnabled(); break;
                default: UpdateTexts(); break;
            }
        }

        private void UpdateAll()
        {
            BindOperations();
            UpdateTexts();
            UpdateInformationData();
            UpdateConnection();
            UpdateLight();
            UpdateActionPad();
            UpdateEnabled();
            UpdateServersStatus(_manager.ServersStatus);
            UpdateTimers();
        }

        private static void Show(Label label, CustomText text)
        {
            label.Text = (text == null) ? string.Empty : text.Text;
            if (text != null)
            {
                if (text.Font != null)
                {
                    label.Font = text.Font;
                    // A line of the current operation is as high as its font.
                    if (label.Dock == DockStyle.Top) label.Height = label.Font.Height + 4;
                }
                label.ForeColor = text.Color;
            }
        }

        private void UpdateTexts()
        {
            Show(labelCurrentOperationQuantity, _manager.CurrentOperationQuantity);
            Show(labelCurrentOperationData1stLine, _manager.CurrentOperationData1stLine);
            Show(labelCurrentOperationData2ndLine, _manager.CurrentOperationData2ndLine);
            Show(labelCurrentOperationData3rdLine, _manager.CurrentOperationData3rdLine);
            Show(labelCurrentOperationData4thLine, _manager.CurrentOperationData4thLine);
            Show(labelCurrentOperationUnitPrice, _manager.CurrentOperationUnitPrice);
            Show(labelCurrentOperationPrice, _manager.CurrentOperationPrice);
            Show(labelEndTransaction, _manager.EndTransactionLabel);
            Show(labelB2BCustomerInfo, _manager.B2BCustomerInfo);
            Show(labelTransactionAmount, _manager.TransactionAmountValue);
            labelEndTransaction.Visible = _manager.ShowTransactionEnd;
            pictureBoxTransaction.Image = _manager.TransactionImage;
            // A refund shows the current operation in red.
            panelCurrentOperation.BackColor = _manager.CurrentOperationTypeIsSale ? Color.Transparent : Color.MistyRose;
            gridOperations.Invalidate();
        }

        private void UpdateInformationData()
        {
            statusChannel.TextTopRight = _manager.InformationDataTopRight;
            statusChannel.TextMiddleLeft = _manager.InformationDataMiddleLeft;
            statusChannel.TextMiddleRight = _manager.InformationDataMiddleRight;
            statusChannel.TextBottom = _manager.InformationDataBottom;
        }

        private void UpdateConnection()
        {
            pictureBoxLogo.Image = _manager.ApplicationLogo;
            Show(labelConnection1stLine, _manager.Connection1stLine);
            Show(labelConnection2ndLine, _manager.Connection2ndLine);
        }

        private void UpdateLight()
        {
            switch (_manager.LightsMode)
            {
                case LightsModeEnum.FixGreen: panelLight.BackColor = Color.LimeGreen; break;
                case LightsModeEnum.FixRed: panelLight.BackColor = Color.Red; break;
                default: panelLight.BackColor = Color.Transparent; break;
            }
        }

        private void UpdateActionPad()
        {
            ActionPad pad = _manager.CashDeskPad;
            if (panelActionPad.Controls.Count == 1 && panelActionPad.Controls[0] == pad)
            {
                return;
            }
            panelActionPad.Controls.Clear();
            if (pad != null)
            {
                pad.Dock = DockStyle.Fill;
                panelActionPad.Controls.Add(pad);
            }
        }

        private void UpdateEnabled()
        {
            // A locked cash desk takes no input but the action pad (which holds the unlock).
            gridOperations.Enabled = !_manager.IsLocked;
            panelCurrentOperation.Enabled = !_manager.IsLocked;
        }

        /// <summary>
        /// The first four servers show their state image in the status band, with the state as
        /// tool tip.
        /// </summary>
        private void UpdateServersStatus(List<Information> serversStatus)
        {
            Image[] images = new Image[4];
            string[] toolTips = new string[4];
            if (serversStatus != null)
            {
                for (int index = 0; index < serversStatus.Count && index < 4; index++)
                {
                    images[index] = serversStatus[index].Image;
                    toolTips[index] = serversStatus[index].Value;
                }
            }
            statusChannel.StatusImageA = images[0];
            statusChannel.ToolTipStatusImageA = toolTips[0];
            statusChannel.StatusImageB = images[1];
            statusChannel.ToolTipStatusImageB = toolTips[1];
            statusChannel.StatusImageC = images[2];
            statusChannel.ToolTipStatusImageC = toolTips[2];
            statusChannel.StatusImageD = images[3];
            statusChannel.ToolTipStatusImageD = toolTips[3];
        }

        private void UpdateTimers()
        {
            int seconds = _manager.ChannelPadRefreshingIntervalInSeconds;
            timerChannel.Interval = Math.Max(1, seconds) * 1000;
            timerChannel.Enabled = seconds > 0 && !DesignMode;
        }

        #endregion

        #region Operations list

        private void BindOperations()
        {
            gridOperations.DataSource = null;
            if (_manager.Operations != null)
            {
                _manager.Operations.ListChanged -= Operations_ListChanged;
                _manager.Operations.ListChanged += Operations_ListChanged;
                gridOperations.DataSource = _manager.Operations;
                foreach (DataGridViewColumn column in gridOperations.Columns)
                {
                    column.Visible = column.DataPropertyName == "Quantity" || column.DataPropertyName == "OperationData" ||
                        column.DataPropertyName == "UnitPrice" || column.DataPropertyName == "Price";
                }
                if (gridOperations.Columns.Contains("OperationData"))
                {
                    gridOperations.Columns["OperationData"].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }
            }
            UpdateSelection();
        }

        private void Operations_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (InvokeRequired)
            {
                BeginInvoke(new ListChangedEventHandler(Operations_ListChanged), sender, e);
                return;
            }
            // Rows of filtered operations are hidden (the current row cannot be hidden, so the
            // current cell is dropped first).
            foreach (DataGridViewRow row in gridOperations.Rows)
            {
                Operation operation = row.DataBoundItem as Operation;
                if (operation != null && row.Visible == operation.Filtered)
                {
                    if (gridOperations.CurrentCell != null && gridOperations.CurrentCell.RowIndex == row.Index)
                    {
                        gridOperations.CurrentCell = null;
                    }
                    row.Visible = !operation.Filtered;
                }
            }
        }

        private void UpdateSelection()
        {
            _updatingSelection = true;
            Operation selected = _manager.SelectedOperation;
            gridOperations.ClearSelection();
            foreach (DataGridViewRow row in gridOperations.Rows)
            {
                if (row.DataBoundItem == selected && selected != null && row.Visible)
                {
                    row.Selected = true;
                    gridOperations.FirstDisplayedScrollingRowIndex = row.Index;
                }
            }
            _updatingSelection = false;
        }

        private void gridOperations_SelectionChanged(object sender, EventArgs e)
        {
            if (_updatingSelection || _manager == null)
            {
                return;
            }
            _manager.SelectedOperation = gridOperations.SelectedRows.Count > 0 ? gridOperations.SelectedRows[0].DataBoundItem as Operation : null;
        }

        private void gridOperations_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (_manager == null || e.RowIndex < 0)
            {
                return;
            }
            Operation operation = gridOperations.Rows[e.RowIndex].DataBoundItem as Operation;
            if (operation == null || string.IsNullOrEmpty(operation.Identifier))
            {
                return;
            }
            if ((_manager.EnabledActions & EnabledActions4CashDeskWindowEnum.EditOperation) == EnabledActions4CashDeskWindowEnum.EditOperation)
            {
                _manager.EditOperation(operation.Identifier);
            }
            else
            {
                _manager.ShowOperationDetails(operation.Identifier);
            }
        }

        private void gridOperations_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            CustomText text = e.Value as CustomText;
            if (text == null)
            {
                return;
            }
            e.Value = text.Text;
            if (text.Font != null)
            {
                e.CellStyle.Font = text.Font;
            }
            e.CellStyle.ForeColor = text.Color;
            Operation operation = gridOperations.Rows[e.RowIndex].DataBoundItem as Operation;
            if (operation != null && operation.Status != OperationStatusEnum.Indifferent)
            {
                // Operations being issued are shown in grey.
                e.CellStyle.ForeColor = SystemColors.GrayText;
            }
            e.FormattingApplied = true;
        }

        private void panelTransaction_Click(object sender, EventArgs e)
        {
            if (_manager == null || _manager.SelectedOperation == null || string.IsNullOrEmpty(_manager.SelectedOperation.TransactionIdentifier))
            {
                return;
            }
            _manager.ShowTransactionDetails(_manager.SelectedOperation.TransactionIdentifier);
        }

        private void panelCurrentOperation_Click(object sender, EventArgs e)
        {
            if (_manager != null && (_manager.EnabledActions & EnabledActions4CashDeskWindowEnum.AddCurrentOperation) == EnabledActions4CashDeskWindowEnum.AddCurrentOperation)
            {
                _manager.AddCurrentOperation();
            }
        }

        #endregion

        #region Timers and status band

        private void timerChannel_Tick(object sender, EventArgs e)
        {
            if (_manager != null)
            {
                UpdateServersStatus(_manager.GetServersStatus());
            }
        }

        /// <summary>
        /// Once a minute: when the day change time (DayChangeTimeSpan after midnight) was passed
        /// since the last check, the manager changes the day.
        /// </summary>
        private void timerDayChange_Tick(object sender, EventArgs e)
        {
            if (_manager == null)
            {
                return;
            }
            DateTime now = DateTime.Now;
            DateTime dayChange = now.Date + _manager.DayChangeTimeSpan;
            if (dayChange > now)
            {
                dayChange = dayChange.AddDays(-1);
            }
            bool passed = _lastDayChangeCheck < dayChange && dayChange <= now;
            _lastDayChangeCheck = now;
            if (passed)
            {
                _manager.DoDayChange();
            }
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                timerChannel.Stop();
                timerDayChange.Stop();
                TouchScreenExtension.Remove(gridOperations);
                // The action pad belongs to the manager.
                panelActionPad.Controls.Clear();
                Manager = null;
            }
            base.Dispose(disposing);
        }

        private static Label NewLabel(string name, ContentAlignment alignment, DockStyle dock)
        {
            Label label = new Label();
            label.Name = name;
            label.AutoSize = false;
            label.AutoEllipsis = true;
            label.TextAlign = alignment;
            label.Dock = dock;
            label.Height = 24;
            label.BackColor = Color.Transparent;
            return label;
        }

        private void InitializeComponent()
        {
            this.statusChannel = new StatusChannel();
            this.gridOperations = new DataGridView();
            this.panelCurrentOperation = new Panel();
            this.panelTransaction = new Panel();
            this.pictureBoxTransaction = new PictureBox();
            this.panelConnection = new Panel();
            this.pictureBoxLogo = new PictureBox();
            this.panelLight = new Panel();
            this.panelActionPad = new Panel();
            this.timerChannel = new Timer();
            this.timerDayChange = new Timer();
            this.labelCurrentOperationQuantity = NewLabel("labelCurrentOperationQuantity", ContentAlignment.MiddleLeft, DockStyle.Left);
            this.labelCurrentOperationData1stLine = NewLabel("labelCurrentOperationData1stLine", ContentAlignment.MiddleLeft, DockStyle.Top);
            this.labelCurrentOperationData2ndLine = NewLabel("labelCurrentOperationData2ndLine", ContentAlignment.MiddleLeft, DockStyle.Top);
            this.labelCurrentOperationData3rdLine = NewLabel("labelCurrentOperationData3rdLine", ContentAlignment.MiddleLeft, DockStyle.Top);
            this.labelCurrentOperationData4thLine = NewLabel("labelCurrentOperationData4thLine", ContentAlignment.MiddleLeft, DockStyle.Top);
            this.labelCurrentOperationUnitPrice = NewLabel("labelCurrentOperationUnitPrice", ContentAlignment.MiddleRight, DockStyle.Top);
            this.labelCurrentOperationPrice = NewLabel("labelCurrentOperationPrice", ContentAlignment.MiddleRight, DockStyle.Top);
            this.labelEndTransaction = NewLabel("labelEndTransaction", ContentAlignment.MiddleLeft, DockStyle.Top);
            this.labelB2BCustomerInfo = NewLabel("labelB2BCustomerInfo", ContentAlignment.MiddleLeft, DockStyle.Top);
            this.labelTransactionAmount = NewLabel("labelTransactionAmount", ContentAlignment.MiddleRight, DockStyle.Fill);
            this.labelConnection1stLine = NewLabel("labelConnection1stLine", ContentAlignment.MiddleLeft, DockStyle.Top);
            this.labelConnection2ndLine = NewLabel("labelConnection2ndLine", ContentAlignment.MiddleLeft, DockStyle.Top);
            ((ISupportInitialize)(this.gridOperations)).BeginInit();
            this.SuspendLayout();

            // status band on top
            this.statusChannel.Dock = DockStyle.Top;
            this.statusChannel.Height = 60;
            this.statusChannel.Name = "statusChannel";
            this.statusChannel.TextTopRightClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataTopRight(); };
            this.statusChannel.TextMiddleLeftClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataMiddleLeft(); };
            this.statusChannel.TextMiddleRightClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataMiddleRight(); };
            this.statusChannel.TextBottomClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataBottom(); };
            this.statusChannel.StatusImageAClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataStatusImageA(); };
            this.statusChannel.StatusImageBClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataStatusImageB(); };
            this.statusChannel.StatusImageCClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataStatusImageC(); };
            this.statusChannel.StatusImageDClicked += (sender, e) => { if (_manager != null) _manager.ShowWholeInformationDataStatusImageD(); };

            // connection lines, logo and light, on the right of the top
            this.panelConnection.Dock = DockStyle.Top;
            this.panelConnection.Height = 52;
            this.panelConnection.Name = "panelConnection";
            this.pictureBoxLogo.Dock = DockStyle.Right;
            this.pictureBoxLogo.Width = 120;
            this.pictureBoxLogo.SizeMode = PictureBoxSizeMode.Zoom;
            this.pictureBoxLogo.Name = "pictureBoxLogo";
            this.panelLight.Dock = DockStyle.Right;
            this.panelLight.Width = 16;
            this.panelLight.Name = "panelLight";
            this.panelConnection.Controls.Add(this.labelConnection2ndLine);
            this.panelConnection.Controls.Add(this.labelConnection1stLine);
            this.panelConnection.Controls.Add(this.panelLight);
            this.panelConnection.Controls.Add(this.pictureBoxLogo);

            // action pad at the bottom
            this.panelActionPad.Dock = DockStyle.Bottom;
            this.panelActionPad.Height = 300;
            this.panelActionPad.Name = "panelActionPad";

            // current operation above the action pad
            this.panelCurrentOperation.Dock = DockStyle.Bottom;
            this.panelCurrentOperation.Height = 150;
            this.panelCurrentOperation.Name = "panelCurrentOperation";
            this.panelCurrentOperation.BorderStyle = BorderStyle.FixedSingle;
            this.labelCurrentOperationQuantity.Width = 90;
            this.panelCurrentOperation.Controls.Add(this.labelCurrentOperationPrice);
            this.panelCurrentOperation.Controls.Add(this.labelCurrentOperationUnitPrice);
            this.panelCurrentOperation.Controls.Add(this.labelCurrentOperationData4thLine);
            this.panelCurrentOperation.Controls.Add(this.labelCurrentOperationData3rdLine);
            this.panelCurrentOperation.Controls.Add(this.labelCurrentOperationData2ndLine);
            this.panelCurrentOperation.Controls.Add(this.labelCurrentOperationData1stLine);
            this.panelCurrentOperation.Controls.Add(this.labelCurrentOperationQuantity);
            this.panelCurrentOperation.Click += new EventHandler(this.panelCurrentOperation_Click);

            // transaction total between list and current operation
            this.panelTransaction.Dock = DockStyle.Bottom;
            this.panelTransaction.Height = 56;
            this.panelTransaction.Name = "panelTransaction";
            this.pictureBoxTransaction.Dock = DockStyle.Left;
            this.pictureBoxTransaction.Width = 48;
            this.pictureBoxTransaction.SizeMode = PictureBoxSizeMode.Zoom;
            this.pictureBoxTransaction.Name = "pictureBoxTransaction";
            this.panelTransaction.Controls.Add(this.labelTransactionAmount);
            this.panelTransaction.Controls.Add(this.labelB2BCustomerInfo);
            this.panelTransaction.Controls.Add(this.labelEndTransaction);
            this.panelTransaction.Controls.Add(this.pictureBoxTransaction);
            this.panelTransaction.Click += new EventHandler(this.panelTransaction_Click);

            // list of the operations fills the rest
            this.gridOperations.Dock = DockStyle.Fill;
            this.gridOperations.Name = "gridOperations";
            this.gridOperations.ReadOnly = true;
            this.gridOperations.AllowUserToAddRows = false;
            this.gridOperations.AllowUserToDeleteRows = false;
            this.gridOperations.AllowUserToResizeRows = false;
            this.gridOperations.MultiSelect = false;
            this.gridOperations.RowHeadersVisible = false;
            this.gridOperations.ColumnHeadersVisible = false;
            this.gridOperations.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.gridOperations.BackgroundColor = SystemColors.Window;
            this.gridOperations.BorderStyle = BorderStyle.None;
            this.gridOperations.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            this.gridOperations.SelectionChanged += new EventHandler(this.gridOperations_SelectionChanged);
            this.gridOperations.CellDoubleClick += new DataGridViewCellEventHandler(this.gridOperations_CellDoubleClick);
            this.gridOperations.CellFormatting += new DataGridViewCellFormattingEventHandler(this.gridOperations_CellFormatting);

            this.timerChannel.Interval = 10000;
            this.timerChannel.Tick += new EventHandler(this.timerChannel_Tick);
            this.timerDayChange.Interval = 60000;
            this.timerDayChange.Tick += new EventHandler(this.timerDayChange_Tick);

            // docking order: the fill control is added first so it takes what the others leave
            this.Controls.Add(this.gridOperations);
            this.Controls.Add(this.panelTransaction);
            this.Controls.Add(this.panelCurrentOperation);
            this.Controls.Add(this.panelActionPad);
            this.Controls.Add(this.panelConnection);
            this.Controls.Add(this.statusChannel);
            this.Name = "CashDeskControl";
            this.Size = new Size(1016, 734);
            ((ISupportInitialize)(this.gridOperations)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
