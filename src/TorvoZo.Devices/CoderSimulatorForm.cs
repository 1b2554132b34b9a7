/*
 * Hosts the window of a simulated ticket coder. It logs every device call into a list box, draws
 * the ticket background with the written imprint over it, and raises device events (detected,
 * inserted, removed, power state) from buttons and menus. CoderSimulatorDevice and the form talk
 * both ways: the device calls the public methods here and raises ModelChanged, which refreshes the
 * view, while the controls write settings back into the device. A data carrier and its imprint
 * move between device, XML files, a sidecar bitmap, the printer and drag-and-drop. Window position
 * and size are stored in the current user's registry once loading has finished.
 */
using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Drawing.Printing;
using System.Drawing.Imaging;
using Microsoft.Win32;
using TorvoZo.DataCarriers;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;

namespace TorvoZo.Devices
{
    public partial class CoderSimulatorForm : Form
    {
        /// <summary>
        /// The device this form shows and drives. It is fixed in the constructor, and every handler
        /// reads its shared state from it: RecentlyWrittenDataCarrier, Bitmap2, the randomizer
        /// settings and the event raisers.
        /// </summary>
        private CoderSimulatorDevice _coderSimulator;
        /// <summary>
        /// Re-entrancy guard for PictureBoxTicket_Resize, because changing the picture box's Width
        /// or Height there raises Resize again.
        /// </summary>
        private bool resizing;

        /// <summary>
        /// Wraps a TicketPosition so the position combo boxes show the enum name, while the
        /// Raise*Event methods can cast SelectedItem back and read Position.
        /// </summary>
        public class ComboBoxItem
        {
            public TicketPosition Position { get; set; }

            public ComboBoxItem(TicketPosition position)
            {
                this.Position = position;
            }

            public override string ToString()
            {
                return this.Position.ToString();
            }
        }

        /// <summary>
        /// Throws before InitializeComponent, so no controls are created for a null device. Each
        /// position combo box gets a fixed list and is set to index 0. Together with the
        /// DropDownList style this keeps SelectedItem non-null for the casts in
        /// RaiseTicketDetectedEvent, RaiseTicketInsertedEvent and RaiseTicketRemovedEvent.
        /// </summary>
        public CoderSimulatorForm(CoderSimulatorDevice coderSimulator)
        {
            if (coderSimulator == null)
            {
                throw new ArgumentNullException("coderSimulator");
            }

            InitializeComponent();
            _coderSimulator = coderSimulator;
            // From here on, any ModelChanged raised by the device repaints this form through
            // UpdateView.
            _coderSimulator.ModelChanged += new EventHandler(CoderSimulator_ModelChanged);
            this.HandleCreated += new EventHandler(CoderSimulatorForm_HandleCreated);
            this.HandleDestroyed += new EventHandler(CoderSimulatorForm_HandleDestroyed);
            cmbTicketDectedPosition.Items.Add(new ComboBoxItem(TicketPosition.Manual));
            cmbTicketDectedPosition.SelectedIndex = 0;
            cmbTicketInsertedPosition.Items.Add(new ComboBoxItem(TicketPosition.Manual));
            cmbTicketInsertedPosition.Items.Add(new ComboBoxItem(TicketPosition.External));
            cmbTicketInsertedPosition.Items.Add(new ComboBoxItem(TicketPosition.Leporello1));
            cmbTicketInsertedPosition.Items.Add(new ComboBoxItem(TicketPosition.Leporello2));
            cmbTicketInsertedPosition.SelectedIndex = 0;
            cmbTicketRemovedPosition.Items.Add(new ComboBoxItem(TicketPosition.Front));
            cmbTicketRemovedPosition.Items.Add(new ComboBoxItem(TicketPosition.Leporello1));
            cmbTicketRemovedPosition.Items.Add(new ComboBoxItem(TicketPosition.Leporello2));
            cmbTicketRemovedPosition.SelectedIndex = 0;
            mniOptions.DropDownOpened += new EventHandler(mniOptions_DropDownOpened);
        }

        void mniOptions_DropDownOpened(object sender, EventArgs args)
        {

        }

        /// <summary>
        /// Lets device-side code close the window through ControlHelper.UIThread instead of calling
        /// Close directly.
        /// </summary>
        public void CloseWindow()
        {
            ControlHelper.UIThread(this, delegate ()
            {
                this.Close();
            });
        }

        /// <summary>
        /// Tracks whether a window handle exists right now. UpdateView and PrintTicket check it
        /// before touching controls or opening a dialog. It is volatile because it is read inside
        /// delegates passed to ControlHelper and written by the handle events.
        /// </summary>
        volatile bool _handleCreated = false;
        private void CoderSimulatorForm_HandleDestroyed(object sender, EventArgs e)
        {
            _handleCreated = false;
        }

        private void CoderSimulatorForm_HandleCreated(object sender, EventArgs e)
        {
            _handleCreated = true;
        }

        private void CoderSimulator_ModelChanged(object sender, EventArgs e)
        {
            UpdateView();
        }

