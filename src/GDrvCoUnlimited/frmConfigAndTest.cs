/*
 * Configuration and test dialog for a coder driver. The first tab edits a GParam of reading and
 * recycle flags, which is loaded from the driver's _config and saved back on OK or to a .cfg file.
 * The second tab runs device operations: transport, read, print, erase, barcode reading, head
 * cleaning and firmware loading, and logs the results in txtDisplay. Most test handlers run in the
 * same order: a wait cursor, CheckStatus to connect and refresh button states, GetTicket to bring
 * a ticket in, the device call, then a logged result or a logged exception. UpdateTestPrintFrame
 * derives which buttons are enabled from the selected TicketSource.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Text;
using System.Windows.Forms;
using System.IO;

using GBasic;
using GData;
using GKDLibCS;
using GDevice;
using GUI;
using GSDControl;
using TorvoZo.Communications;
using TorvoZo.Devices;
using GSDKeyD;
using static TorvoZo.Devices.Co460;
using TransportOptions = TorvoZo.Devices.Co460.TransportOptions;
using GConfig = GBasic.GConfig;

namespace GDrvCoUnlimited
{
    public partial class frmConfigAndTest : Form
    {
        /// <summary>
        /// Set only by the driver constructor. Load dereferences it, so a form built with the
        /// parameterless constructor cannot be loaded.
        /// </summary>
        private GGDrvCoUnlimited _printerDriver;
        /// <summary>
        /// Tray count derived from the printer type: 3, 1, or 0 for any other type. Load uses it to
        /// hide recycle-stack checkboxes.
        /// </summary>
        private int _nbTrays;
        /// <summary>
        /// Becomes true the first time the tests tab is shown, so the combo boxes are reset to
        /// index 0 only once and later user choices are kept.
        /// </summary>
        bool bPrintTestTabAlreadyShown;

        /// <summary>
        /// Builds the designer controls only.
        /// </summary>
        public frmConfigAndTest()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Chained to this() so the controls exist before the tab page and cmdOK are touched below.
        /// </summary>
        public frmConfigAndTest(GGDrvCoUnlimited printerDriver, bool allowConfig)
            : this()
        {
            _printerDriver = printerDriver;

            switch (_printerDriver.Printer.PrinterTypeCode)
            {
                case GDevice.GDeclaration.EPrinterType.EPTCoUnlimited3S:
                    _nbTrays = 3;
                    break;
                case GDevice.GDeclaration.EPrinterType.EPTCoUnlimited1S:
                    _nbTrays = 1;
                    break;
                default:
                    _nbTrays = 0;
                    break;
            }

            // Without config rights the Parameters tab is removed and OK is disabled. The dialog
            // can then only be left by Cancel, so the config is never saved from here.
            if (!allowConfig)
            {
                SSTab1.TabPages.Remove(_SSTab1_TabPage0);
                cmdOK.Enabled = false;
            }
        }

        /// <summary>
        /// Messages for this form live in group 1 and are looked up by the integer value of
        /// MsgEnum.
        /// </summary>
        private string FindMsg(MsgEnum msg)
        {
            return GGlobal.MMessage.FindMessage(1, (int)msg);
        }

        /// <summary>
        /// Replaces designer placeholder texts with translated strings. Must run before any control
        /// text is used as a label by DisplayResultMessage or DisplayDone.
        /// </summary>
        private void LoadMessages()
        {
            cmdOK.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK);
            cmdCancel.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel);
            cmdClear.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear);

            Text = FindMsg(MsgEnum.Title);

            cmdVersions.Text = FindMsg(MsgEnum.DisplayFirmwareVersion);
            cmdDefault.Text = FindMsg(MsgEnum.LoadDefaultValues);

            chkMetamorphosis.Text = FindMsg(MsgEnum.Metamorphosis);
            lblPrintStrobe.Text = FindMsg(MsgEnum.StrobePrint);
            lblEraseStrobe.Text = FindMsg(MsgEnum.StrobeErase);
            lblFastEraseStrobe.Text = FindMsg(MsgEnum.StrobeFastErase); 
            lblEraseLength.Text = FindMsg(MsgEnum.EraseLength);
            lblPressure.Text = FindMsg(MsgEnum.lblPressure);
            
            cmdLoadFirmware.Text = FindMsg(MsgEnum.cmdLoadFirmware);

            fraTest.Text = FindMsg(MsgEnum.fraPrintTest);
            lblSource.Text = FindMsg(MsgEnum.lblSource);
            cmdPrintTest.Text = FindMsg(MsgEnum.cmdPrint);
            cmdErase.Text = FindMsg(MsgEnum.cmdErase);
            cmdEject.Text = FindMsg(MsgEnum.cmdEject);
            cmdRead.Text = FindMsg(MsgEnum.cmdRead);
            cmdReadAll.Text = FindMsg(MsgEnum.cmdReadAll);
            cmdScanHardware.Text = FindMsg(MsgEnum.cmdScanHardware);
            cmdReadBarCode.Text = FindMsg(MsgEnum.cmdReadBarcode);

            cmdCleanHead.Text = FindMsg(MsgEnum.cmdCleanHead);

            fraAutoRecycle.Text = FindMsg(MsgEnum.fraAutoRecycle);
            chkDeleteExpiredLevels.Text = FindMsg(MsgEnum.chkDeleteExpiredLevels);
            chkReadInfraredBarCode.Text = FindMsg(MsgEnum.chkReadInfraredBarCode);
            chkHiSpeedEject.Text = FindMsg(MsgEnum.chkHiSpeedEject);

            _SSTab1_TabPage0.Text = FindMsg(MsgEnum.tabParameters);
            _SSTab1_TabPage1.Text = FindMsg(MsgEnum.tabTests);

            cmdLoadFrom.Text = FindMsg(MsgEnum.cmdLoadFrom);
            cmdSaveAs.Text = FindMsg(MsgEnum.cmdSaveAs);

            // Recycle checkboxes reuse the TicketSource labels, so they read the same as the
            // matching entries in the source combo.
            chkRecycleUp.Text = TicketSource.GetMessage(TransportPosition.RecycleUp);
            chkRecycleFront.Text = TicketSource.GetMessage(TransportPosition.External);
            chkRecycleStack1.Text = TicketSource.GetMessage(TransportPosition.Stack1);
            chkRecycleStack2.Text = TicketSource.GetMessage(TransportPosition.Stack2);
            chkRecycleStack3.Text = TicketSource.GetMessage(TransportPosition.Stack3);

            // The log's save button reuses the cmdSaveAs message.
            cmdSaveLogAs.Text = FindMsg(MsgEnum.cmdSaveAs);
        }

        #region Trace
        /// <summary>
        /// Moving the selection to the end and replacing SelectedText appends the line without
        /// rewriting the existing text. Each message is ended with CRLF.
        /// </summary>
        public void Display(string msg)
        {
            txtDisplay.SelectionStart = txtDisplay.Text.Length;
            txtDisplay.SelectedText = msg + "\r\n";
        }
        public void ClearDisplay()
        {
            txtDisplay.ResetText();
        }
        /// <summary>
        /// Formats with string.Format first. For example "\t{0,-25}: {1}" pads the name to 25
        /// characters before the colon.
        /// </summary>
        public void Display(string format, params object[] args)
        {
            Display(string.Format(format, args));
        }
        #endregion Trace

        /// <summary>
        /// The config is read into a GParam before anything else, and its values are applied at the
        /// very end. The source list is built only from hardware the driver reports as present.
        /// </summary>
        private void frmConfigAndTest_Load(object sender, EventArgs e)
        {
            GParam ParamCfg = new GParam(_printerDriver._config);
            LoadMessages();

            // External is always added first, so selecting index 0 in InitPrintTestTab always
            // finds an item.
            cmbSource.Items.Add(new TicketSource(TransportPosition.External));
            // The upper recycle source is listed when its utilisation bit is present or when the
            // printer type is CoderUnlimitedRecycler.
            if (_printerDriver.IsPresent(UtilisationBits.RecycleUpper) || _printerDriver.Printer.PrinterType.Code == GDevice.GDeclaration.EPrinterType.CoderUnlimitedRecycler)
                cmbSource.Items.Add(new TicketSource(TransportPosition.RecycleUp));
            if (_printerDriver.IsPresent(UtilisationBits.Printer1))
                cmbSource.Items.Add(new TicketSource(TransportPosition.Paper1));
            if (_printerDriver.IsPresent(UtilisationBits.Printer2))
                cmbSource.Items.Add(new TicketSource(TransportPosition.Paper2));
    		// When IsPresent(Stack1, Stack3) holds, only Stack1 is listed. Otherwise
    		// IsPresent(Stack3, Stack3) adds all three stacks.
    		if (_printerDriver.IsPresent(UtilisationBits.Stack1, UtilisationBits.Stack3))
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack1));
            else if (_printerDriver.IsPresent(UtilisationBits.Stack3, UtilisationBits.Stack3))
            {
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack1));
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack2));
                cmbSource.Items.Add(new TicketSource(TransportPosition.Stack3));
            }

            // Each item carries its own TestEnum, so this order only sets the display order and
            // makes Version the default at index 0.
            cmbPrintTest.Items.Add(new TestPattern(TestPattern.TestEnum.Version));
            cmbPrintTest.Items.Add(new TestPattern(TestPattern.TestEnum.Black));
            cmbPrintTest.Items.Add(new TestPattern(TestPattern.TestEnum.Geometry));
            
            // If the Parameters tab was removed, index 0 is the tests tab. In that case the Shown
            // handler performs the tests-tab initialisation.
            SSTab1.SelectedIndex = 0;

            // True means the strobe and pressure controls start at their CoderSetting defaults
            // rather than at their current values.
            InitStrobeSettings(true);

            // With 3 trays all stack boxes stay visible. With 1 tray only Stack1 is shown, and
            // with 0 trays none are.
            if (_nbTrays != 3)  // CU-S
            {
                if (_nbTrays == 0)
                    chkRecycleStack1.Visible = false;

                chkRecycleStack2.Visible = false;
                chkRecycleStack3.Visible = false;
            }

            chkHiSpeedEject.Visible = _printerDriver.IsCoderUnlimited1Sor3S;

            // Hidden checkboxes still receive their saved values, and GetParamValues writes them
            // back unchanged.
            ApplyValues(ParamCfg);
        }


        /// <summary>
        /// Covers a form that opens with the tests tab already selected, where SelectedIndexChanged
        /// never fires.
        /// </summary>
        private void frmConfigAndTest_Shown(object sender, EventArgs e)
        {
            InitPrintTestTab();
        }

        private void SSTab1_SelectedIndexChanged(object sender, EventArgs e)
        {
            InitPrintTestTab();
        }

        /// <summary>
        /// Does anything only when the tests tab is selected. CheckStatus runs every time the tab
        /// is shown, so the connection is re-tried and the button states are refreshed.
        /// </summary>
        private void InitPrintTestTab()
        {
            if (SSTab1.SelectedTab == _SSTab1_TabPage1)
            {
                if (!bPrintTestTabAlreadyShown)
                {
                    bPrintTestTabAlreadyShown = true;
                    // Setting the index raises cmbSource_SelectedIndexChanged, so
                    // UpdateTestPrintFrame runs with a valid selection.
                    cmbSource.SelectedIndex = 0;
                    cmbPrintTest.SelectedIndex = 0;
                }
                CheckStatus();
            }
        }

        /// <summary>
        /// Copies GParam flags into the checkboxes. Shared by Load, loading from a file and
        /// restoring defaults.
        /// </summary>
        private void ApplyValues(GParam ParamCfg)
        {
            chkDeleteExpiredLevels.Checked = ParamCfg.DeleteExpiredLevels;
            chkReadInfraredBarCode.Checked = ParamCfg.ReadInfraredBarCode;
            chkHiSpeedEject.Checked = ParamCfg.HiSpeedEject;
            chkRecycleUp.Checked = ParamCfg.RecycleUp;
            chkRecycleFront.Checked = ParamCfg.RecycleFront;
            chkRecycleStack1.Checked = ParamCfg.RecycleStack1;
            chkRecycleStack2.Checked = ParamCfg.RecycleStack2;
            chkRecycleStack3.Checked = ParamCfg.RecycleStack3;
        }

        /// <summary>
        /// Only the GParam flags are stored. The strobe, pressure and erase-length values on the
        /// tests tab are not part of GParam and are not saved.
        /// </summary>
        private void cmdOK_Click(object sender, EventArgs e)
        {
            GParam ParamCfg = GetParamValues();
            ParamCfg.Save(_printerDriver._config);

            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Starts from a fresh GParam, so any GParam field not set here keeps the value that
        /// GParam() gives it.
        /// </summary>
        private GParam GetParamValues()
        {
            GParam ParamCfg;

            ParamCfg = new GParam();

            // lecture ======================
            ParamCfg.DeleteExpiredLevels = chkDeleteExpiredLevels.Checked;
            ParamCfg.ReadInfraredBarCode = chkReadInfraredBarCode.Checked;
            ParamCfg.HiSpeedEject = chkHiSpeedEject.Checked;

            // recycling ======================
            ParamCfg.RecycleFront = chkRecycleFront.Checked;
            ParamCfg.RecycleStack1 = chkRecycleStack1.Checked;
            ParamCfg.RecycleStack2 = chkRecycleStack2.Checked;
            ParamCfg.RecycleStack3 = chkRecycleStack3.Checked;
            ParamCfg.RecycleUp = chkRecycleUp.Checked;

            return ParamCfg;
        }

        /// <summary>
        /// Single read with full detail (serialOnly false). Afterwards a ticket from any source
        /// other than RecycleUp is moved from In back to External rather than cleaned out.
        /// </summary>
        private void cmdRead_Click(object sender, EventArgs e)
        {
            using (new WaitCursor(this))
            {
                if (!CheckStatus()) return;

                if (!GetTicket()) return;

                ReadAndDisplayKC(IsSourceExternal(), false);
                EjectTicketIfNonExternal(false);
            }
        }

        /// <summary>
        /// UpdateTestPrintFrame enables this button only for stack sources. The loop therefore
        /// fetches and reads tickets until GetTicket fails (its error is logged) or the eject
        /// fails. Each iteration prints only the descriptor line.
        /// </summary>
        private void cmdReadAll_Click(object sender, EventArgs e)
        {
            using (new WaitCursor(this))
            {
                if (!CheckStatus()) return;

                ClearDisplay();

                // The current checkbox parameters are sent to the device before the loop. A
                // failure here is logged but does not stop the loop.
                SendConfiguration();

                while (GetTicket()) 
                {
                    ReadAndDisplayKC(IsSourceExternal(), true);
                    if (!EjectTicketIfNonExternal(true))
                        break;
                }
            }
        }

        /// <summary>
        /// Brings a ticket in, then erases it with the tests-tab parameters, with External as the
        /// transport position. Only failures are logged; there is no success message.
        /// </summary>
        private void cmdErase_Click(object sender, EventArgs e)
        {
            using (WaitCursor wait = new WaitCursor(this))
            {
                if (!CheckStatus()) return;

                if (!GetTicket()) return;
                PrintParameters pp = GetPrintParameters();

                try { _printerDriver.EraseTicketThermoRewrite(pp, TransportPosition.External); }
                catch (Exception ee) { HandleException(ee); return; }
            }
        }

        /// <summary>
        /// True selects the CleanOut path to Out, and its failures are logged.
        /// </summary>
        private void cmdEject_Click(object sender, EventArgs e)
        {
            using (new WaitCursor(this))
            {
                if (!CheckStatus()) return;
                EjectTicket(true);
            }
        }

        /// <summary>
        /// Load adds only TicketSource items to cmbSource, so the cast matches every entry.
        /// </summary>
        private TicketSource GetTicketSource()
        {
            return (TicketSource)cmbSource.SelectedItem;
        }

        /// <summary>
        /// True only when the selected source is RecycleUp. For that source GetTicket skips
        /// transport, EjectTicketIfNonExternal skips ejection, and the read uses bExternal true.
        /// </summary>
        private bool IsSourceExternal()
        {
            return GetTicketSource().Source == TransportPosition.RecycleUp;
        }

        /// <summary>
        /// Moves a ticket from the selected source to In. Paper sources use the Leporello transport
        /// option and all others use Normal. Returns false after logging if the transport throws.
        /// </summary>
        private bool GetTicket()
        {
            if (IsSourceExternal())
                return true;

            TicketSource src = GetTicketSource();
            TransportPosition source = src.Source;
            TransportOptions transportOption = src.IsLeporello ? TransportOptions.Leporello : TransportOptions.Normal;

            try
            {
                _printerDriver.co460.Transport(source, TransportPosition.In, transportOption);
            }
            catch (Exception ee)
            {
                HandleException(ee);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Brings a ticket in, starts a data download from In to External, draws the selected
        /// pattern, then writes the card. Only three fields of the PrintParameters are passed to
        /// WriteCard.
        /// </summary>
        private void cmdPrintTest_Click(object sender, EventArgs e)
        {
            using (WaitCursor wait = new WaitCursor(this))
            {
                if (!CheckStatus()) return;

                if (!GetTicket()) return;
                PrintParameters pp = GetPrintParameters();

                TestPattern.TestEnum testType = ((TestPattern)cmbPrintTest.SelectedItem).Type;

                // Metamorphose coding is chosen only when the simultaneous print and erase box is
                // checked.
                CodingOptions codingOptions = CodingOptions.Normal;
                if (chkMetamorphosis.Checked)
                    codingOptions = CodingOptions.Metamorphose;

                try
                {
                    _printerDriver.co460.StartTicketDataDownload(TransportPosition.In, TransportPosition.External, SensorFlags.None, PrintOptions.None);
                    _printerDriver.co460.DrawTestPattern((byte)testType);
                    // The int values are cast to byte without a range check, so only their low 8
                    // bits are sent. For example 300 would become 44. The CoderSetting ranges set
                    // in InitNumericUpDown keep the controls within their limits.
                    _printerDriver.co460.WriteCard(SensorFlags.None, codingOptions, CodingErrorOption.Normal, (byte)pp.HeatingTime, (byte)pp.Pressure, (byte)pp.FastEraseTime);
                }
                catch (Exception ee) { HandleException(ee); return; }
            }
        }

        /// <summary>
        /// Packs the tests-tab controls in constructor order. Casting a decimal to int truncates,
        /// and the increments of 1 and 5 keep the values whole.
        /// </summary>
        private GData.PrintParameters GetPrintParameters()
        {
            GData.PrintParameters pp = new GData.PrintParameters(
                chkMetamorphosis.Checked,
                (int)updPrintStrobe.Value,
                (int)updEraseStrobe.Value,
                (int)updFastEraseStrobe.Value,
                (int)updPressure.Value,
                (int)updEraseLength.Value);
            return pp;
        }

        private void cmdVersions_Click(object sender, EventArgs e)
        {
            using (new WaitCursor(this))
            {
                if (!CheckStatus()) return;

                Display(_printerDriver.GetVersionString());
            }
        }

        /// <summary>
        /// After the rescan, the version string is logged and the button states are recomputed from
        /// the new hardware bits. The source list itself is not rebuilt. A success line is logged
        /// only if nothing threw.
        /// </summary>
        private void cmdScanHardware_Click(object sender, EventArgs e)
        {
            using (new WaitCursor(this))
            {
                if (!CheckStatus()) return;
                try 
                {
                    _printerDriver.RescanUtilisation();
                    Display(_printerDriver.GetVersionString());
                    UpdateTestPrintFrame();
                }
                catch (Exception ee) { HandleException(ee); return; }
            }

            DisplayResultMessage(sender, true);
        }

        /// <summary>
        /// The wait cursor covers only the status check, so the file dialog shows the normal
        /// cursor.
        /// </summary>
        private void cmdLoadFirmware_Click(object sender, EventArgs e)
        {
            using (new WaitCursor(this))
                if (!CheckStatus()) return;

            OpenFileDialog firmwareFileDialog = new OpenFileDialog();
            firmwareFileDialog.Filter = _printerDriver.GetFirmwareFilenameFilter();

            // setting the file selection dialog box initial directory
            firmwareFileDialog.InitialDirectory = _printerDriver.Printer.PrinterType.GetFirmwareUpdateDirectory();

            //opening the file selection box
            if (firmwareFileDialog.ShowDialog() != DialogResult.OK)
                return;

            // Repaints the form after the file dialog closes and before the blocking update
            // starts.
            Refresh();

            bool bUpdate;
            using (WaitCursor wait = new WaitCursor(this))
            {
                bUpdate = frmFirmwareUpdate.UpdateSingleFirmware(
                    _printerDriver, new GFirmwareUpdate(firmwareFileDialog.FileName));

                DisplayResultMessage(sender, bUpdate);
            }
        }

        /// <summary>
        /// The BLLCo460 wrapper is disposed at the end of the using block, before anything is
        /// displayed. A read error is logged and false is returned. Otherwise the descriptor with
        /// its Luhn number is logged first; full mode then adds each serial-number property and one
        /// "Level" line per directory entry.
        /// </summary>
        private bool ReadAndDisplayKC(bool bExternal, bool serialOnly)
        {
            GKDLibCS.Directory d;
            using (BLLCo460 dev = new BLLCo460(_printerDriver.co460))
            {
                try
                {
                    d = dev.ReadDirectory(BLLDevice.MakeReadingUnit(bExternal), GAccessControl.GetBllReadFlags());
                }
                catch (Exception ee)
                {
                    Display(new DevStatusAndInfo(ee).ToString());
                    return false;
                }
            }

            Display(d.Descriptor.ToStringWithLuhnNumber());
            if (!serialOnly)
            {
                foreach (DisplayProperty info in GKDEncode.GetSerialNumberInfo(d))
                    Display("\t{0,-25}: {1}", info.Name, info.Value);
                foreach (DirectoryEntry entry in d.Entries)
                    Display("  Level {0}: {1} - {2}", entry.LayerNumber, entry.ApplicationNumber, entry.CompanyNumber);
            }

            return true;
        }

        private void DisplayResultMessage(object sender, bool success)
        {
            DisplayResultMessage(sender, success, null);
        }

        /// <summary>
        /// Builds a line such as "&lt;button text&gt; : &lt;Succeeded|Failed&gt;" from the cleaned
        /// control text and appends " - info" when info is non-empty. A sender that is not a
        /// Control produces no output.
        /// </summary>
        private void DisplayResultMessage(object sender, bool success, string info)
        {
            Control ctrl = sender as Control;
            if (ctrl == null) return;

            string str = GGlobal.GU.Translator.GetCleanMessage(ctrl.Text) + " : "
                + GGlobal.GU.Translator.GetGlobalMessage(success ? GUI.GDeclaration.EGGUIDglobalMessages.EGUSucceeded : GUI.GDeclaration.EGGUIDglobalMessages.EGUFailed);
            if (!string.IsNullOrEmpty(info))
                str += " - " + info;

            Display(str);
        }

        /// <summary>
        /// Same prefix as DisplayResultMessage, followed by the form's Done message.
        /// </summary>
        private void DisplayDone(object sender)
        {
            Control ctrl = sender as Control;
            if (ctrl == null) return;

            Display(GGlobal.GU.Translator.GetCleanMessage(ctrl.Text) + " : " + FindMsg(MsgEnum.Done));
        }

        /// <summary>
        /// Always clears the log. Only when both Ctrl and Alt are held (the mask must equal both
        /// bits) does it also reconnect the coder with argument 3 and clear the device permission
        /// table. Each step logs its own outcome, and a failure stops at that step.
        /// </summary>
        private void cmdClear_Click(object sender, EventArgs e)
        {
            ClearDisplay();

            if ((Control.ModifierKeys & (Keys.Control | Keys.Alt)) == (Keys.Control | Keys.Alt))
            {
                // Reset the access to the card
                try
                {
                    _printerDriver.ConnectCoder(3);
                }
                catch (Exception ex)
                {
                    Display("Connection failed: " + ex.Message);
                    return;
                }

                try
                {
                    _printerDriver.co460.Bll4Device.ClearPermissionTable();
                }
                catch (Exception ex)
                {
                    Display("ClearPermissionTable failed: " + ex.Message);
                    return;
                }

                Display("ClearPermissionTable: Success");
                return;
            }
        }

        /// <summary>
        /// Five round trips from External to In and back, ten transports in all. Any failure aborts
        /// the rest and is logged, and Done is shown only after all ten.
        /// </summary>
        private void cmdCleanHead_Click(object sender, EventArgs e)
        {
            using (WaitCursor wait = new WaitCursor(this))
            {
                if (!CheckStatus()) return;

                try
                {
                    for (int i = 0; i < 5; i++)
                    {
                        _printerDriver.co460.Transport(TransportPosition.External, TransportPosition.In);
                        _printerDriver.co460.Transport(TransportPosition.In, TransportPosition.External);
                    }
                }
                catch (Exception ee) { HandleException(ee); return; }

                DisplayDone(sender);
            }
        }

        /// <summary>
        /// A RecycleUp source counts as ejected without any device call.
        /// </summary>
        private bool EjectTicketIfNonExternal(bool withEjection)
        {
            if (IsSourceExternal())
                return true;

            return EjectTicket(withEjection);
        }

        /// <summary>
        /// With withEjection the ticket is cleaned out to Out and failures are logged. Without it
        /// the ticket is moved from In back to External, and failures are not logged, only reported
        /// as false.
        /// </summary>
        private bool EjectTicket(bool withEjection)
        {
            try
            {
                if (withEjection)
                    _printerDriver.co460.CleanOut(TransportPosition.Out, CleanOutOptions.None);
                else
                    _printerDriver.co460.Transport(TransportPosition.In, TransportPosition.External, TransportOptions.Normal);
            }
            catch (Exception ee) { if (withEjection) HandleException(ee); return false; }

            return true;
        }

        private void cmbSource_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateTestPrintFrame();
        }

        /// <summary>
        /// Worked cases: for Paper1, isPrinterPresent is false, so both read buttons are disabled
        /// and the thermo-rewrite controls are off, while print stays enabled. For Stack2 with the
        /// coder present, everything is enabled except barcode reading, which needs External. For
        /// RecycleUp, print is disabled and read is enabled.
        /// </summary>
        private void UpdateTestPrintFrame()
        {
            TicketSource src = GetTicketSource();
            TransportPosition source = src.Source;
            bool isInternal = source == TransportPosition.RecycleUp;
            bool isPaper = source == TransportPosition.External;
            bool isPrinterPresent;
            switch (source)
            {
                case TransportPosition.Paper1:
                case TransportPosition.Paper2:
                    isPrinterPresent = false;
                    break;
                case TransportPosition.RecycleUp:
                    isPrinterPresent = true;
                    break;
                default:
                    // For External and stack sources, reading needs the coder bit or the recycler
                    // printer type.
                    isPrinterPresent = _printerDriver.IsPresent(UtilisationBits.Coder) || _printerDriver.Printer.PrinterType.Code == GDevice.GDeclaration.EPrinterType.CoderUnlimitedRecycler;
                    break;
            }

            cmdPrintTest.Enabled = !isInternal;
            cmdErase.Enabled = src.IsThermoRewrite;
            cmdReadAll.Enabled = isPrinterPresent
                && (source == TransportPosition.Stack1 || source == TransportPosition.Stack2 || source == TransportPosition.Stack3);
            cmdRead.Enabled = isPrinterPresent;
            cmdReadBarCode.Visible = _printerDriver.IsBarCodeReaderPresent;
            cmdReadBarCode.Enabled = isPaper;
            chkMetamorphosis.Enabled = src.IsThermoRewrite;
            lblEraseLength.Enabled = src.IsThermoRewrite;
            updEraseLength.Enabled = src.IsThermoRewrite;
            lblEraseStrobe.Enabled = src.IsThermoRewrite;
            updEraseStrobe.Enabled = src.IsThermoRewrite;
            // Unchecking raises chkMetamorphosis_CheckedChanged, which rebuilds the strobe ranges
            // while keeping values that still fit.
            if (!src.IsThermoRewrite)
                chkMetamorphosis.Checked = false;
        }

        /// <summary>
        /// Writes only the GParam flags into a GConfig created on the chosen file. The driver's own
        /// config is untouched.
        /// </summary>
        private void cmdSaveAs_Click(object sender, EventArgs e)
        {
            SaveFileDialog oSaveDlg = new SaveFileDialog();
            oSaveDlg.Filter = "(*.cfg)|*.cfg";
            oSaveDlg.FilterIndex = 1;
            if (oSaveDlg.ShowDialog() != DialogResult.OK) return;

            GConfig ParamCfg = new GConfig(oSaveDlg.FileName, true);
            GParam ParamCfg2;

            ParamCfg2 = GetParamValues();
            ParamCfg2.Save(ParamCfg);
        }

        /// <summary>
        /// The loaded values reach only the checkboxes. They are persisted to the driver config
        /// only if OK is pressed.
        /// </summary>
        private void cmdLoadFrom_Click(object sender, EventArgs e)
        {
            OpenFileDialog oLoadDlg = new OpenFileDialog();
            oLoadDlg.Filter = "(*.cfg)|*.cfg";
            oLoadDlg.FilterIndex = 1;
            if (oLoadDlg.ShowDialog() != DialogResult.OK) return;

            GConfig ParamCfg = new GConfig(oLoadDlg.FileName, true);
            GParam ParamCfg2 = new GParam(ParamCfg);
            ApplyValues(ParamCfg2);
        }

        /// <summary>
        /// Shows the values of a fresh GParam(). Like loading from a file, this has no lasting
        /// effect until OK.
        /// </summary>
        private void cmdDefault_Click(object sender, EventArgs e)
        {
            GParam ParamCfg2 = new GParam();
            ApplyValues(ParamCfg2);
        }

        /// <summary>
        /// Sends the current parameters, then reads barcode data at External without first calling
        /// GetTicket. The finally block moves the ticket from In to External whether the read
        /// succeeded or threw. Each block is cast to Co460BarcodeBlock and its bytes are shown as
        /// ASCII text.
        /// </summary>
        private void cmdReadBarCode_Click(object sender, EventArgs e)
        {
            using (WaitCursor wait = new WaitCursor(this))
            {
                if (!CheckStatus()) return;

                SendConfiguration();

                PhysicalCardDataCollection barCodes;
                try
                {
                    barCodes = _printerDriver.co460.ReadCardData(
                        TransportPosition.External, SensorFlags.BarcodeReader, TorvoZo.Devices.Bll4.ReadFlags.None);
                }
                catch (Exception ee) { HandleException(ee); return; }
                finally { EjectTicket(false); }

                foreach (PhysicalCardData block in barCodes)
                {
                    Co460BarcodeBlock barCode = (Co460BarcodeBlock)block;
                    Display(Encoding.ASCII.GetString(barCode.BlockData));
                }
            }
        }

        /// <summary>
        /// Wraps any exception in DevStatusAndInfo so device errors and other errors are logged the
        /// same way.
        /// </summary>
        private void HandleException(Exception ex)
        {
            DevStatusAndInfo info = new DevStatusAndInfo(ex);
            Display(info.ToString());
        }

        /// <summary>
        /// Connects with argument 1 and refreshes the buttons even when that fails. Only
        /// GDevStateNoConnection blocks the operation; any other non-success status is logged and
        /// the caller continues.
        /// </summary>
        private bool CheckStatus()
        {
            DevStatusAndInfo status = _printerDriver.ConnectCo460(1);
            UpdateTestPrintFrame();
            if (status.Code == GDevice.GDeclaration.ERequestStatus.GDevStateNoConnection)
            {
                Display(status.ToString());
                return false;
            }

            if (status.Code != GDevice.GDeclaration.ERequestStatus.ERSSuccess)
                Display(status.ToString());

            return true;
        }

        /// <summary>
        /// Errors are logged and false is returned. Callers ignore the result and go on.
        /// </summary>
        private bool SendConfiguration()
        {
            GParam ParamCfg = GetParamValues();

            try
            {
                _printerDriver.SendConfiguration(ParamCfg);
            }
            catch (Exception ee) { HandleException(ee); return false; }
            return true;
        }

        /// <summary>
        /// False keeps the current values where they fit the newly chosen ranges.
        /// </summary>
        private void chkMetamorphosis_CheckedChanged(object sender, EventArgs e)
        {
            InitStrobeSettings(false);
        }

        /// <summary>
        /// In metamorphosis mode the print strobe takes its range and default from FastPrintStrobe
        /// instead of PrintStrobe, and the fast-erase controls are enabled only in that mode.
        /// </summary>
        private void InitStrobeSettings(bool bReset)
        {
            bool isMetamorphosis = chkMetamorphosis.Checked;
            updFastEraseStrobe.Enabled = isMetamorphosis;
            lblFastEraseStrobe.Enabled = isMetamorphosis;

            if (isMetamorphosis)
                InitNumericUpDown(updPrintStrobe, GDevice.CoderFamily.CoderUnlimited.FastPrintStrobe, bReset);
            else
                InitNumericUpDown(updPrintStrobe, GDevice.CoderFamily.CoderUnlimited.PrintStrobe, bReset);

            InitNumericUpDown(updEraseStrobe, GDevice.CoderFamily.CoderUnlimited.EraseStrobe, bReset);
            InitNumericUpDown(updFastEraseStrobe, GDevice.CoderFamily.CoderUnlimited.FastEraseStrobe, bReset);
            InitNumericUpDown(updPressure, GDevice.CoderFamily.CoderUnlimited.Pressure, bReset);
        }

        /// <summary>
        /// The value is chosen before the bounds change and then checked against them. For a
        /// setting with min 10, max 100 and default 50, a current 120 becomes 50 and a current 80
        /// stays 80. Minimum and Maximum are set before Value, so the assignment always falls
        /// inside them.
        /// </summary>
        private void InitNumericUpDown(NumericUpDown updown, CoderSetting coderSetting, bool bReset)
        {
            int value;
            if (bReset)
                value = coderSetting.DefaultValue;
            else
                value = (int)updown.Value;
            if (value < coderSetting.MinValue || value > coderSetting.MaxValue)
                value = coderSetting.DefaultValue;

            updown.Minimum = coderSetting.MinValue;
            updown.Maximum = coderSetting.MaxValue;
            updown.Value = value;
        }

        /// <summary>
        /// Proposes a file in the current application path named with the current date as yyyyMMdd.
        /// Write errors go to a message box, not to the log.
        /// </summary>
        private void cmdSaveLogAs_Click(object sender, EventArgs e)
        {
            SaveFileDialog dlgSave = new SaveFileDialog();

            dlgSave.InitialDirectory = GGlobal.GB.GCurrentPath;
            dlgSave.FileName = "Expl_Client_" + DateTime.Now.ToString("yyyyMMdd") + ".txt";
            if (dlgSave.ShowDialog() != DialogResult.OK)
                return;

            try
            {
                File.WriteAllText(dlgSave.FileName, txtDisplay.Text);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Each value is passed as an integer id to FindMessage in group 1, so the explicit numbers
        /// and gaps decide which text each control shows.
        /// </summary>
        private enum MsgEnum
        {
            Title = 0, DisplayFirmwareVersion, LoadDefaultValues, 
            Metamorphosis = 5, StrobePrint = 7, StrobeErase, StrobeFastErase = 10,
            cmdLoadFirmware = 12, fraPrintTest, lblSource, cmdRecycle, cmdPrint, cmdErase, cmdEject, cmdRead, cmdLoadFrom, cmdSaveAs, fraAutoRecycle, chkPreInsert, 
            tabParameters = 24, tabTests, cmdCleanHead,
            EraseLength = 30,
            chkDeleteExpiredLevels = 33,
            cmdReadAll, Done, lblPressure,
            chkReadInfraredBarCode = 38,
            cmdScanHardware,
            cmdReadBarcode,
            chkHiSpeedEject = 41
        }

        /// <summary>
        /// Combo item for a transport position. The ComboBox shows its ToString label, which is
        /// computed once in the constructor.
        /// </summary>
        private class TicketSource
        {
            private TransportPosition _source;
            private string _label;

            public TicketSource(TransportPosition source)
            {
                _source = source;
                _label = GetMessage(source);
            }

            public TransportPosition Source
            {
                get { return _source; }
            }

            /// <summary>
            /// False for RecycleUp, Paper1 and Paper2; true for every other position, such as
            /// External and the stacks. It gates erase and metamorphosis in UpdateTestPrintFrame.
            /// </summary>
            public bool IsThermoRewrite
            {
                get
                {
                    switch (_source)
                    {
                        case TransportPosition.RecycleUp:
                        case TransportPosition.Paper1:
                        case TransportPosition.Paper2:
                            return false;
                    }
                    return true;
                }
            }

            /// <summary>
            /// Only paper sources are fed with the Leporello transport option in GetTicket.
            /// </summary>
            public bool IsLeporello
            {
                get
                {
                    switch (_source)
                    {
                        case TransportPosition.Paper1:
                        case TransportPosition.Paper2:
                            return true;
                    }
                    return false;
                }
            }

            public override string ToString()
            {
                return _label;
            }

            /// <summary>
            /// Paper labels come from PrinterSource enum names. All other labels come from message
            /// group 2, keyed by the position's integer value.
            /// </summary>
            public static string GetMessage(TransportPosition source)
            {
                switch (source)
                {
                    case TransportPosition.Paper1:
                        return PrinterSource.Paper1.ToString();
                    case TransportPosition.Paper2:
                        return PrinterSource.Paper2.ToString();
                    default:
                        return GGlobal.MMessage.FindMessage(2, (int)source);
                }
            }
        }

        /// <summary>
        /// Its TestEnum value is both the byte sent to DrawTestPattern and the message id looked up
        /// in group 3.
        /// </summary>
        private class TestPattern
        {
            public TestPattern(TestEnum type)
            {
                _type = type;
                _label = GetMessage(type);
            }
            private TestEnum _type;
            public TestEnum Type
            {
                get { return _type; }
            }

            private string _label;
            public override string ToString()
            {
                return _label;
            }

            public enum TestEnum
            {
                Version = 0, Black, Geometry
            }

            private string GetMessage(TestEnum msg)
            {
                return GGlobal.MMessage.FindMessage(3, (int)msg);
            }
        }

        /// <summary>
        /// Sets the form's wait cursor on construction and resets it to Default on Dispose. Used in
        /// using blocks so the cursor is reset on early returns and on exceptions. The cursor is
        /// always reset to Default, not to whatever cursor was there before.
        /// </summary>
        private class WaitCursor : IDisposable
        {
            private Form _form;

            public WaitCursor(Form form)
            {
                _form = form;
                form.Cursor = Cursors.WaitCursor;
            }

            #region IDisposable Members

            public void Dispose()
            {
                _form.Cursor = Cursors.Default;
            }

            #endregion            
        }
    }
}
