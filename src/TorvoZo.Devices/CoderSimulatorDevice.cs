namespace TorvoZo.Devices {
    using System;
    using System.Collections.Generic;
    using System.Text;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Collections.ObjectModel;

    using TorvoZo.Communications;
    using TorvoZo.Common;
    using TorvoZo.Common.Ticketing;
    using TorvoZo.Common.Identifications;
    using TorvoZo.DataCarriers;

    /// <summary>
    /// Simulates the interface of an Co460 or compatible smart card device suitable for contactless plastic cards.
    /// </summary>
    public class CoderSimulatorDevice 
        : ClientDevice, ICo460Device, IConfigurable, ITicketEraser, ITicketProducer, IDataCarrierWriter, ITicketDetector,
          IDrawer, ICleanable, IEvolisPrinterDevice, IDevice, IVersionInfoProvider, IStateful, IDataCarrierReader,
          ITicketPositioner, ITicketTransporter, ITicketPrinter, ITicketPrinterDevice, ITicketPrinter2, ITicketProducer2,
          IUpdatable, ITrayUnit {

        private Random _random;
        private ChipIdCollection _enabledChipIds;

        private TicketPosition _currentTicketPosition;
        private TicketPosition _defaultEjectPosition;

        private Bitmap _imprint;

        private Synchronizer _synchronizer;
        // properties
        private bool _useRandomizer;
        private string _randomSerialNrTemplate;
        private string _randomChipId;
        private string _fixSerialNumber;
        private uint _fixChipId;

        // in case we print exactly what we have previously written we can derive the information of the
        // simulated data carrier from the stored data carrier
        private bool _readRecentlyWrittenDataCarrier;
        private DataCarrier _recentlyWrittenDataCarrier;
        private DataCarrier _recentlyReadDataCarrier;

        private TicketEraseMode eraseMode;

        #region Constructors

        public CoderSimulatorDevice() {
            // Seeded with the current millisecond, so there are only 1000 seeds; two simulators
            // created in the same millisecond hand out the same id sequence.
            _random = new Random(DateTime.Now.Millisecond);
            _enabledChipIds = new ChipIdCollection();
            _defaultEjectPosition = TicketPosition.FrontTray;
            _synchronizer = new Synchronizer();

            _useRandomizer = true;
            _randomSerialNrTemplate = "########";
            // The chip id template "1" has no '#', so a random chip id is always 1 until a
            // template with '#' is set. The serial number template gives eight random digits.
            _randomChipId = "1";
            _fixSerialNumber = "12345678";
            _fixChipId = 1;

            eraseMode = TicketEraseMode.Standard;
            trayCount = 3;
            _currentTray = TicketPosition.Tray1;
            _availablePositions = new TicketPosition[] {
                TicketPosition.Front, TicketPosition.FrontTray, TicketPosition.Internal,
                TicketPosition.Tray1, TicketPosition.Tray2, TicketPosition.Tray3,
                TicketPosition.Leporello1, TicketPosition.Leporello2,
                TicketPosition.Retract
            };
            _productionContextSynchronizer = new Synchronizer();

            _enabledChipIds = new ChipIdCollection();
            _enabledChipIds.Add((ChipId)12u);
            _enabledChipIds.Add((ChipId)8u);
            _enabledChipIds.Add((ChipId)11u);
        } // CON

        public CoderSimulatorDevice(CoderSimulatorConfig config) {
            _random = new Random(DateTime.Now.Millisecond);
            _enabledChipIds = new ChipIdCollection();
            _defaultEjectPosition = TicketPosition.FrontTray;
            _synchronizer = new Synchronizer();

            _useRandomizer = true;
            _randomSerialNrTemplate = "########";
            _randomChipId = "1";
            _fixSerialNumber = "12345678";
            _fixChipId = 1;

            eraseMode = TicketEraseMode.Standard;
            trayCount = 3;
            _currentTray = TicketPosition.Tray1;
            _availablePositions = new TicketPosition[] {
                TicketPosition.Front, TicketPosition.FrontTray, TicketPosition.Internal,
                TicketPosition.Tray1, TicketPosition.Tray2, TicketPosition.Tray3,
                TicketPosition.Leporello1, TicketPosition.Leporello2,
                TicketPosition.Retract
            };
            _productionContextSynchronizer = new Synchronizer();

            if(config == null) {
                throw new ArgumentNullException("config");
            }
            this.Configuration = config;
            this.Name = config.Name;

            this.ReadRecentlyWrittenDataCarrier = config.ReadRecentlyWrittenDataCarrier;

            this.UseRandomizer = config.RandomIdentification;
            // Empty templates in the configuration keep the defaults, since the setters reject
            // empty strings.
            if(!String.IsNullOrEmpty(config.RandomChipIdTemplate)) {
                this.RandomChipIdTemplate = config.RandomChipIdTemplate;
            }
            if(!String.IsNullOrEmpty(config.RandomSerialNumberTemplate)) {
                this.RandomSerialNumberTemplate = config.RandomSerialNumberTemplate;
            }

            _enabledChipIds = new ChipIdCollection();
            _enabledChipIds.Add((ChipId)12u);
            _enabledChipIds.Add((ChipId)8u);
            _enabledChipIds.Add((ChipId)11u);
        } // CON
        #endregion

        #region Device specific overrides
        protected override DeviceConfig CreateDefaultConfig() {
            return new CoderSimulatorConfig();
        } // CreateDefaultConfig()

        public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm) {
            return new CoderSimulatorDeviceSO(primaryComm);
        }

        #region Initialize - Shutdown
        public override IAsyncResult BeginInitialize(DeviceInitializeOptions deviceInitOptions,
                                                     AsyncCallback finishedCallback) {
            // InitializeImpl runs synchronously before the base call, so a configuration of the
            // wrong type throws to the caller before the asynchronous part starts.
            lock(_synchronizer) {
                this.InitializeImpl(deviceInitOptions);
                return base.BeginInitialize(deviceInitOptions, finishedCallback);
            }
        }
        public override void Initialize(DeviceInitializeOptions deviceInitOptions) {
            lock(_synchronizer) {
                this.InitializeImpl(deviceInitOptions);
                base.Initialize(deviceInitOptions);
            }
        } // Initialize()
        /// <summary>
        /// The implementation of device initialization.
        /// </summary>
        /// <remarks>Overridable member to initialize the device's internal data structures and transfer any existing
        /// user defined settings from the configuration object to the hardware.</remarks>
        protected virtual void InitializeImpl(DeviceInitializeOptions deviceInitOptions) {

            // Only the configuration type is checked here.
            CoderSimulatorConfig config = this.Configuration as CoderSimulatorConfig;
            if(config == null) {
                throw new InvalidOperationException("Specified configuration must be of type CoderSimulatorConfig");
            }
        } // InitializeImpl()

        /// <summary>
        /// Disposes device including internal resources (IDisposable pattern).
        /// </summary>
        /// <remarks>Implements <see cref="IDevice.Shutdown"/>. Allways call base class!</remarks>
        public override void Shutdown() {
            lock(_synchronizer) {
                // Base shutdown runs first; then the print buffer is disposed.
                base.Shutdown();
                this.ShutdownImpl();
            }
        } // Shutdown()

        /// <summary>
        /// Overridable method to dispose internal structure. Always call the base implementation.
        /// </summary>
        protected virtual void ShutdownImpl() {
            if(_imprint != null) {
                _imprint.Dispose();
                _imprint = null;
            }
        } // ShutdownImpl()
        #endregion Initialize - Shutdown
        #region Claim - Release
        /// <summary>
        /// Enables clearance to perform IDevice commands respectively receiving IDevice events. 
        /// </summary>
        /// <remarks>This method might become overridden by the derived class. Anyway always call the <see cref="TorvoZo.Devices.ClientDevice"/> base implementation.</remarks>
        /// <param name="options"></param>
        protected override void OnDeviceClaimed(DeviceClaimOptions options) {
            lock(_synchronizer) {
                base.OnDeviceClaimed(options);
                this.OnDeviceClaimedImpl(options);
            }
        } // OnDeviceClaimed()

        /// <summary>
        /// Virtual worker method called while device is claimed.
        /// </summary>
        protected virtual void OnDeviceClaimedImpl(DeviceClaimOptions options) { }

        protected override void OnDeviceReleased() {
            lock(_synchronizer) {
                base.OnDeviceReleased();
                this.OnDeviceReleasedImpl();
            }
        } // OnDeviceReleased()

        /// <summary>
        /// Virtual worker method called while device is released.
        /// </summary>
        protected virtual void OnDeviceReleasedImpl() { }
        #endregion Claim - Release


        /// <summary>
        /// Releases device including internal resources (IDisposable pattern).
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing) {
            try {
                // Shutdown runs only on explicit disposal of a device not yet disposed. The base
                // Dispose always runs, even if Shutdown throws.
                if(!base.Disposed) {
                    if(disposing) {
                        // release managed resources...
                        this.Shutdown();
                    }
                }
            } finally {
                // always call the base Dispose() method..
                base.Dispose(disposing);
            }
        }// Dispose()
        #endregion Device specific overrides

        #region Properties
        /// <summary>Determines usage of randomized serial number and chip Id.</summary>
        public bool UseRandomizer {
            get { return _useRandomizer; }
            set { _useRandomizer = value; }
        }
        public string RandomSerialNumberTemplate {
            get { return _randomSerialNrTemplate; }
            set {
                // Null and empty are rejected because CreateRandomNumber would throw on every
                // random read.
                if(String.IsNullOrEmpty(value)) {
                    throw new ArgumentNullException("value");
                }
                _randomSerialNrTemplate = value;
            }
        }
        public string RandomChipIdTemplate {
            get { return _randomChipId; }
            set {
                if(String.IsNullOrEmpty(value)) {
                    throw new ArgumentNullException("value");
                }
                _randomChipId = value;
            }
        }
        /// <summary>
        /// Sets a fix value for the serial number, in case the <see cref="UseRandomizer"/> property is set to 'false'.
        /// </summary>
        public string FixSerialNumber {
            get { return _fixSerialNumber; }
            set { _fixSerialNumber = value; }
        }
        /// <summary>
        /// Sets a fix value for the chip Id, in case the <see cref="UseRandomizer"/> property is set to 'false'.
        /// </summary> 
        public uint FixChipId {
            get { return _fixChipId; }
            set { _fixChipId = value; }
        }

        private string CalculateRandomNumberString(int length) {
            if(length == 0) {
                throw new ArgumentException("length");
            }
            StringBuilder builder = new StringBuilder();
            for(int i = 0; i < length; i++) {
                // Random.Next(1, 9) excludes its upper bound, so each digit is 1 to 8. No zero
                // appears, so the string never has a leading zero and always keeps exactly length
                // digits. A negative length skips the loop and returns an empty string.
                Int32 ranNr = _random.Next(1, 9);
                builder.Append(ranNr.ToString());
            }
            return builder.ToString();
        }
        private UInt64 CalculateRandomNumber(int length) {
            if(length == 0) {
                throw new ArgumentException("length");
            }
            // 19 digits of at most 8 give 8888888888888888888, which fits UInt64; a 20th digit
            // could overflow.
            if(length > 19) {
                throw new ArgumentException("length");
            }
            UInt64 ranNr = 0;
            UInt64 multi = 1;
            for(int i = 0; i < length; i++) {
                // Digits are added from the least significant place upward, each 1 to 8.
                Int32 ranDigit = _random.Next(1, 9);
                ranNr += (UInt64)ranDigit * multi;
                multi *= 10UL;
            }
            return ranNr;
        }
        /// <summary>
        /// Untersucht die übergebene Zahlen-Schablone auf Platzhalter: Ziffer-Array [# # 0 1 2 0-1 3 4 5 6 7]
        /// Es wird ein Array zurückgegeben, das die Struktur der Schablone widerspiegelt, erkennbar daran, 
        /// daß die Nicht-Platzhalter itemweise gemäß der Struktur im erzeugten Array festgehalten werden.
        /// </summary>
        /// <remarks>
        /// Ein Item besteht immer aus der maximalen ununterbrochenen Sequenz von Platzhaltern bzw. 
        /// (in Ermangelung eines neuen Platzhalters) aus Nicht-Platzhaltern in der selben Reihenfolge
        /// wie in der Zahlen-Schablone angegeben.
        /// </remarks>
        private string[] SplitNumberTemplate(string template) {
            // Everything from the first '#' to the last '#' becomes one segment, literals in
            // between included. Example: "12##3#45" splits into "12", "##3#" and "45". A template
            // without '#' comes back whole as a single segment.
            string[] segments = new string[] { template };
            if(template.Contains("#")) {
                List<string> numberSegments = new List<string>();
                int hashIndex = template.IndexOf('#');
                int lastHashIndex = template.LastIndexOf('#');
                if(hashIndex > 0) {
                    numberSegments.Add(template.Substring(0, hashIndex));
                }
                numberSegments.Add(template.Substring(hashIndex, lastHashIndex - hashIndex + 1));
                if(lastHashIndex < (template.Length - 1)) {
                    numberSegments.Add(template.Substring(lastHashIndex + 1, template.Length - (lastHashIndex + 1)));
                }
                segments = numberSegments.ToArray();
            }
            return segments;
        }
        /// <summary>
        /// Erzeugt einen String, der je nach Platzhaltersequenzlänge aus der maximal möglichen Anzahl von verschiedenen
        /// zufälligen Ziffernwerten (max. Länge = 9 Stellen) besteht oder der, der je nach Platzhalteranzahl mit führenden
        /// Nullen aufgefüllt ist, falls die maximale Länge von 9 unterschritten wird.
        /// </summary>
        private string CreateRandomNumberString(string numberTemplate) {
            if(String.IsNullOrEmpty(numberTemplate)) {
                throw new ArgumentNullException("numberTemplate");
            }
            string[] numberParts = this.SplitNumberTemplate(numberTemplate);
            StringBuilder builder = new StringBuilder();

            foreach(string part in numberParts) {
                // A segment starting with '#' is the placeholder run and is replaced entirely by
                // random digits of its length, so literals inside it do not survive. Example:
                // "12##3#45" yields "12", four random digits, then "45".
                if(part.StartsWith("#")) {
                    builder.Append(this.CalculateRandomNumberString(part.Length));
                } else {
                    builder.Append(part);
                }
            }
            return builder.ToString();
        }

        private ulong CreateRandomNumber(string numberTemplate) {
            if(String.IsNullOrEmpty(numberTemplate)) {
                throw new ArgumentNullException("numberTemplate");
            }
            string template = numberTemplate;
            // 1. ensure to have a max of 20 digits because UInt64 has 20 digits!
            if(template.Length > 20) {
                template = template.Substring(0, 20);
            }
            // 2. values > UInt.MaxValue must start with '1'
            if(template.Length == 20) {
                // A template of exactly 20 characters loses its first two characters, whatever
                // they were, and gets "1" plus a digit from 1 to 6 in front, so the parsed value
                // stays below UInt64.MaxValue (18446744073709551615). Example: twenty '#' become
                // "1", "4" and eighteen '#', which gives at most 14888888888888888888; with a 6
                // the maximum is 16888888888888888888.
                template = template.Remove(0, 2);
                template = template.Insert(0, "1");
                template = template.Insert(1, _random.Next(1, 7).ToString());
            }
            string ranNrString = this.CreateRandomNumberString(template);
            return UInt64.Parse(ranNrString);
        } // CreateRandomNumber()

        /// <summary>
        /// Gets the singleton port name; always 'none'.
        /// </summary>
        public override string PortName {
            get {
                return "none";
            }
        }
        #region RecentlyWrittenDataCarrier
        /// <summary>
        /// Determines whether the next data carrier read operation is simulated by the most recently written data carrier, 
        /// in case such information is available. <br/> <see cref="RecentlyWrittenDataCarrier"/>
        /// </summary>
        public bool ReadRecentlyWrittenDataCarrier {
            get { return _readRecentlyWrittenDataCarrier; }
            set { _readRecentlyWrittenDataCarrier = value; }
        }
        /// <summary>
        /// Gets/sets the data carrier that Simulator keeps in mind as 'recently written'. Thus when simulating a read 
        /// event it is the simulated representation of the data carrier that is physically loaded to the reader.
        /// This property is in charge only in case a physical data carrier is expected to be loaded prior to write
        /// attempts. <br>In this case an application could set the recently written data carrier 
        /// with the value of the data carrier that is loaded and now about to become written. 
        /// It could use this property setter for that purpose.</br>
        /// </summary>
        public DataCarrier RecentlyWrittenDataCarrier {
            get { return _recentlyWrittenDataCarrier; }
            set { _recentlyWrittenDataCarrier = value; }
        }
        /// <summary>
        /// Gets the data carrier that Simulator has read most recently; cleared when a ticket is printed.
        /// </summary>
        public DataCarrier RecentlyReadDataCarrier {
            get { return _recentlyReadDataCarrier; }
            protected set { _recentlyReadDataCarrier = value; }
        }
        private void DeleteLayers(DataCarrier dataCarrier) {
            lock(_synchronizer) {
                // Layers are collected first and removed afterwards, so the Layers sequence is not
                // changed while it is being enumerated.
                List<Layer> list = new List<Layer>();
                foreach(Layer layer in dataCarrier.Layers) {
                    if(layer.LayerAction == LayerAction.Delete) {
                        list.Add(layer);
                    }
                }
                foreach(Layer layer2 in list) {
                    dataCarrier.Remove(layer2);
                }
            }
        }
        #endregion RecentlyWrittenDataCarrier
        #endregion Properties

        #region Events
        public event EventHandler ModelChanged;
        protected void OnModelChanged(EventArgs args) {
            if(ModelChanged != null) {
                ModelChanged(this, args);
            }
        }

        public void RaiseTicketDetected(TicketDetectedEventArgs args) {
            lock(_synchronizer) {
                this.OnTicketDetected(args);
            }
        }

        public void RaiseTicketInserted(TicketInsertedEventArgs args) {
            lock(_synchronizer) {
                this.OnTicketInserted(args);
            }
        }

        public void RaiseTicketRemoved(TicketRemovedEventArgs args) {
            lock(_synchronizer) {
                this.OnTicketRemoved(args);
            }
        }

        public void RaisePowerStateChanged(PowerStateChangedEventArgs args) {
            this.OnStateChanged(args);
        }
        #endregion Events

        #region ITicketPrinter
        /// <summary>
        /// Prints the specified imprint (combination of bitmap layer and barcode layer). The specified instance
        /// acts as print buffer.
        /// </summary>
        /// <param name="imprint"></param>
        /// <param name="printParams"></param>
        /// <exception cref="ArgumentNullException"></exception>
        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams) {
            if(imprint == null) {
                throw new ArgumentNullException("imprint");
            }
            if(printParams == null) {
                throw new ArgumentNullException("printParams");
            }
            lock(_synchronizer) {
                this.PrintTicketImpl(imprint, printParams);
                // Simulated print time of 100 ms with the lock held. ModelChanged handlers run on
                // this thread while the lock is still held.
                System.Threading.Thread.Sleep(100);
                OnModelChanged(new EventArgs());
            }
        } // PrintTicket()
        /// <summary>
        /// Prints the CoderSimulatorDevice's internal print buffer - must have been set by the <see cref="Bitmap2"/> property.
        /// </summary>
        public TicketPrintResult PrintTicket(TicketPrintParams printParams) {
            TicketPrintResult result = new TicketPrintResult();
            lock(_synchronizer) {
                this.PrintTicketImpl(printParams);
                if(printParams.Eject) {
                    // No transport happens here; Ejected only echoes printParams.Eject.
                    result.Ejected = true;
                }
                System.Threading.Thread.Sleep(100);
                OnModelChanged(new EventArgs());
            }
            return result;
        } // PrintTicket()

        /// <summary>
        /// Pure virtual implementation method.
        /// </summary>
        /// <param name="imprint"></param>
        protected virtual void PrintTicketImpl(Bitmap imprint, TicketPrintParams printParams) {
            // Monitor locks are reentrant, so taking _synchronizer again inside the public
            // wrapper's lock does not block.
            lock(_synchronizer) {
                // just set the imprint as the last printed ticket
                this.Bitmap2 = imprint;
                // Printing drops the kept read result, so IsDataCarrierPresent turns false for all
                // antennas but the back slot.
                _recentlyReadDataCarrier = null;
            }
        }
        /// <summary>
        /// Pure virtual implementation method.
        /// </summary>
        protected virtual void PrintTicketImpl(TicketPrintParams printParams) {
            lock(_synchronizer) {
                _recentlyReadDataCarrier = null;
            }
        }
        /// <summary>
        /// Clears the internal print buffers.
        /// <seealso cref="ITicketPrinter.ClearPrintBuffer()"/>
        /// </summary>
        public void ClearPrintBuffer() {
            lock(_synchronizer) {
                this.ClearPrintBufferImpl();

            }
        } // ClearPrintBuffer()

        protected virtual void ClearPrintBufferImpl() {
            this.Bitmap2 = null;
        }

        public void UpdatePrintBuffer(Bitmap imprint) {
            if(imprint == null) {
                throw new ArgumentNullException("imprint");
            }
            lock(_synchronizer) {
                this.UpdatePrintBufferImpl(imprint);
            }
        }

        protected virtual void UpdatePrintBufferImpl(Bitmap imprint) {
            if(imprint == null) {
                throw new ArgumentNullException("imprint");
            }
            // first imprint?
            if(Bitmap2 == null) {
                // The first imprint is stored as it is, without white keying.
                Bitmap2 = imprint;
            } else {
                // connect specified imprint with current (=already existing) imprint
                Bitmap ticketBmp = (Bitmap)Bitmap2.Clone();
                using(ImageAttributes imageAttributes = new ImageAttributes()) {
                    //make the color transparent before drawing the bitmap
                    imageAttributes.SetColorKey(System.Drawing.Color.White, System.Drawing.Color.White);
                    using(Graphics graph = Graphics.FromImage(ticketBmp)) {
                        Rectangle r = new Rectangle(0, 0, ticketBmp.Width, ticketBmp.Height);
                        // Source and target rectangles both use the buffer's size, so the imprint
                        // is copied pixel for pixel from its top-left corner. Parts of a larger
                        // imprint beyond that size are dropped.
                        graph.DrawImage(imprint, r, 0, 0, ticketBmp.Width, ticketBmp.Height, GraphicsUnit.Pixel, imageAttributes);
                    }
                }
                Bitmap2 = ticketBmp;
                ticketBmp.Dispose();
            }
        }
        /// <summary>
        /// Gets or sets the internal 'print buffer' (not the current physical bitmap on the printer).
        /// </summary>
        public Bitmap Bitmap2 {
            get { return _imprint; }
            set {
                lock(_synchronizer) {
                    // The setter disposes the current buffer and stores a clone of value, so the
                    // caller keeps ownership of the bitmap it passed. The getter hands out the
                    // internal instance, which the next set or Shutdown disposes; callers must not
                    // keep it beyond that. Null empties the buffer, and ModelChanged fires on
                    // every set, including null.
                    if(_imprint != null) {
                        _imprint.Dispose();
                        _imprint = null;
                    }
                    if(value != null) {
                        _imprint = (Bitmap)value.Clone();
                    }
                    OnModelChanged(new EventArgs());
                }
            }
        } // Bitmap2
        /// <summary>
        /// Gets true if printer buffer is not empty, otherwise false.
        /// </summary>
        public bool Filled {
            // True while the print buffer holds an image.
            get { return _imprint != null; }
        }
        /// <summary>
        /// Gets type, extent and resolution of bitmap layer and barcode layer in order to calculate imprints
        /// for the corresponding printer.
        /// At least one additional call to <see cref="PrinterCapabilities"/> of the corresponding printer with desired
        /// <see cref="TorvoZo.Pal.PrinterCapabilitiesOption"/> is required to determine accurate capabilities!
        /// </summary>
        /// <exception cref="TorvoZo.Pal.PrinterException"><see cref="PrinterException"/></exception>
        public TicketPrinterCapabilities TicketPrinterCapabilities {
            get { return this.DeviceSO.Capabilities.PrintingCaps; }
        }
        /// <summary>
        /// Print a test card to verify the correct mechanism of the card printer/encoder. <br />
        /// <para>
        /// If the card is ready for encoding and is within the encoding level the test card print is
        /// carried out immediately after and before eventually printing a card. <br />
        /// If the card is not ready for encoding, but in the encoder module, the encoder will feed the card to 
        /// a ready position (into the encoding level) and print the card. If the card is not encoded properly, 
        /// the card will go back to the ready position. 
        /// </para>
        /// </summary>
        /// <param name="printParams"></param>
        public void PrintTestCard(TicketTestCardParams printParams) {
            // nop
        } // PrintTestCard
        #endregion ITicketPrinter


        #region ITicketEraser
        public TicketEraseMode EraseMode {
            get { return this.eraseMode; }
            set {
                lock(_synchronizer) {
                    this.eraseMode = value;
                    OnModelChanged(new EventArgs());
                }
            }
        }
        /// <summary>
        /// Erase the Print Ribbon (if present).
        /// </summary>
        /// <param name="eraseParams">Determines the erase range and whether or not card is ejected.</param>
        public TicketEraseResult EraseTicket(TicketEraseParams eraseParams) {
            TicketEraseResult result = new TicketEraseResult();
            lock(_synchronizer) {
                this.EraseTicketImpl(eraseParams);
                // The eject moves the card only if it is Internal. Ejected reports the request,
                // not the move.
                if(eraseParams.Eject) {
                    this.Eject(this.DefaultEjectPosition);
                }
                if(eraseParams.Eject) {
                    result.Ejected = true;
                }
            }
            return result;
        } // EraseTicket()

        protected virtual void EraseTicketImpl(TicketEraseParams eraseParams) {
            lock(_synchronizer) {
                // A missing range clears the whole buffer. With a range, only a white band is
                // painted, and an empty buffer is left empty.
                if(eraseParams.EraseRange == null) {
                    this.Bitmap2 = null;
                } else if(this.Bitmap2 != null) {
                    // erase the bitmap layer only in the specified range
                    Bitmap bmp = (Bitmap)this.Bitmap2.Clone();
                    float rangeLowerMm = eraseParams.EraseRange.LowerBound;
                    float rangeHeightMm = eraseParams.EraseRange.UpperBound - eraseParams.EraseRange.LowerBound;
                    using(Graphics gph = Graphics.FromImage(bmp)) {
                        // With the Millimeter page unit, the band and VisibleClipBounds.Right are
                        // in millimetres. Example: a range from 10 to 25 paints a band 15 mm high,
                        // starting 10 mm from the top, across the full width.
                        gph.PageUnit = GraphicsUnit.Millimeter;
                        gph.FillRectangle(System.Drawing.Brushes.White, 
                                          new RectangleF(0, rangeLowerMm, gph.VisibleClipBounds.Right, rangeHeightMm));
                    }
                    this.Bitmap2 = bmp;
                    bmp.Dispose();
                }
                // The delay is taken inside the lock, so other device calls wait for the simulated
                // erase.
                System.Threading.Thread.Sleep(100);     // take some time for it
            }
        } // EraseTicketImpl()
        #endregion ITicketEraser

        #region ITicketTransporter
        public int TrayCount { get { return this.trayCount; } }

        public bool IsValidTray(int tray) {
            // Zero-based index; with 3 trays the valid values are 0, 1 and 2.
            return ((tray >= 0) && (tray < this.trayCount));
        }

        public TicketPosition CurrentTray { 
            get { 
                TicketPosition returnValue;
                lock(_synchronizer) {
                    returnValue = _currentTray;
                }
                return returnValue;
            } 
        }

        public void PositionateTray(TicketPosition tray) {
            lock(_synchronizer) {
                _currentTray = tray;
                this.OnModelChanged(new EventArgs());
            }
        }
        #region ITicketTransporter Events
        /// <summary>
        /// Occurs when a card is removed from the encoder.
        /// </summary>
        public event EventHandler<TicketRemovedEventArgs> TicketRemoved;
        /// <summary>
        /// Occurs when a card is inserted at the encoder.
        /// </summary>
        public event EventHandler<TicketInsertedEventArgs> TicketInserted;

        protected virtual void OnTicketRemoved(TicketRemovedEventArgs args) {
            if(this.TicketRemoved != null) {
                this.TicketRemoved(this, args);
            }
        }
        protected virtual void OnTicketInserted(TicketInsertedEventArgs args) {
            if(this.TicketInserted != null) {
                this.TicketInserted(this, args);
            }
        }
        #endregion ITicketTransporter Events
        #endregion

        #region ICo460Device
        /// <summary>
        /// Opens the shutter in front of the reader antenna. <br/>
        /// Raises device exception in case of failures.
        /// </summary>
        public void OpenShutter() {
            lock(_synchronizer) {
                this.OpenShutterImpl();
            }
        }

        /// <summary>
        /// Virtual method to be override by derived class.
        /// </summary>
        protected virtual void OpenShutterImpl() {
            // raise device exception in case of failures.
        }

        /// <summary>
        /// Closes the shutter in front of the reader antenna.<br/>
        /// Raises device exception in case of failures.
        /// </summary>
        public virtual void CloseShutter() {
            // raise device exception in case of failures.
        }

        /// <summary>
        /// Switches ventilating fan on or off. <br/>
        /// Raises device exception in case of failures.
        /// </summary>
        /// <remarks>Available for Flash 1000 (overheadthreshold) and FlashBoGate (hardcoded temperature).</remarks>
        /// <param name="freshAirOffTemp">Temperature for switching off the fan.</param>
        /// <param name="freshAirOnTemp">Temperature for switching on the fan.</param>
        public virtual void SetFreshAirLevel(int freshAirOffTemp, int freshAirOnTemp) {
            // raise device exception in case of failures.
        }

        /// <summary>
        /// Activate or deactivate internal heating. <br/>
        /// Raises device exception in case of failures.
        /// </summary>
        /// <remarks>Available for Flash 1000 (overheadthreshold) and FlashBoGate (hardcoded temperature).</remarks>
        /// <param name="heatingOnTemp">Temperature for switching on heating.</param>
        /// <param name="heatingOffTemp">Temperature for switching off heating.</param>
        public virtual void SetHeatingLevel(int heatingOnTemp, int heatingOffTemp) {
            // raise device exception in case of failures.
        }

        /// <summary>
        /// Gets the current heating status of the reader. <br/>
        /// Raises device exception in case of failures.
        /// </summary>
        /// <remarks>Available for Flash 1000 (overheadthreshold) and FlashBoGate (hardcoded temperature).</remarks>
        /// <returns></returns>
        public Co460.HeatingStatus GetHeatingStatus() {
            return new Co460.HeatingStatus(24, 30, 50, 33, 0, 25, 5, 10, 40, 45);
        }

        /// <summary>
        /// Imprints the magnetic stripe of the ticket in insert position 
        /// with data of the data carrier that has been written previously.
        /// </summary>
        /// <param name="eject"></param>
        public void EraseMagneticTicket(bool eject) {
            // nop
        }

        /// <summary>
        /// Imprints the magnetic stripe of the ticket in insert position 
        /// with specified data of the data carrier.
        /// </summary>
        /// <param name="dataCarrier"></param>
        /// <param name="writeParams"></param>
        public void WriteMagneticStripeData(DataCarrier dataCarrier, DataCarrierWriteParams writeParams) {
            // nop
        }

        /// <summary>
        /// Feeds card to reject position, using the default feed speed and displays a 
        /// card discarded message in the indicator window.
        /// </summary>
        public void DiscardTicket() {
            // nop
        }

        /// <summary>
        /// Feeds card to reject position, using the default feed speed and displays a 
        /// card discarded message in the indicator window.
        /// </summary>
        public void DiscardTicket(bool suppressExc) {
            // nop
        }


        /// <summary>
        /// Feeds card to reject position, using the default feed speed and displays a 
        /// card discarded message in the indicator window.
        /// </summary>
        public void DiscardTicket(TicketPosition destination) {
            // nop
        }

        /// <summary>
        /// Feeds card to reject position, using the default feed speed and displays a 
        /// card discarded message in the indicator window.
        /// </summary>
        public void DiscardTicket(TicketPosition destination, bool suppressExc) {
            // nop
        }

        /// <summary>
        /// Handles the Co460s reject and discard 3 card mechanisms..
        /// </summary>
        public void DiscardAllTickets() {
            // nop
        }

        /// <summary>
        /// Handles the Co460s reject and discard 3 card mechanisms..
        /// </summary>
        public void DiscardAllTickets(bool suppressExc) {
            // nop
        }

        /// <summary>
        /// Handles the Co460s reject and discard 3 card mechanisms..
        /// </summary>
        public void DiscardAllTickets(TicketPosition destination) {
            // nop
        }

        /// <summary>
        /// Handles the Co460s reject and discard 3 card mechanisms..
        /// </summary>
        public void DiscardAllTickets(TicketPosition destination, bool suppressExc) {
            // nop
        }

        /// <summary>
        /// Sets intensity of scanner LED illumination.
        /// </summary>
        /// <param name="ledPosition"></param>
        public void SetScannerLedLightIntensity(Co460.ScannerLedPosition ledPosition,
                                                int visibleIntensity,
                                                int infraredIntensity) {
            // nop
        }

        /// <summary>
        /// Turns power supply for infrared scanner LED on or off. <br/>
        /// </summary>
        /// <param name="onOff"></param>
        public void SwitchBarcodeScannerIRLed(bool onOff) {
            // nop
        }

        /// <summary>
        /// Gets the type of the installed magnetic head and all available recording densities 
        /// (LoCo, HiCo or 210 / 75 Oersteds).
        /// Device raises command exception in case of failures.
        /// </summary>
        /// <returns></returns>
        public Co460.MagneticDataSettings GetMagneticDataSettings() {
            return new Co460.MagneticDataSettings();
        }
        /// <summary>
        /// Reads magnetic field strength from raw stripe data in specific field sizes [bytes]. 
        /// Offset and size specify the range to sample.
        /// Device raises command exception in case of failures.
        /// </summary>
        /// <param name="offset"></param>
        /// <param name="size"></param>
        /// <returns></returns>
        public Co460.MagneticDataSample GetMagneticDataSample(int offset, int size) {
            return new Co460.MagneticDataSample(0,new byte[0]);
        }

        /// <summary>
        /// Deprecated!
        /// 
        /// Retrieves the complete set of magnetic track IDs of the card in insert position.
        /// Device raises command exception in case of failures.
        /// </summary>
        /// <remarks>
        /// Device raises command exception in case the <see cref="CommandExceptionCode.DataCarrierFormatError" /> occurred.
        /// the <see cref="MagneticTrackInfo"/> is in this case still containing all detailed error information.
        /// </remarks>
        /// <exception cref="CommandException"></exception>
        public MagneticTrackInfo RetrieveMagneticTrackInfo() {
            return new MagneticTrackInfo();
        }

        public void MoveTicket(float velocity, float distance) {
            // nop
        }

        /// <summary>
        /// This method must not be called at instances where property <see cref="PrinterCapabilitiesOption.StripeReaderWriter"/> was FALSE!
        /// Device does neither raise command exceptions nor device exceptions in case of failures. 
        /// </summary>
        /// <remarks>Device does neither raise command exceptions nor device exceptions in case of failures.</remarks>
        /// <param name="hardware"></param>
        /// <returns></returns>
        public bool IsEquippedWith(Co460.UtilisationBits hardware) {
            return true;
        }

        public Co460.Utilisation GetDeviceEquipment() {
            return new Co460.Utilisation { 
                Bits = Co460.UtilisationBits.AllKnownComponents,
                PrinterResolutionX = 300,
                PrinterResolutionY = 300,
            };
        }

        public Co460.Utilisation RetrieveDeviceEquipment() {
            return new Co460.Utilisation {
                Bits = Co460.UtilisationBits.AllKnownComponents,
                PrinterResolutionX = 300,
                PrinterResolutionY = 300,
            };
        }

        /// <summary>
        /// Synchronously inquiries the positions of all data carriers in the media path. <br/>
        /// Raises device exception in case of failures.
        /// </summary>
        /// <returns>Positions of all data carriers in the media path.</returns>
        public Co460.CardPositions RetrieveCardPositions() {
            Co460.CardPositions cardPos = new Co460.CardPositions();
            lock(_synchronizer) {
                // Only the field for the tracked position is set to Unknown, and Front and Manual
                // both map to Slot. For FrontTray, the trays, Retract and any other position,
                // every field keeps its default.
                switch(_currentTicketPosition) {
                    case TicketPosition.Front: {
                        cardPos.Slot = Co460.CardType.Unknown;
                        break;
                    }
                    case TicketPosition.Manual: {
                        cardPos.Slot = Co460.CardType.Unknown;
                        break;
                    }
                    case TicketPosition.Internal: {
                        cardPos.ReadPos = Co460.CardType.Unknown;
                        break;
                    }
                    case TicketPosition.Leporello1: {
                        cardPos.Leporello1 = Co460.CardType.Unknown;
                        break;
                    }
                    case TicketPosition.Leporello2: {
                        cardPos.Leporello2 = Co460.CardType.Unknown;
                        break;
                    }
                    case TicketPosition.ParkPosition1: {
                        cardPos.ParkPosition1 = Co460.CardType.Unknown;
                        break;
                    }
                    case TicketPosition.ParkPosition2: {
                        cardPos.ParkPosition2 = Co460.CardType.Unknown;
                        break;
                    }
                }
            }
            return cardPos;
        }

        /// <summary>
        /// Reconfigures the device. This may become necessary in case a current FirmwareUpdate affects
        /// user defined data similar to uploading a new hex build causes the user defined data to become lost.
        /// Starting with LEGIC mandant version 3 this routine preserves all user defined data.
        /// </summary>
        public void Reconfigure() {
            // Waits one second to mimic the time a reconfiguration takes.
            System.Threading.Thread.Sleep(1000);
        }
        #endregion ICo460Device

        #region ITicketTransporter
        /// <summary>
        /// <see cref="ITicketTransporter.AvailablePositions"/>
        /// </summary>
        TicketPosition[] _availablePositions;
        /// <summary>
        /// Returns list of valid ticket positions, e.g. for eject/feede device operations.
        /// </summary>
        public TicketPosition[] AvailablePositions { get { return _availablePositions; } }
        /// <summary>
        /// <see cref="ITicketTransporter.SupportedTicketPositions"/>
        /// </summary>
        public TicketPosition[] SupportedTicketPositions { get { return this.AvailablePositions; } }
        /// <summary>
        /// <see cref="ITicketTransporter.Current"/>
        /// </summary>
        public TicketPosition Current { get { return _currentTicketPosition; } }
        /// <summary>
        /// <see cref="ITicketTransporter.Eject"/>
        /// </summary>
        public void Eject(TicketPosition destination) {
            lock(_synchronizer) {
                // The card moves only when it is Internal. From any other position the call does
                // nothing and raises no event.
                if(_currentTicketPosition == TicketPosition.Internal) {
                    this.EjectImpl(destination);
                }
            }
        }

        protected virtual void EjectImpl(TicketPosition destination) {
            lock(_synchronizer) {
                // Trays 1 to 3 are rejected only when no tray exists, and both constructors set
                // trayCount to 3. Any other destination is accepted as given.
                if(trayCount < 1) {
                    if((destination == TicketPosition.Tray1) ||
                       (destination == TicketPosition.Tray2) ||
                       (destination == TicketPosition.Tray3)) {
                        throw new ArgumentException("Cannot eject to tray - no trays detected!");
                    }
                }
                _currentTicketPosition = destination;
                this.OnModelChanged(new EventArgs());
            }
        }
        /// <summary>
        /// <see cref="ITicketTransporter.Eject()"/>
        /// </summary>
        public void Eject() {
            // Eject() and Eject(TicketEjectParams) both go to DefaultEjectPosition.
            this.Eject(_defaultEjectPosition);
        }
        /// <summary>
        /// <see cref="ITicketTransporter.Eject(TicketEjectParams)"/>
        /// </summary>
        public void Eject(TicketEjectParams ejectParams) {
            this.Eject(_defaultEjectPosition);
        }
        /// <summary>
        /// <see cref="ITicketTransporter.DefaultEjectPosition"/>
        /// </summary>
        public TicketPosition DefaultEjectPosition {
            get { return _defaultEjectPosition; }
            set {
                // Only Front, FrontTray and Retract are accepted. The check runs before the lock,
                // so a bad value changes nothing and raises no event.
                if((value != TicketPosition.Front) && (value != TicketPosition.FrontTray) && (value != TicketPosition.Retract)) {
                    throw new ArgumentException("invalid value for EjectPosition!", "value");
                }
                lock(_synchronizer) {
                    _defaultEjectPosition = value;
                    this.OnModelChanged(new EventArgs());
                }
            }
        }
        /// <summary>
        /// <see cref="ITicketTransporter.Feed(TicketFeedParams)"/>
        /// </summary>
        public void Feed(TicketFeedParams feedParams) {
            this.FeedImpl(feedParams);
        }

        protected virtual void FeedImpl(TicketFeedParams feedParams) {
            lock(_synchronizer) {
                TicketPosition source = feedParams.FeedPosition;
                // verify specified source
                if(trayCount < 1) {
                    if((source == TicketPosition.Tray1) ||
                       (source == TicketPosition.Tray2) ||
                       (source == TicketPosition.Tray3)) {
                        throw new DeviceException("Cannot feed from tray - no trays detected!");
                    }
                }
                // in case desired source position is a tray - changed current tray
                if((source == TicketPosition.Tray1) ||
                    (source == TicketPosition.Tray2) ||
                    (source == TicketPosition.Tray3) ||
                    (source == TicketPosition.Leporello1) ||
                    (source == TicketPosition.Leporello2)) {
                    // Feeding from a tray or leporello makes it the current tray. Other sources,
                    // such as Manual from Feed(), leave CurrentTray unchanged.
                    _currentTray = source;
                }
                // Every feed puts the card Internal, which is the precondition for Eject to move
                // it.
                _currentTicketPosition = TicketPosition.Internal;
                this.OnModelChanged(new EventArgs());
            }
        }
        /// <summary>
        /// <see cref="ITicketTransporter.Feed(TicketPosition,int)"/>
        /// </summary>
        public void Feed(TicketPosition source, int timeout) {
            this.Feed(new TicketFeedParams(source));
        }
        /// <summary>
        /// <see cref="ITicketTransporter.Feed(TicketPosition)"/>
        /// </summary>
        public void Feed(TicketPosition source) {
            this.Feed(new TicketFeedParams(source));
        }
        /// <summary>
        /// <see cref="ITicketTransporter.Feed()"/>
        /// </summary>
        public void Feed() {
            this.Feed(new TicketFeedParams(TicketPosition.Manual));
        }
        /// <summary>
        /// <see cref="ITicketTransporter.IsTicketInPosition(TicketPosition)"/>
        /// </summary>
        public bool IsTicketInPosition(TicketPosition position) {
            bool isTicketInPosition = false;
            lock(_synchronizer) {
                if(_currentTicketPosition == position) {
                    isTicketInPosition = true;
                } else {
                    // Trays and leporellos always report a card, as if always stocked. Every other
                    // position matches only the tracked position.
                    switch(position) {
                        case TicketPosition.Tray1:               
                        case TicketPosition.Tray2:
                        case TicketPosition.Tray3:
                        case TicketPosition.Leporello1:
                        case TicketPosition.Leporello2: {
                            isTicketInPosition = true;
                            break;
                        } 
                    }
                }
            }
            return isTicketInPosition;
        }
        /// <summary>
        /// <see cref="ITicketTransporter.IsTicketInPosition(TicketPosition,bool)"/>
        /// </summary>
        public bool IsTicketInPosition(TicketPosition position, bool suppressException) {
            return this.IsTicketInPosition(position);
        }
        /// <summary>
        /// <see cref="ITicketTransporter.IsTicketInPosition(IList&lt;TicketPosition&gt;,boolean)"/>
        /// </summary>
        public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException) {
            bool isTicketInPosition = false;
            // Returns at the first position that reports a card; an empty list gives false.
            foreach(TicketPosition position in positionList) {
                isTicketInPosition = this.IsTicketInPosition(position, suppressException);
                if(isTicketInPosition) {
                    break;
                }
            }
            return isTicketInPosition;
        }
        #endregion ITicketTransporter

        #region ITicketDataCarrierReader
        /// <summary>
        /// Fires when new DataCarrier has been read.
        /// </summary>
        public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead;

        /// <summary>
        /// <see cref="ITicketDataCarrierReader.DetermineSingleReadPosition"/>
        /// </summary>
        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType) {
            return new DataCarrierReadWritePosition[] { DataCarrierReadWritePosition.InternalAntenna };
        }
        /// <summary>
        /// Gets supported chip Ids <see cref="ChipId"/>.
        /// </summary>
        /// <remarks>Test device returns a fixed collection of enabled chip types.</remarks>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds {
            get {
                return _enabledChipIds;
            }
        } // EnabledChipIds()

        /// <summary>
        /// <see cref="ITicketDataCarrierReader.ReadDataCarrier(TicketFeedParams,DataCarrierReadParams,int)"/>
        /// </summary>
        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout) {
            DataCarrierReadResult result = new DataCarrierReadResult();
            lock(_synchronizer) {
                // Feeds only when the card is not already Internal. The timeout is not used.
                if(!this.IsTicketInPosition(TicketPosition.Internal)) {
                    this.Feed(feedParams);
                }
                DataCarrier dataCarrier = this.ReadDataCarrierImpl(readParams);
                result.AssignDataCarrier(dataCarrier);
                // The eject after the read moves the card only if it is Internal.
                if(readParams.Eject) {
                    this.Eject(this.DefaultEjectPosition);
                }
            }
            return result;
        } // ReadDataCarrier()

        /// <summary>
        /// <see cref="ITicketDataCarrierReader.ReadDataCarrier(DataCarrierReadParams,int)"/>
        /// </summary>
        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout) {
            DataCarrierReadResult result = new DataCarrierReadResult();
            lock(_synchronizer) {
                DataCarrier dataCarrier = this.ReadDataCarrierImpl(readParams);
                result.AssignDataCarrier(dataCarrier);
                if(readParams.Eject) {
                    this.Eject(this.DefaultEjectPosition);
                }
            }
            return result;
        } // ReadDataCarrier()

        protected virtual DataCarrier ReadDataCarrierImpl(DataCarrierReadParams readParams) {
            if(readParams == null) {
                throw new ArgumentNullException("readParams");
            }
            DataCarrier dataCarrier = null;

            lock(_synchronizer) {
                // if so configured in any case read the recently written data carrier...
                if(_readRecentlyWrittenDataCarrier && _recentlyWrittenDataCarrier != null) {
                    dataCarrier = _recentlyWrittenDataCarrier.Clone();
                    // Layers of the returned clone are marked Read so the result looks like data
                    // read from the card.
                    foreach(Layer layer in dataCarrier.Layers) {
                        layer.LayerAction = LayerAction.Read;
                    }
                } else {
                    // at the moment do not support chip Id 12 - let it fall through to a result with no identification..
                    if(!_useRandomizer && (_fixChipId == 12) && 
                        readParams.ContainsReadPosition(DataCarrierReadWritePosition.BarcodeScanner)) {
                        string number = _fixSerialNumber.ToString();
                        BarcodeSymbology barcodeType = BarcodeSymbology.Code2of5InterleavedGS1;
                        Identification identification = IdentificationHelper.CreateBarcodeTicketIdentification(number, barcodeType);
                        dataCarrier = new DataCarrier(identification);
                    } else if(readParams.ContainsReadPosition(DataCarrierReadWritePosition.InternalAntenna)) {
                        UInt32 chipId = _fixChipId;
                        // FixSerialNumber is parsed before UseRandomizer is checked, so it must
                        // hold a decimal number that fits UInt64 even when random ids are used;
                        // otherwise the parse throws and no carrier is read.
                        UInt64 number = UInt64.Parse(_fixSerialNumber);
                        if(_useRandomizer) {
                            // The random value is narrowed to UInt32, so the chip id template
                            // should only produce values up to 4294967295.
                            chipId = (UInt32)this.CreateRandomNumber(RandomChipIdTemplate);
                            number = this.CreateRandomNumber(RandomSerialNumberTemplate);
                        }
                        // SerialNumberOnly is a flag bit in ReadOption; any other bits set
                        // alongside it do not matter.
                        bool serialNumberOnly = (readParams.ReadOption & DataCarrierReadOption.SerialNumberOnly) != 0 ? true : false;
                        Identification identification = IdentificationHelper.CreateTicketIdentification(chipId, number, serialNumberOnly);
                        dataCarrier = new DataCarrier(identification, DataCarrierReadWritePosition.InternalAntenna);
                    } else if(readParams.ContainsReadPosition(DataCarrierReadWritePosition.ExternalAntenna)) {
                        UInt32 chipId = _fixChipId;
                        UInt64 number = UInt64.Parse(_fixSerialNumber);
                        if(_useRandomizer) {
                            chipId = (UInt32)this.CreateRandomNumber(RandomChipIdTemplate);
                            number = this.CreateRandomNumber(RandomSerialNumberTemplate);
                        }
                        bool serialNumberOnly = (readParams.ReadOption & DataCarrierReadOption.SerialNumberOnly) != 0 ? true : false;
                        Identification identification = IdentificationHelper.CreateTicketIdentification(chipId, number, serialNumberOnly);
                        dataCarrier = new DataCarrier(identification, DataCarrierReadWritePosition.ExternalAntenna);
                    } else if(readParams.ContainsReadPosition(DataCarrierReadWritePosition.BarcodeScanner)) {
                        string number = _fixSerialNumber.ToString();
                        if(_useRandomizer) {
                            // Random barcodes are 20 digits, each 1 to 8; otherwise the fix serial
                            // number is used unchanged.
                            number = this.CalculateRandomNumberString(20);
                        }
                        BarcodeSymbology barcodeType = BarcodeSymbology.Code2of5InterleavedGS1;
                        Identification identification = IdentificationHelper.CreateBarcodeTicketIdentification(number, barcodeType);
                        dataCarrier = new DataCarrier(identification);
                    } else if(readParams.ContainsReadPosition(DataCarrierReadWritePosition.MagnetReader)) {
                        string number = _fixSerialNumber.ToString();
                        if(_useRandomizer) {
                            // Random magnetic ids are 10 digits, each 1 to 8.
                            number = this.CalculateRandomNumberString(10);
                        }
                        MagnetRecordingType recordingType = MagnetRecordingType.Hico;
                        Identification identification = IdentificationHelper.CreateMagnetTicketIdentification(number, recordingType);
                        dataCarrier = new DataCarrier(identification);
                    }
                }
                // Stored even when no position matched and dataCarrier is null, which makes
                // IsDataCarrierPresent report false for every antenna but IsoBackSlot.
                _recentlyReadDataCarrier = dataCarrier;

                // Fired with a null carrier too; handlers run on the reading thread while the
                // device lock is held.
                if(this .DataCarrierRead != null) {
                    this.DataCarrierRead(this, new DataCarrierReadEventArgs(this, dataCarrier, DateTime.Now));
                }
            }
            return dataCarrier;
        } // ReadDataCarrier()
        /// <summary>
        /// <see cref="ITicketDataCarrierReader.IsDataCarrierPresent"/>
        /// </summary>
        public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna) {
            bool isPresent;
            lock(_synchronizer) {
                // The back slot always reports a carrier. Every other antenna reports one only
                // while a read result is kept, that is after a non-null read and before the next
                // print.
                if(antenna == DataCarrierReadWritePosition.ExternalAntenna) {
                    isPresent = true;
                } else {
                    isPresent = (_recentlyReadDataCarrier != null);
                }
            }
            return isPresent;
        } // ReadDataCarrier()
        #endregion ITicketDataCarrierReader

        #region ITicketDataCarrierWriter
        public void WriteDataCarrier(DataCarrier dataCarrier, DataCarrierWriteParams writeParams) {
            lock(_synchronizer) {
                this.WriteDataCarrierImpl(dataCarrier);
                if(writeParams.Eject) {
                    this.Eject(this.DefaultEjectPosition);
                }
            }
        } // WriteDataCarrier()

        /// <summary>
        /// <see cref="IDataCarrierWriter.WriteDataCarrier(DataCarrier)"/>
        /// </summary>
        public void WriteDataCarrier(DataCarrier dataCarrier) {
            this.WriteDataCarrierImpl(dataCarrier);
        } // WriteDataCarrier()

        protected virtual void WriteDataCarrierImpl(DataCarrier dataCarrier) {
            if(dataCarrier == null) {
                throw new ArgumentNullException("dataCarrier");
            }
            lock(_synchronizer) {
                // store this to let it become the next card to read...
                _recentlyWrittenDataCarrier = dataCarrier.Clone();
                // ReadRemove layers are removed before the barcodes are drawn. The trimmed carrier
                // is what a replay read returns next.
                this.DeleteLayers(_recentlyWrittenDataCarrier);
                this.SendBarcodeLayer(_recentlyWrittenDataCarrier);
            }
        } // WriteDataCarrierImpl()
        /// <summary>
        /// Worker routine to print the barcode layer of a given datacarrier.
        /// </summary>
        /// <param name="dataCarrier"></param>                                
        private void SendBarcodeLayer(DataCarrier dataCarrier) {
            IList<BarcodeLayer> barcodeLayerList = dataCarrier.RetrieveLayers<BarcodeLayer>(LayerAction.Create);
            foreach(BarcodeLayer layer in barcodeLayerList) {
                // Only barcode layers with the Print action and non-empty data are drawn. If all
                // of them are empty, no blank card is created.
                if(layer.GetData().Length > 0) {
                    this.SendBarcodeLayer(layer);
                    continue;
                }
            }
        } // SendBarcodeLayer()
        /// <summary>
        /// Worker routine to print a given barcode layer.
        /// </summary>
        /// <param name="barcodeLayer"></param>
        private void SendBarcodeLayer(BarcodeLayer barcodeLayer) {
            // prepare for modifying ticket imprint
            TicketPrinterCapabilities printingCaps = this.Capabilities.PrintingCaps;

            // compute absolute X/Y by relativating printer resolution (Espon FP-81: 300dpi) and
            // Simulator resolution (96dpi)
            // 53mm/10mm HRI Font: 25.4mm would be 72dpi - for this reason mirror this resolution to keep e.g.
            // the linear distances...
            if(Bitmap2 == null) {       // first write att.
                // On the first write with an empty buffer, a blank white card is created at the
                // printer's pixel size and resolution so the barcode has something to be drawn on.
                Bitmap ticketBmp = new Bitmap(printingCaps.Width, printingCaps.Height, PixelFormat.Format24bppRgb);
                ticketBmp.SetResolution(printingCaps.HorizontalResolution, printingCaps.VerticalResolution);
                using(Graphics graph = Graphics.FromImage(ticketBmp)) {
                    // white ticket please...
                    graph.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit;
                    graph.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor;
                    graph.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
                    graph.Clear(Color.White);
                }
                Bitmap2 = ticketBmp;
                ticketBmp.Dispose();
            }

            // The barcode is drawn on a copy, and the buffer is replaced only at the end. If
            // drawing throws, the previous buffer stays as it was.
            Bitmap ticketBmp2 = (Bitmap)Bitmap2.Clone();

            using(Graphics ticketGfx = Graphics.FromImage(ticketBmp2)) {
                ticketGfx.PageUnit = GraphicsUnit.Pixel;
                // DpiX and DpiY come from the buffer's resolution, which for a freshly created
                // buffer is the printer's. Millimetres convert as dpi * mm / 25.4, truncated by
                // the int cast.
                float horRes = ticketGfx.DpiX;
                float verRes = ticketGfx.DpiY;

                // Default placement when the layer has no WritePosition: 1 mm from the left and 63
                // mm from the top. At 300 dpi, 300 * 1 / 25.4 = 11.81 and 300 * 63 / 25.4 =
                // 744.09, so the pixel position is (11, 744).
                PointF writePosDevice = new PointF(1, 63);
                // Position, size, angle and alignment are all taken from WritePosition when it is
                // present; none of them mixes with the defaults.
                if((barcodeLayer.WritePosition) != null) {
                    writePosDevice = new PointF(barcodeLayer.WritePosition.X, barcodeLayer.WritePosition.Y);
                }
                Point writePosTicket = new Point();
                writePosTicket.X = (int)(horRes * (writePosDevice.X / 25.4f));
                writePosTicket.Y = (int)(verRes * (writePosDevice.Y / 25.4f));

                // Default size is 53 x 10 mm. At 300 dpi, 625.98 and 118.11 truncate to 625 x 118
                // pixels.
                SizeF writeSizeDevice = new SizeF(53f, 10f);                               // 53/10 [mm]
                if((barcodeLayer.WritePosition) != null) {
                    writeSizeDevice = new SizeF(barcodeLayer.WritePosition.Width, barcodeLayer.WritePosition.Height);
                }
                Size writeSizeTicket = new Size();
                writeSizeTicket.Width = (int)(horRes * (writeSizeDevice.Width / 25.4f));
                writeSizeTicket.Height = (int)(verRes * (writeSizeDevice.Height / 25.4f));

                float writeAngle = 0.0f;                         // 0 [deg]
                if((barcodeLayer.WritePosition) != null) {
                    writeAngle = barcodeLayer.WritePosition.Angle;
                }
                StringAlignment writeAlignment = StringAlignment.Center;          // center
                if((barcodeLayer.WritePosition) != null) {
                    writeAlignment = barcodeLayer.WritePosition.Alignment;
                }

                // put the bitmap on the upper left corner a base of...
                Rectangle writeRectangleTicket = new Rectangle();
                writeRectangleTicket.X = writePosTicket.X;
                writeRectangleTicket.Y = writePosTicket.Y;
                writeRectangleTicket.Width = writeSizeTicket.Width;
                writeRectangleTicket.Height = writeSizeTicket.Height;

                // get ready to rock with up to the max chars as possible..
                string writeData = Encoding.ASCII.GetString(barcodeLayer.GetData());
                BarcodeGenerator.Resolution res = new BarcodeGenerator.Resolution(horRes, verRes);
                BarcodeGenerator gen = new BarcodeGenerator();
                // The generator gets the size in millimetres plus the resolution, while the target
                // rectangle on the ticket is in pixels.
                using(Image codeBmp = gen.EncodeInterleaved2of5(writeData, res, writeSizeDevice, writeAlignment)) {
                    // finally...
                    GraphicsHelper.DrawBitmap(ticketGfx, codeBmp, writeRectangleTicket, writeAngle, RotationMode.NoFlip);
                }
            }
            // finally, print it...
            Bitmap2 = ticketBmp2;
            ticketBmp2.Dispose();
        }
        #endregion ITicketDataCarrierWriter

        #region ITicketProducer
        public void Transport(TicketPosition source, TicketPosition destination) {
            this.Transport(source, destination, TransportOptions.None);
        }

        /// <summary>
        /// <see cref="ITicketProducer.Transport(TicketPosition,TicketPosition,TransportOptions)"/>
        /// </summary>
        public void Transport(TicketPosition source, TicketPosition destination, TransportOptions options) {
            this.TransportImpl(source, destination, options);
        } // Transport()

        protected virtual void TransportImpl(TicketPosition source, TicketPosition destination, TransportOptions options) {
            lock(_synchronizer) {
                // Source and options are not checked; the card simply ends up at the destination.
                _currentTicketPosition = destination;
                this.OnModelChanged(new EventArgs());
            }
        } //TransportImpl()
        #endregion ITicketProducer

        #region ITicketProducer2
        CoderSimulatorProductionContext _productionContext;
        /// <summary>
        /// This is a separate lock, so the production state can be read without waiting for device
        /// operations that hold _synchronizer.
        /// </summary>
        private Synchronizer _productionContextSynchronizer;

        private void AssignNewProductionContext(CoderSimulatorProductionContext productionContext) {
            lock(_productionContextSynchronizer) {
                // Only one production runs at a time. A second InitializeTicketProduction before
                // FinalizeTicketProduction throws TicketProductionInterference and keeps the first
                // context.
                if(_productionContext != null) {
                    throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
                }
                _productionContext = productionContext;
            }
        }
        private void ClearProductionContext() {
            lock(_productionContextSynchronizer) {
                _productionContext = null;
            }
        }

        private bool InProductionMode() {
            bool inProd;
            lock(_productionContextSynchronizer) {
                inProd = (_productionContext != null);
            }
            return inProd;
        }
        private CoderSimulatorProductionContext ProductionContext {
            get {
                CoderSimulatorProductionContext prodCtx;
                lock(_productionContextSynchronizer) {
                    prodCtx = _productionContext;
                }
                return prodCtx;
            }
        }
        /// <summary>
        /// <see cref="ITicketProducer2.InitializeTicketProduction"/>
        /// </summary>
        /// <param name="prodParamsList"></param>
        public void InitializeTicketProduction(params ProductionParamsBase[] prodParamsList) {
            ProductionParams prodParams = new ProductionParams();
            TicketFeedParams feedParams = new TicketFeedParams();
            feedParams.FeedPosition = TicketPosition.Internal;
            DataCarrierWriteParams dataCarrierWriteParams = new DataCarrierWriteParams();
            TicketPrintParams printParams = new TicketPrintParams();
            TicketEraseParams eraseParams = new TicketEraseParams();

            // Parameters are matched by runtime type; a later entry of the same type replaces an
            // earlier one, and other types are ignored. Types that are not given keep the defaults
            // above, with feeding from Internal.
            for(int i = 0; i < prodParamsList.Length; i++) {
                if(prodParamsList[i] is ProductionParams) {
                    prodParams = (ProductionParams)prodParamsList[i];
                    continue;
                }
                if(prodParamsList[i] is TicketFeedParams) {
                    feedParams = (TicketFeedParams)prodParamsList[i];
                    continue;
                }
                if(prodParamsList[i] is DataCarrierWriteParams) {
                    dataCarrierWriteParams = (DataCarrierWriteParams)prodParamsList[i];
                    continue;
                }
                if(prodParamsList[i] is TicketPrintParams) {
                    printParams = (TicketPrintParams)prodParamsList[i];
                    continue;
                }
                if(prodParamsList[i] is TicketEraseParams) {
                    eraseParams = (TicketEraseParams)prodParamsList[i];
                    continue;
                }
            }

            CoderSimulatorProductionContext prodContext =
                new CoderSimulatorProductionContext(prodParams, feedParams, dataCarrierWriteParams, printParams, eraseParams);
            this.AssignNewProductionContext(prodContext);
        } // InitializeTicketProduction()

        /// <summary>
        /// <see cref="ITicketProducer2.ProduceNow()"/>
        /// </summary>
        public void ProduceNow() {
            CoderSimulatorProductionContext productionContext = this.ProductionContext;
            // Without a context nothing happens. With one, the only effect is an eject to the
            // default position, which moves the card only if it is Internal.
            if(productionContext != null) {
                if(productionContext.ProdParams.Eject) {
                    this.Eject();
                }
            }
        }

        /// <summary>
        /// <see cref="ITicketProducer2.FinalizeTicketProduction"/>
        /// </summary>
        public void FinalizeTicketProduction() {
            this.ClearProductionContext();
        }

        public void InitProduction(params ProductionParamsBase[] prodParamsList) {
            // simulator is not capable of suspended ticket production...
        }

        public DataCarrier ReadTicket(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout) {
            return new DataCarrier();
        }

        public void SetImprint(Bitmap imprint) {
        }

        public void SetDataCarrier(DataCarrier dataCarrier) {
        }

        public void Produce() {
        }

        public void EndProduction() {
        }
        #endregion ITicketProducer2

        #region ITicketDetector
        /// <summary>
        /// <see cref="ITicketDetector.OnTicketDetected(TicketDetectedEventArgs)"/>
        /// </summary>
        public event EventHandler<TicketDetectedEventArgs> TicketDetected;

        protected virtual void OnTicketDetected(TicketDetectedEventArgs args) {
            // The device is written into args before firing, replacing any Device already set.
            args.Device = this;
            EventsHelper.Fire<TicketDetectedEventArgs>(this.TicketDetected, this, args);
        } // OnTicketDetected()
        #endregion ITicketDetector

        #region ITicketProducer
        /// <summary>
        /// <see cref="ITicketProducer.Activate()"/>
        /// </summary>
        public void Activate() {
            // nop
        }
        /// <summary>
        /// <see cref="ITicketProducer.Deactivate()"/>
        /// </summary>
        public void Deactivate() {
            // nop
        }
        /// <summary>
        /// <see cref="ITicketProducer.IsActivated()"/>
        /// </summary>
        public bool IsActivated() {
            return false;
        }

        /// <summary>
        /// <see cref="ITicketProducer.GetInsertedTickets()"/>
        /// </summary>
        public List<TicketPosition> GetInsertedTickets() {
            return new List<TicketPosition>();
        }

        #endregion ITicketProducer

        #region ICleanableDevice
        /// <summary>
        /// <see cref="ICleanableDevice.StartCleaningCycle"/>
        /// </summary>
        public void StartCleaningCycle() {
            // nop
        }
        /// <summary>
        /// <see cref="ICleanableDevice.OpenDrawer"/>
        /// </summary>
        public void OpenDrawer() {
            // nop
        }
        /// <summary>
        /// <see cref="ICleanableDevice.DrawerState"/>
        /// </summary>
        public DrawerState DrawerState { get { return DrawerState.Closed; } }

        #endregion ICleanableDevice

        #region IEvolisPrinterDevice Members

        #region IUpdatable
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        public string DeviceSerialNumber { get { return this.SerialNumber; } }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.DeviceId"/>		
        /// </summary>
        public string DeviceId { get { return this.SerialNumber; } }

        public string CompleteDeviceSerialNumber { get { return this.SerialNumber; } }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.IsWirelessConnection"/>		
        /// </summary>
        public bool IsWirelessConnection() { return false; }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.CreateFirmwareFileNameFilter"/>		
        /// </summary>
        public FileFilterCollection CreateFirmwareFileNameFilter() { return new FileFilterCollection(); }
        
        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.IsFirmwareFileNameCorrect"/>		
        /// </summary>  
        public bool IsFirmwareFileNameCorrect(string fileName) { return false; }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.CanHandleFirmwareFile"/>		
        /// </summary>
        public bool CanHandleFirmwareFile(string fileName) { return false; }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.CollectFirmwareUpdate"/>		
        /// </summary>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, System.IO.SearchOption searchOption) {
            return new Collection<FirmwareUpdate>();
        }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.CheckFirmwareUpdate"/>		
        /// </summary>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory) {
            return new Collection<FirmwareUpdate>();
        }
        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.CheckFirmwareUpdate"/>		
        /// </summary>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, System.IO.SearchOption searchOption) {
            return this.CheckFirmwareUpdate(directory);
        }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.CheckFirmwareUpdate"/>		
        /// </summary>

        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, System.IO.SearchOption searchOption, bool useDirectoryVersion) {
            return this.CheckFirmwareUpdate(directory);
        }

        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.UpdateFirmware"/>		
        /// </summary>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate) { }
        
        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.UpdateFirmware"/>		
        /// </summary>
        public void UpdateFirmware(string fileName) { }
        /// <summary>
        /// <see cref="TorvoZo.Devices.ClientDevice.IUpdatable.UpdateFirmware"/>		
        /// </summary>
        public void UpdateFirmware(string fileName, int subDeviceId) { }
        #endregion

        #region IState
        public ICollection<Fault> Faults {
            get {return new Collection<Fault> {  };}
        }

        public ICollection<Warning> Warnings {
            get { return new Collection<Warning> {  };}
        }

        public event EventHandler<IncidentEventArgs<Fault>> FaultAppeared;

        public event EventHandler<IncidentEventArgs<Fault>> FaultDisappeared;

        public event EventHandler<IncidentEventArgs<Warning>> WarningAppeared;

        public event EventHandler<IncidentEventArgs<Warning>> WarningDisappeared;
        #endregion

        public int GetSmartCardReaderOffset() { return 1158; }

        public void SetSmartCardReaderOffset(int offset) { }

        public EvolisPrinter.FeederSensorResult GetFeederStatus(EvolisPrinter.FeederSensor sensor) {
            return EvolisPrinter.FeederSensorResult.None;
        }
        #endregion
        #region ITrayUnit
        private TicketPosition _currentTray;
        private int trayCount;
        #endregion
    }

}