        /// <summary>
        /// Codes 48 to 57 are the characters '0' to '9', and 8 is backspace. Any other key is
        /// swallowed by setting Handled, and a beep plays. Pasted text does not pass through here,
        /// so the TextChanged handlers still parse what arrives.
        /// </summary>
        private void AllowOnlyNumericInput(KeyPressEventArgs args)
        {
            if (!((args.KeyChar >= 48) && (args.KeyChar <= 57)) &&
                (args.KeyChar != (char)8))
            {
                args.Handled = true;
                System.Media.SystemSounds.Beep.Play();
            }
        }

        /// <summary>
        /// A DataCarrierDescriptor identification selects the keycard ticket picture. Any other
        /// identification type falls back to the barcode ticket picture.
        /// </summary>
        private void SetTicketBackground(Identification identification)
        {
            if (identification is DataCarrierDescriptor)
            {
                this.pbxTicketImprint.BackgroundImage = Properties.Resources.TicketTypeKeycard;
            }
            else
            {
                this.pbxTicketImprint.BackgroundImage = Properties.Resources.TicketTypeBarcode;
            }
        }

        private void SetTicketBackgroundImage(Image image)
        {
            this.pbxTicketImprint.BackgroundImage = image;
        }

        /// <summary>
        /// Shows the device in the property grid on the properties tab. UpdateView calls it on each
        /// refresh so the grid reflects the current values.
        /// </summary>
        private void SetCoder(CoderSimulatorDevice coderSimulatorDevice)
        {
            this.tbgCoderProperties.SelectedObject = coderSimulatorDevice;
        }

        /// <summary>
        /// Asks for a target file and writes the data carrier and imprint as XML through
        /// SaveDataCarrierWithImprint. Cancelling the dialog writes nothing. A failed write is
        /// shown in a message box and not rethrown.
        /// </summary>
        private void SaveDataCarrier()
        {
            using (SaveFileDialog fd = new SaveFileDialog())
            {
                fd.AddExtension = true;
                fd.DefaultExt = "xml";
                if (fd.ShowDialog(this) == DialogResult.OK)
                {
                    try
                    {
                        SaveDataCarrierWithImprint(fd.FileName);
                    }
                    catch (System.Exception e)
                    {
                        MessageBox.Show(this, "Could not save bitmap\n" + e.Message, "DC Save Error");
                    }
                }
            }
        }

        /// <summary>
        /// Saves only the imprint bitmap, in BMP format, under the chosen name with ".bmp"
        /// appended. With no imprint, it shows a message and opens no dialog.
        /// </summary>
        private void SaveImprint()
        {
            if (_coderSimulator.Bitmap2 != null)
            {
                using (SaveFileDialog fd = new SaveFileDialog())
                {
                    fd.AddExtension = true;
                    fd.DefaultExt = "bmp";
                    if (fd.ShowDialog(this) == DialogResult.OK)
                    {
                        try
                        {
                            if (_coderSimulator.Bitmap2 != null)
                            {
                                _coderSimulator.Bitmap2.Save(fd.FileName + ".bmp", ImageFormat.Bmp);
                            }
                        }
                        catch (System.Exception e)
                        {
                            MessageBox.Show(this, "Could not save bitmap\n" + e.Message, "Imprint Save Error");
                        }
                    }
                }
            }
            else
            {
                MessageBox.Show(this, "No imprint found\n", "Save Imprint");
            }
        }

        /// <summary>
        /// Either field of the wrapper stays null when the device has no written carrier or no
        /// imprint, so the XML may hold only one of them. StreamWriter replaces any existing file
        /// at fileName.
        /// </summary>
        private void SaveDataCarrierWithImprint(string fileName)
        {
            DataCarrierWithImprint dataCarrierWithImprint = new DataCarrierWithImprint();
            if (this._coderSimulator.RecentlyWrittenDataCarrier != null)
            {
                dataCarrierWithImprint.DataCarrier = this._coderSimulator.RecentlyWrittenDataCarrier;
            }
            if (this._coderSimulator.Bitmap2 != null)
            {
                dataCarrierWithImprint.Imprint = new Photo(this._coderSimulator.Bitmap2);
            }

            using (StreamWriter sw = new StreamWriter(fileName))
            {
                XmlSerializer xSer = new XmlSerializer(typeof(DataCarrierWithImprint));
                xSer.Serialize(sw, dataCarrierWithImprint);
            }
        }

        /// <summary>
        /// Tries two file layouts. First it reads the DataCarrierWithImprint wrapper. If anything
        /// in that block throws, it reads the file as a bare DataCarrier and looks for the imprint
        /// in a sidecar file named fileName + ".bmp". In both layouts a loaded carrier switches on
        /// reading the written carrier, checks the matching menu item and raises TicketInserted at
        /// the Manual position.
        /// </summary>
        private void LoadDataCarrier(string fileName)
        {
            try
            {
                using (System.IO.FileStream file = new System.IO.FileStream(fileName, FileMode.Open))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(DataCarrierWithImprint));
                    DataCarrierWithImprint dataCarrierWithImprint = (DataCarrierWithImprint)serializer.Deserialize(file);
                    if (dataCarrierWithImprint.DataCarrier != null)
                    {
                        // The carrier is stored and its barcode layers are set to Front before
                        // TicketInserted is raised, so handlers of that event already see the
                        // loaded carrier. Bitmap2 is set only after this block.
                        _coderSimulator.RecentlyWrittenDataCarrier = dataCarrierWithImprint.DataCarrier;
                        _coderSimulator.ReadRecentlyWrittenDataCarrier = true;
                        SetReadSideToFront(dataCarrierWithImprint.DataCarrier);
                        this.mniOptionsReadWrittenDataCarrier.Checked = true;
                        this._coderSimulator.RaiseTicketInserted(new TicketInsertedEventArgs(TicketPosition.Manual));
                    }
                    if (dataCarrierWithImprint.Imprint != null)
                    {
                        _coderSimulator.Bitmap2 = (Bitmap)(dataCarrierWithImprint.Imprint.Image);
                    }
                    else
                    {
                        _coderSimulator.Bitmap2 = null;
                    }
                }
            }
            catch
            {
                try
                {
                    using (System.IO.FileStream file = new System.IO.FileStream(fileName, FileMode.Open))
                    {
                        XmlSerializer xSer = new XmlSerializer(typeof(DataCarrier));
                        DataCarrier dataCarrier = (DataCarrier)xSer.Deserialize(file);
                        SetReadSideToFront(dataCarrier);
                        _coderSimulator.RecentlyWrittenDataCarrier = dataCarrier;
                    }
                    // assume there is an imprint also
                    try
                    {
                        // The sidecar bitmap is optional. If it is missing or unreadable, Bitmap2
                        // is set to null and the carrier still loads.
                        Bitmap imprint = (Bitmap)Bitmap.FromFile(fileName + ".bmp");
                        _coderSimulator.Bitmap2 = imprint;
                    }
                    catch
                    {
                        _coderSimulator.Bitmap2 = null;
                    }

                    _coderSimulator.ReadRecentlyWrittenDataCarrier = true;
                    this.mniOptionsReadWrittenDataCarrier.Checked = true;
                    this._coderSimulator.RaiseTicketInserted(new TicketInsertedEventArgs(TicketPosition.Manual));
                }
                catch (Exception exception)
                {
                    // Reached only when both layouts fail. Only this second error's message is
                    // shown, so the cause of the first failure does not appear.
                    MessageBox.Show("Could not load datacarrier.\n" + exception.Message, "DC Load Error");
                }
            }
        }

        /// <summary>
        /// Sets ReadSide to Front on each BarcodeLayer of the carrier and leaves other layer types
        /// untouched. Loaded carriers pass through here before the device reads them back.
        /// </summary>
        private void SetReadSideToFront(DataCarrier dataCarrier)
        {
            foreach (Layer layer in dataCarrier.Layers)
            {
                BarcodeLayer barcode = layer as BarcodeLayer;
                if (barcode != null)
                {
                    barcode.ReadSide = TicketSide.Front;
                }
            }
        }

        /// <summary>
        /// Does nothing until CoderSimulatorForm_Load has set _loaded. Otherwise the Location and
        /// Size assignments made while restoring would write the half-restored values straight
        /// back. Registry errors are ignored.
        /// </summary>
        private void SaveLocationAndSize()
        {
            if (!_loaded)
            {
                return;
            }

            try
            {
                RegistryKey rootKey = Registry.CurrentUser;
                RegistryKey appKey = rootKey.CreateSubKey(@"Software\TorvoZo\CoderSimulator");
                appKey.SetValue("PosX", this.Location.X);
                appKey.SetValue("PosY", this.Location.Y);
                appKey.SetValue("Width", this.Size.Width);
                appKey.SetValue("Height", this.Size.Height);
                appKey.Close();
                rootKey.Close();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Goes through the installed printers and stops at the default one. With no default among
        /// them, it returns the settings of the last printer listed. With no printers installed, it
        /// returns null, and the print preview handler then does nothing.
        /// </summary>
        private PrinterSettings GetDefaultPrinterSettings()
        {
            PrinterSettings settings = null;
            foreach (string printerName in PrinterSettings.InstalledPrinters)
            {
                settings = new PrinterSettings();
                settings.PrinterName = printerName;
                if (settings.IsDefaultPrinter)
                {
                    break;
                }
            }
            return settings;
        }

        /// <summary>
        /// Returns null when the user cancels the print dialog, so mniDataCarrierPrint_Click prints
        /// nothing.
        /// </summary>
        private PrinterSettings SelectPrinterSettings()
        {
            using (PrintDialog printDlg = new PrintDialog())
            {
                if (printDlg.ShowDialog() == DialogResult.OK)
                {
                    return printDlg.PrinterSettings;
                }
            }
            return null;
        }

        /// <summary>
        /// Appends one line to the action log and sets TopIndex to the last index, so the newest
        /// entry stays visible, for example TopIndex 4 after the fifth message.
        /// </summary>
        private void WriteListBoxMessage(string message)
        {
            ControlHelper.UIThread(this, delegate ()
            {
                lsbActions.Items.Add(message);
                lsbActions.TopIndex = lsbActions.Items.Count - 1;
            });
        }

        /// <summary>
        /// Copies the device state into the controls. Setting the radio buttons' Checked raises
        /// their CheckedChanged handlers, and setting the Text properties raises the TextChanged
        /// handlers, which write the values back into the device. The control block runs only while
        /// a handle exists. The invalidate and DoEvents run in every case, so the imprint is
        /// repainted even when the controls are not refreshed.
        /// </summary>
        private void UpdateView()
        {
            ControlHelper.UIThread(this, delegate ()
            {
                if (_handleCreated)
                {
                    SetCoder(_coderSimulator);
                    // The fixed-value and random-template boxes are enabled as opposite pairs from
                    // UseRandomizer. For example, UseRandomizer true enables the two template
                    // boxes and disables the two fixed boxes.
                    btnUseFixSerialNumber.Checked = !_coderSimulator.UseRandomizer;
                    tbxFixSerialNumber.Enabled = !_coderSimulator.UseRandomizer;
                    tbxFixSerialNumber.Text = _coderSimulator.FixSerialNumber.ToString();
                    tbxFixChipId.Enabled = !_coderSimulator.UseRandomizer;
                    tbxFixChipId.Text = _coderSimulator.FixChipId.ToString();
                    btnUseRandSerialNumber.Checked = _coderSimulator.UseRandomizer;
                    tbxRandSerialNumber.Enabled = _coderSimulator.UseRandomizer;
                    tbxRandSerialNumber.Text = _coderSimulator.RandomSerialNumberTemplate;
                    tbxRandChipId.Enabled = _coderSimulator.UseRandomizer;
                    tbxRandChipId.Text = _coderSimulator.RandomChipIdTemplate;
                    mniOptionsReadWrittenDataCarrier.Checked = _coderSimulator.ReadRecentlyWrittenDataCarrier;
                    mniDataCarrierAutoSave.Checked = _autoSave;
                }
                pbxTicketImprint.Invalidate();
                System.Windows.Forms.Application.DoEvents();
            });
        }

        public void Claim()
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Device claimed.");
            });
        }

        public void Release()
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Device released.");
            });
        }

        /// <summary>
        /// The null check runs on the caller's thread before any marshaling, so the
        /// ArgumentNullException reaches the device code. The background is then chosen from the
        /// identification's type.
        /// </summary>
        public void WriteDataCarrier(TorvoZo.DataCarriers.DataCarrier dataCarrier)
        {
            if (dataCarrier == null)
            {
                throw new ArgumentNullException("dataCarrier");
            }
            ControlHelper.UIThread(this, delegate ()
            {
                SetTicketBackground(dataCarrier.Identification);
                WriteListBoxMessage("Write DataCarrier: " + dataCarrier.Identification.ToString());
            });
        }

        public void ClearPrintBuffer()
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Clear Print Buffer");
            });
        }

        public void UpdatePrintBuffer(Bitmap imprint)
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Update Print Buffer");
            });
        }

        /// <summary>
        /// Uses ControlHelper.UIThreadInvoke rather than UIThread. With auto-save on and a handle
        /// present, every printed ticket opens the save dialog for the current carrier and imprint.
        /// </summary>
        public void PrintTicket(TicketPrintParams printParams)
        {
            ControlHelper.UIThreadInvoke(this, delegate ()
            {
                WriteListBoxMessage("Print Ticket");
                if (_autoSave)
                {
                    if (_handleCreated)
                    {
                        this.SaveDataCarrier();
                    }
                }
            });
        }

        public void Transport(TicketPosition source, TicketPosition destination, TransportOptions options)
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Transport Ticket to: " + destination.ToString());
            });
        }

        public void ReadDataCarrier(DataCarrier dataCarrier)
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Read DataCarrier: " + dataCarrier.Identification.ToString());
            });
        }

        /// <summary>
        /// Only the Leporello1 and Leporello2 feed positions switch the picture to the barcode
        /// ticket. Other positions keep the current background.
        /// </summary>
        public void FeedTicket(TicketFeedParams feedParams)
        {
            ControlHelper.UIThread(this, delegate ()
            {
                if (feedParams.FeedPosition == TicketPosition.Leporello1 || feedParams.FeedPosition == TicketPosition.Leporello2)
                {
                    SetTicketBackgroundImage(Properties.Resources.TicketTypeBarcode);
                }
                WriteListBoxMessage("Feed Ticket: " + feedParams.FeedPosition);
            });
        }

        public void Eject(TicketPosition destination)
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Eject Ticket: " + destination.ToString());
            });
        }

        public void EraseTicket(TicketEraseParams eraseParams)
        {
            ControlHelper.UIThread(this, delegate ()
            {
                StringBuilder builder = new StringBuilder();
                builder.Append("Erase Ticket: ");
                builder.Append(eraseParams.ToString());
                WriteListBoxMessage(builder.ToString());
            });
        }

        public void OpenShutter()
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Open Shutter");
            });
        }

        public void CloseShutter()
        {
            ControlHelper.UIThread(this, delegate ()
            {
                WriteListBoxMessage("Close Shutter");
            });
        }

        /// <summary>
        /// Filled decides whether the imprint is drawn. The white-to-white color key makes white
        /// pixels of Bitmap2 transparent, so the ticket background image shows through. The imprint
        /// is stretched to the whole picture box.
        /// </summary>
        private void PictureBoxTicket_Paint(object sender, PaintEventArgs e)
        {
            if (_coderSimulator.Filled)
            {
                ImageAttributes imageAttributes = new ImageAttributes();
                imageAttributes.SetColorKey(Color.White, Color.White);
                e.Graphics.DrawImage(
                    _coderSimulator.Bitmap2,
                    new Rectangle(0, 0, pbxTicketImprint.Width, pbxTicketImprint.Height),
                    0.0f, 0.0f, _coderSimulator.Bitmap2.Width, _coderSimulator.Bitmap2.Height,
                    GraphicsUnit.Pixel, imageAttributes);
                imageAttributes.Dispose();
            }
        }

        /// <summary>
        /// Flips the device's read-back flag and mirrors it in the menu check mark, then refreshes
        /// the rest of the view.
        /// </summary>
        private void mniOptionsReadWrittenDataCarrier_Click(object sender, EventArgs e)
        {
            _coderSimulator.ReadRecentlyWrittenDataCarrier = !_coderSimulator.ReadRecentlyWrittenDataCarrier;
            mniOptionsReadWrittenDataCarrier.Checked = _coderSimulator.ReadRecentlyWrittenDataCarrier;
            UpdateView();
        }

        /// <summary>
        /// Keeps the picture at a height-to-width ratio of 1.56 and centres it horizontally. For
        /// example, 300 wide and 312 high gives a ratio of 1.04, which is below 1.56, so the width
        /// becomes 200 and Left becomes (300 - 200) / 2 = 50. For 200 wide and 400 high, the ratio
        /// of 2.0 sets the height to 312 and Left to 0. A width of zero skips the adjustment.
        /// </summary>
        private void PictureBoxTicket_Resize(object sender, EventArgs e)
        {
            if (resizing)
            {
                return;
            }
            resizing = true;
            double parentWidth = pbxTicketImprint.Width;
            double parentHeight = pbxTicketImprint.Height;
            if (parentWidth != 0.0)
            {
                if (parentHeight / parentWidth < 1.56)
                {
                    pbxTicketImprint.Width = (int)(parentHeight / 1.56);
                }
                else
                {
                    pbxTicketImprint.Height = (int)(parentWidth * 1.56);
                }
                pbxTicketImprint.Left = ((int)parentWidth - pbxTicketImprint.Width) / 2;
            }
            resizing = false;
        }

        private void mniDataCarrierSave_Click(object sender, EventArgs e)
        {
            SaveDataCarrier();
        }

        /// <summary>
        /// Clears only the written carrier. Bitmap2 and the picture are left as they are.
        /// </summary>
        private void mniDataCarrierClear_Click(object sender, EventArgs e)
        {
            _coderSimulator.RecentlyWrittenDataCarrier = null;
        }

        /// <summary>
        /// The dialog prefers .xml files but also offers all files, because LoadDataCarrier accepts
        /// either XML layout.
        /// </summary>
        private void mniDataCarrierLoad_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog fd = new OpenFileDialog())
            {
                fd.AddExtension = true;
                fd.DefaultExt = "xml";
                fd.Filter = "Xml-Files (*.xml)|*.xml|All Files (*.*)|*.*";
                if (fd.ShowDialog(this) == DialogResult.OK)
                {
                    this.LoadDataCarrier(fd.FileName);
                }
            }
        }

        /// <summary>
        /// Auto-save is a form-only flag, not a device property. PrintTicket reads it, and
        /// UpdateView copies it to the menu check mark.
        /// </summary>
        private void mniDataCarrierAutoSave_Click(object sender, EventArgs e)
        {
            _autoSave = !_autoSave;
            mniDataCarrierAutoSave.Checked = _autoSave;
        }

        private void clearToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            lsbActions.Items.Clear();
        }

        /// <summary>
        /// Restores the window geometry stored by SaveLocationAndSize. On a single monitor, a
        /// stored position beyond the primary screen's width or height is reset to (10, 10), so the
        /// window does not open off-screen. Any registry or cast error is ignored and the designer
        /// geometry stays. _loaded is set last, in every case, and from then on geometry changes
        /// are saved.
        /// </summary>
        private void CoderSimulatorForm_Load(object sender, EventArgs e)
        {
            try
            {
                RegistryKey rootKey = Registry.CurrentUser;
                RegistryKey appKey = rootKey.OpenSubKey(@"Software\TorvoZo\CoderSimulator", true);
                object posX = null;
                object posY = null;
                object width = null;
                object height = null;
                if (appKey != null)
                {
                    posX = appKey.GetValue("PosX");
                    posY = appKey.GetValue("PosY");
                    if (SystemInformation.MonitorCount == 1)
                    {
                        if (((int)posX > SystemInformation.PrimaryMonitorSize.Width) ||
                            ((int)posY > SystemInformation.PrimaryMonitorSize.Height))
                        {
                            posX = 10;
                            posY = 10;
                        }
                    }
                    width = appKey.GetValue("Width");
                    height = appKey.GetValue("Height");
                    appKey.Close();
                }
                rootKey.Close();
                if ((posX != null) && (posY != null))
                {
                    this.Location = new Point((int)posX, (int)posY);
                }
                if ((width != null) && (height != null))
                {
                    this.Size = new Size((int)width, (int)height);
                }
            }
            catch
            {
            }
            _loaded = true;
        }

        /// <summary>
        /// Starts off on each run and is never stored in the registry.
        /// </summary>
        bool _autoSave = false;

        /// <summary>
        /// Saves only in the Normal window state, so the minimized or maximized bounds never
        /// replace the stored normal ones.
        /// </summary>
        private void CoderSimulatorForm_SizeChanged(object sender, EventArgs e)
        {
            if (this.WindowState == FormWindowState.Normal)
            {
                SaveLocationAndSize();
            }
        }

        private bool _loaded = false;

        private void CoderSimulatorForm_LocationChanged(object sender, EventArgs e)
        {
            if (this.WindowState == FormWindowState.Normal)
            {
                SaveLocationAndSize();
            }
        }

        /// <summary>
        /// Prints one page on the printer the user picks in the dialog. PrintDoc_PrintPage draws
        /// the page.
        /// </summary>
        private void mniDataCarrierPrint_Click(object sender, EventArgs e)
        {
            PrinterSettings settings = SelectPrinterSettings();
            if (settings != null)
            {
                using (PrintDocument printDoc = new PrintDocument())
                {
                    printDoc.PrinterSettings = settings;
                    printDoc.PrintPage += new PrintPageEventHandler(PrintDoc_PrintPage);
                    printDoc.Print();
                }
            }
        }

        /// <summary>
        /// Builds the printed ticket on a copy of the current background image, overlays Bitmap2
        /// with white made transparent, and draws the result in millimetres. The 54 by 85.7 sizes
        /// are truncated to a 54 by 85 rectangle. The same color key is used again when drawing to
        /// the page, so white areas of the composite are not drawn. Exactly one page is produced.
        /// </summary>
        private void PrintDoc_PrintPage(Object sender, PrintPageEventArgs args)
        {
            ImageAttributes imageAttributes = new ImageAttributes();
            imageAttributes.SetColorKey(Color.White, Color.White);

            float width = 54.0f;
            float height = 85.7f;
            int printWidth = (int)width;
            int printHeight = (int)height;

            args.Graphics.PageUnit = GraphicsUnit.Millimeter;
            Bitmap printBitmap = new Bitmap(this.pbxTicketImprint.BackgroundImage);
            using (Graphics gr = Graphics.FromImage(printBitmap))
            {
                if (_coderSimulator.Bitmap2 != null)
                {
                    gr.DrawImage(
                    _coderSimulator.Bitmap2,
                    new Rectangle(0, 0, printBitmap.Width, printBitmap.Height),
                    0.0f, 0.0f, _coderSimulator.Bitmap2.Width, _coderSimulator.Bitmap2.Height,
                    GraphicsUnit.Pixel, imageAttributes);
                }
            }
            args.Graphics.DrawImage(
                printBitmap,
                new Rectangle(0, 0, printWidth, printHeight),
                0.0f, 0.0f, printBitmap.Width, printBitmap.Height,
                GraphicsUnit.Pixel, imageAttributes);
            printBitmap.Dispose();
            imageAttributes.Dispose();
            args.HasMorePages = false;
        }

        /// <summary>
        /// Previews with the default printer's settings. The preview control's background is set to
        /// the ticket background image.
        /// </summary>
        private void mniDataCarrierPrintPreview_Click(object sender, EventArgs e)
        {
            PrinterSettings settings = GetDefaultPrinterSettings();
            if (settings != null)
            {
                using (PrintDocument printDoc = new PrintDocument())
                {
                    printDoc.PrinterSettings = settings;
                    printDoc.PrintPage += new PrintPageEventHandler(PrintDoc_PrintPage);
                    using (PrintPreviewDialog previewDlg = new PrintPreviewDialog())
                    {
                        previewDlg.TopLevel = true;
                        previewDlg.ShowInTaskbar = true;
                        previewDlg.Document = printDoc;
                        previewDlg.PrintPreviewControl.BackgroundImage = pbxTicketImprint.BackgroundImage;
                        previewDlg.ShowDialog();
                    }
                }
            }
        }

        /// <summary>
        /// Reads the position chosen in the detected combo box, raises the event on the device,
        /// then logs the value. Both the button and the menu item call this.
        /// </summary>
        private void RaiseTicketDetectedEvent()
        {
            TicketPosition position = ((ComboBoxItem)cmbTicketDectedPosition.SelectedItem).Position;
            _coderSimulator.RaiseTicketDetected(new TicketDetectedEventArgs(position));
            WriteListBoxMessage("Event \"Ticket Detected\"  with value  '" + position.ToString() + "'  raised.");
        }
        private void btnRaiseTicketDetected_Click(object sender, EventArgs e)
        {
            RaiseTicketDetectedEvent();
        }

        private void mniEventsRaiseTicketDetected_Click(object sender, EventArgs e)
        {
            RaiseTicketDetectedEvent();
        }

        /// <summary>
        /// Like the detected variant, but uses the inserted combo box, whose list holds Manual,
        /// External and both Leporello positions.
        /// </summary>
        private void RaiseTicketInsertedEvent()
        {
            TicketPosition position = ((ComboBoxItem)cmbTicketInsertedPosition.SelectedItem).Position;
            _coderSimulator.RaiseTicketInserted(new TicketInsertedEventArgs(position));
            WriteListBoxMessage("Event \"Ticket Inserted\"  with value  '" + position.ToString() + "'  raised.");
        }
        private void btnRaiseTicketInserted_Click(object sender, EventArgs e)
        {
            RaiseTicketInsertedEvent();
        }

        private void mniEventsRaiseTicketInserted_Click(object sender, EventArgs e)
        {
            RaiseTicketInsertedEvent();
        }

        /// <summary>
        /// Uses the removed combo box, whose list holds Front and both Leporello positions.
        /// </summary>
        private void RaiseTicketRemovedEvent()
        {
            TicketPosition position = ((ComboBoxItem)cmbTicketRemovedPosition.SelectedItem).Position;
            _coderSimulator.RaiseTicketRemoved(new TicketRemovedEventArgs(position));
            WriteListBoxMessage("Event \"Ticket Removed\"  with value  '" + position.ToString() + "'  raised.");
        }
        private void btnRaiseTicketRemoved_Click(object sender, EventArgs e)
        {
            RaiseTicketRemovedEvent();
        }

        private void mniEventsRaiseTicketRemoved_Click(object sender, EventArgs e)
        {
            RaiseTicketRemovedEvent();
        }

        private void propertyGridCoder_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
        }

        /// <summary>
        /// Bound to Click rather than CheckedChanged, so clicking the already selected Online
        /// button raises the event and logs it again.
        /// </summary>
        private void btnPowerStateOnline_Click(object sender, EventArgs e)
        {
            _coderSimulator.RaisePowerStateChanged(new PowerStateChangedEventArgs(this, PowerState.Online));
            WriteListBoxMessage("Event \"Power State Changed\" with value  'Online'  raised.");
        }

        private void btnPowerStateOffline_Click(object sender, EventArgs e)
        {
            _coderSimulator.RaisePowerStateChanged(new PowerStateChangedEventArgs(this, PowerState.OffOrOffline));
            WriteListBoxMessage("Event \"Power State Changed\" with value  'OffOrOffline'  raised.");
        }

        /// <summary>
        /// Wraps a carrier and its imprint. XmlSerializer writes the public fields, and the same
        /// type travels as in-memory drag data, where DragEnter and DragDrop look it up by type.
        /// </summary>
        [Serializable]
        public class DataCarrierWithImprint
        {
            public DataCarrier DataCarrier;
            public Photo Imprint;
        }

        /// <summary>
        /// Offers Copy for an in-memory DataCarrierWithImprint and Link for dropped files. Any
        /// other data leaves the effect at its default.
        /// </summary>
        private void pnlTicketImprint_DragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(typeof(DataCarrierWithImprint)))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                if (e.Data.GetDataPresent(DataFormats.FileDrop))
                {
                    e.Effect = DragDropEffects.Link;
                }
            }
        }

        /// <summary>
        /// An in-memory carrier sets the carrier and imprint directly, without raising
        /// TicketInserted or changing the read-back option. With dropped files, only the first path
        /// is loaded through LoadDataCarrier, which does raise TicketInserted. The break ends the
        /// loop after that first path.
        /// </summary>
        private void pnlTicketImprint_DragDrop(object sender, DragEventArgs e)
        {
            DataCarrierWithImprint imprint = e.Data.GetData(typeof(DataCarrierWithImprint)) as DataCarrierWithImprint;
            if (imprint != null)
            {
                _coderSimulator.RecentlyWrittenDataCarrier = imprint.DataCarrier;
                _coderSimulator.Bitmap2 = imprint.Imprint != null ? (Bitmap)(imprint.Imprint.Image) : null;
            }
            else
            {
                string[] formats = e.Data.GetFormats();
                object data = e.Data.GetData(DataFormats.FileDrop);
                if (data != null)
                {
                    Array a = (Array)data;
                    foreach (string path in a)
                    {
                        LoadDataCarrier(path);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Holds the path of the last temporary XML file written for a drag started from the
        /// picture.
        /// </summary>
        private string _currentIdFileName;

        /// <summary>
        /// A drag starts only when the device has a written carrier. The carrier is first saved to
        /// a temp file named after its identification, so other programs can take it as a file
        /// drop. The same carrier and imprint go into the data object in memory as well, so a drop
        /// on this panel needs no file.
        /// </summary>
        private void pbxTicketImprint_MouseDown(object sender, MouseEventArgs e)
        {
            if (_coderSimulator.RecentlyWrittenDataCarrier != null)
            {
                String idName = _coderSimulator.RecentlyWrittenDataCarrier.Identification.ToString();
                _currentIdFileName = Path.Combine(Path.GetTempPath(), idName + ".xml");
                SaveDataCarrierWithImprint(_currentIdFileName);
                DataObject dataObject = new DataObject();
                dataObject.SetData(DataFormats.FileDrop, new string[] { _currentIdFileName });
                DataCarrierWithImprint dataCarrierWithImprint = new DataCarrierWithImprint();
                dataCarrierWithImprint.DataCarrier = _coderSimulator.RecentlyWrittenDataCarrier;
                if (_coderSimulator.Bitmap2 != null)
                {
                    dataCarrierWithImprint.Imprint = new Photo(_coderSimulator.Bitmap2);
                }
                dataObject.SetData(dataCarrierWithImprint);
                pnlTicketImprint.DoDragDrop(dataObject, DragDropEffects.All);
            }
        }

        private void pnlTicketImprint_QueryContinueDrag(object sender, QueryContinueDragEventArgs args)
        {
        }

        private void saveImprintToolStripMenuItem_Click(object sender, EventArgs args)
        {
            SaveImprint();
        }

        private void CoderSimulatorForm_Shown(object sender, EventArgs args)
        {
            UpdateView();
        }

        private void tbxFixSerialNumber_KeyPress(object sender, KeyPressEventArgs args)
        {
            AllowOnlyNumericInput(args);
        }

        /// <summary>
        /// ulong.Parse checks that the text is a whole number within range. Its result is not used,
        /// and the text itself is stored. Any parse failure, including an empty box, shows the
        /// exception message and leaves the device value unchanged.
        /// </summary>
        private void tbxFixSerialNumber_TextChanged(object sender, EventArgs e)
        {
            try
            {
                ulong fixSerialNumber = ulong.Parse(this.tbxFixSerialNumber.Text);
                this._coderSimulator.FixSerialNumber = this.tbxFixSerialNumber.Text;
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message);
            }
        }

        private void tbxFixChipId_KeyPress(object sender, KeyPressEventArgs args)
        {
            AllowOnlyNumericInput(args);
        }

        /// <summary>
        /// Text that does not parse as a uint, for example 5000000000 or an empty box, clears the
        /// box. The clear raises this handler once more with empty text, which is already empty, so
        /// nothing further changes.
        /// </summary>
        private void tbxFixChipId_TextChanged(object sender, EventArgs e)
        {
            uint fixChipId;
            if (uint.TryParse(this.tbxFixChipId.Text, out fixChipId))
            {
                this._coderSimulator.FixChipId = fixChipId;
            }
            else
            {
                tbxFixChipId.Text = string.Empty;
            }
        }

        /// <summary>
        /// The template text goes to the device as typed. Any exception the device raises when it
        /// is set is shown in a message box.
        /// </summary>
        private void tbxRandSerialNumber_TextChanged(object sender, EventArgs e)
        {
            try
            {
                this._coderSimulator.RandomSerialNumberTemplate = this.tbxRandSerialNumber.Text;
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message);
            }
        }

        private void tbxRandChipId_TextChanged(object sender, EventArgs e)
        {
            try
            {
                this._coderSimulator.RandomChipIdTemplate = this.tbxRandChipId.Text;
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message);
            }
        }

        /// <summary>
        /// Acts only for the button that became checked. The other button's CheckedChanged also
        /// fires as it unchecks, but leaves UseRandomizer alone. UpdateView then enables the
        /// random-template boxes.
        /// </summary>
        private void btnUseRandSerialNumber_CheckedChanged(object sender, EventArgs args)
        {
            if (btnUseRandSerialNumber.Checked)
            {
                this._coderSimulator.UseRandomizer = true;
                UpdateView();
            }
        }

        /// <summary>
        /// Mirror of the random handler: checking the fixed button clears UseRandomizer, and
        /// UpdateView enables the fixed serial number and chip id boxes.
        /// </summary>
        private void btnUseFixSerialNumber_CheckedChanged(object sender, EventArgs args)
        {
            if (btnUseFixSerialNumber.Checked)
            {
                this._coderSimulator.UseRandomizer = false;
                UpdateView();
            }
        }
    }
}
