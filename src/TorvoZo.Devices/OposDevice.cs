using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using TorvoZo.Common;
using TorvoZo.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Ticketing;
using System.IO;
using System.Collections.ObjectModel;


namespace TorvoZo.Devices {
	// ==============================================================================================
	#region >>>>> class OposDevice <<<<<<

    /// <summary>
    /// OPOS device class.
    /// </summary>
    public abstract class OposDevice : ClientDevice, IThermoPrinter, ITicketPrinter, IThermoEraser, ITicketEraser, IThermoHead, ITicketPositioner, ITicketProducer, ITicketPrinterDevice, IDataCarrierReader, IDataCarrierWriter, ITicketPrinter2, IUpdatable, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator {
        #region >>>>> private fields <<<<<<<<

        /// <summary>
        /// Handlers of the <c>DataCarrierRead</c> event.
        /// </summary>
        private EventHandler<DataCarrierReadEventArgs> dataCarrierReadHandler;

        /// <summary>
        /// Handlers of the <c>DataCarrierWritten</c> event.
        /// </summary>
        private EventHandler<DataCarrierWriteEventArgs> dataCarrierWrittenHandler;

        /// <summary>
        /// Handlers of the <c>FirmwareUpdateChanged</c> event.
        /// </summary>
        private EventHandler<FirmwareUpdateChangedEventArgs> _firmwareUpdateChanged;

        #endregion

        #region >>>>> constructors / destructor <<<<<<<<

        /// <summary>
        /// Standard Consructor used when to manual add the Communications
        /// </summary>
        protected OposDevice() : base() { }

        #endregion

        #region >>>>>> dispose methods <<<<<<<<

        /// <summary>
        /// Called by <see cref="Dispose()"/> to release ressources.
        /// </summary>
        /// <param name="disposing">false if no unmanaged and managed ressources should be released.</param>
        protected override void Dispose(bool disposing)
        {
            // Shutdown runs only on an explicit Dispose (disposing true) and only while not yet
            // disposed. The finally block passes on to the base even if Shutdown throws.
            try
            {
                if (!Disposed)
                {
                    if (disposing)
                    {
                        #region >>>>>> managed code <<<<<<<<
                        Shutdown();
                        #endregion
                    }
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }
        #endregion

        #region >>>>> Port to OPOS layer <<<<<<
        /// <summary>
        /// Gets the service object.
        /// </summary>
        protected OposDeviceSO SO
        {
            // This is a direct cast: a DeviceSO of another type throws InvalidCastException, and a
            // null DeviceSO yields null. OnDeviceAttach refuses every type other than OposDeviceSO
            // before the base attaches it.
            get { return (OposDeviceSO)this.DeviceSO; }
        }

        /// <summary>
        /// Called from inside Attached()
        /// </summary>
        /// <param name="deviceSO">The new Opos Connection Object</param>
        /// <exception cref="ArgumentNullException"> deviceSO is null</exception>
        /// <exception cref="InvalidOperationException">Opos Connection is from the wrong Type</exception>
        [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
        protected override void OnDeviceAttach(DeviceSO deviceSO) {
		    // Both checks run before the base call, so the base never sees a null or wrongly typed
		    // service object. Null gives ArgumentNullException and a wrong type gives
		    // InvalidOperationException.
		    if (deviceSO == null) throw new ArgumentNullException("deviceSO");
            if(! (deviceSO is OposDeviceSO)) throw new InvalidOperationException("Wrong device type, must be of type 'OposDeviceSO'");
            base.OnDeviceAttach(deviceSO);
            OposDeviceSO so = (OposDeviceSO)deviceSO;
            so.DataCarrierRead += DeviceSO_DataCarrierRead;
        }

        /// <summary>
        /// Called from inside Detached
        /// </summary>
        /// <param name="deviceSO">The new Opos Connection Object</param>
        /// <exception cref="ArgumentNullException"> deviceSO is null</exception>
        /// <exception cref="InvalidOperationException">Opos Connection is from the wrong Type</exception>
        [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
        protected override void OnDeviceDetach(DeviceSO deviceSO) {
		    // These are the same checks as on attach. A wrongly typed object is refused before the
		    // base OnDeviceDetach is called.
		    if (deviceSO == null) throw new ArgumentNullException("deviceSO");
            if (!(deviceSO is OposDeviceSO)) throw new InvalidOperationException("Wrong device type, must be of type 'OposDeviceSO'");
            OposDeviceSO so = (OposDeviceSO)deviceSO;
            so.DataCarrierRead -= DeviceSO_DataCarrierRead;
            base.OnDeviceDetach(deviceSO);
        }
        /// <summary>
        /// Claims the device (overridable).
        /// </summary>
        protected override void OnDeviceClaimed(DeviceClaimOptions options) {
	        base.OnDeviceClaimed(options);
	    }

        /// <summary>
        /// Claims the device (overridable).
        /// </summary>
        protected override void OnDeviceReleased() {
	        base.OnDeviceReleased();
	    }

        /// <summary>
        /// The service object has read a new data carrier
        /// </summary>
        private void DeviceSO_DataCarrierRead(object sender, DataCarrierReadEventArgs args) {
            OnDataCarrierRead(args);
        }

        /// <summary>
        /// The service object has written a new data carrier
        /// </summary>
	    private void DeviceSO_DataCarrierWritten(object sender, DataCarrierWriteEventArgs args) {
            OnDataCarrierWritten(args);
	    }

        #endregion

        #region >>>>> public methods <<<<<

        /// <summary>
        /// Returns the array of supported data carrier read/write positions which
        /// matches the specified media type.
        /// </summary>
        /// <param name="ticketMediaType">Type of the ticket media to match</param>
        /// <returns>Read/write positions which are allowed to read tickets with
        /// the specified media type.</returns>
        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType)
        {
            // Most members follow one rule. Queries about positions, capabilities and identity
            // need only CheckInitialized, while printing, feeding, carrier reads and writes and
            // table changes need CheckClaimed. Put a new member in the matching group.
            CheckInitialized();
            return SO.DetermineSingleReadPosition(ticketMediaType);
        }

        /// <summary>
        /// Gets all enabled chip ids.
        /// </summary>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds
        {
            get
            {
                // Still needs only initialization; callers get a compiler warning because the
                // property is marked Obsolete.
                CheckInitialized();
                return SO.EnabledChipIds;
            }
        }

        /// <summary>
        /// Reads a dataCarrier via the underlying actual device SO.
        /// </summary>
        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout) {
            CheckClaimed();
            return SO.ReadDataCarrier(feedParams, readParams, timeout);
        }

        /// <summary>
        /// Reads a dataCarrier via the underlying actual device SO.
        /// </summary>
        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout) {
            CheckClaimed();
            return SO.ReadDataCarrier(readParams, timeout);
        }

        /// <summary>
        /// Returns <code>true</code> when a data carrier can be read at the given position,
        /// <code>false</code> otherwise. 
        /// </summary>
		public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna) {
	        // Even a presence check needs a claim, like the reads themselves.
	        CheckClaimed();  
            return SO.IsDataCarrierPresent(antenna);
		}

        /// <summary>
        /// Event notification raised whenever a data carrier has been read.
        /// </summary>
        public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead 
        {
            add 
            {
                // This add is lock-free. It reads the current delegate, builds the combined one,
                // and publishes it only if the field still holds what was read. If another thread
                // changed the field in between, CompareExchange returns a different value and the
                // loop retries. Delegate.Combine with a null prev simply returns value, so the
                // first subscriber needs no special case.
                EventHandler<DataCarrierReadEventArgs> prev;
                do
                {
                    prev = dataCarrierReadHandler;
                    EventHandler<DataCarrierReadEventArgs> next = (EventHandler<DataCarrierReadEventArgs>)
                        Delegate.Combine(prev, value);
                    if (System.Threading.Interlocked.CompareExchange<EventHandler<DataCarrierReadEventArgs>>
                        (ref dataCarrierReadHandler, next, prev) == prev) break;
                }
                while (true);
            }
            remove 
            {
                // Removal uses the same retry pattern. Delegate.Remove drops the last occurrence
                // of value, so a handler added twice must be removed twice. Removing the last
                // handler leaves the field null.
                EventHandler<DataCarrierReadEventArgs> prev;
                do
                {
                    prev = dataCarrierReadHandler;
                    EventHandler<DataCarrierReadEventArgs> next = (EventHandler<DataCarrierReadEventArgs>)
                        Delegate.Remove(prev, value);
                    if (System.Threading.Interlocked.CompareExchange<EventHandler<DataCarrierReadEventArgs>>
                        (ref dataCarrierReadHandler, next, prev) == prev) break;
                }
                while (true);
            }
        }

        /// <summary>
        /// Called to notify the <c>DataCarrierRead</c> event handler.
        /// </summary>
        /// <param name="args">Appropriate arguments.</param>
        protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args) {
            // Handlers run synchronously on the thread that raises the event. An exception in a
            // handler propagates to that caller, and handlers after it in the list do not run.
            if (dataCarrierReadHandler != null) dataCarrierReadHandler(this, args);
        }

        /// <summary>
        /// Writes the given Data Carrier via the ServiceObject
        /// </summary>
        public void WriteDataCarrier(DataCarrier dataCarrier) {
            // Both WriteDataCarrier overloads need a claim. The one without writeParams leaves the
            // choice of write parameters to the service object.
            CheckClaimed();  
            SO.WriteDataCarrier(dataCarrier);         
        }

        /// <summary>
        /// Writes the given DataCarrier via the ServiceObject
        /// </summary>
        public void WriteDataCarrier(DataCarrier dataCarrier, DataCarrierWriteParams writeParams) {
	        CheckClaimed();  
            SO.WriteDataCarrier(dataCarrier, writeParams);         
	    }

        /// <summary>
        /// Event notification raised whenever a data carrier hasbeen write.
        /// </summary>
        public event EventHandler<DataCarrierWriteEventArgs> DataCarrierWritten 
        {
            add 
            {
                // This is the same compare-and-swap pattern as DataCarrierRead. A lost race costs
                // another loop pass, never a lost subscription.
                EventHandler<DataCarrierWriteEventArgs> prev;
                EventHandler<DataCarrierWriteEventArgs> next;
                do
                {
                    prev = dataCarrierWrittenHandler;
                    next = (EventHandler<DataCarrierWriteEventArgs>)
                        Delegate.Combine(prev, value);
                    if (System.Threading.Interlocked.CompareExchange<EventHandler<DataCarrierWriteEventArgs>>
                        (ref dataCarrierWrittenHandler, next, prev) == prev) break;
                }
                while (true);
            }
            remove 
            {
                EventHandler<DataCarrierWriteEventArgs> prev;
                EventHandler<DataCarrierWriteEventArgs> next;
                do
                {
                    prev = dataCarrierWrittenHandler;
                    next = (EventHandler<DataCarrierWriteEventArgs>)
                        Delegate.Remove(prev, value);
                    if (System.Threading.Interlocked.CompareExchange<EventHandler<DataCarrierWriteEventArgs>>
                        (ref dataCarrierWrittenHandler, next, prev) == prev) break;
                }
                while (true);
            }
        }

        /// <summary>
        /// Called to notify the <c>DataCarrierWritten</c> event handler.
        /// </summary>
        /// <param name="args">Appropriate arguments.</param>
        protected virtual void OnDataCarrierWritten(DataCarrierWriteEventArgs args) {
            // As with OnDataCarrierRead, handlers run synchronously on the calling thread, and a
            // throwing handler stops the rest.
            if (dataCarrierWrittenHandler != null) dataCarrierWrittenHandler(this, args);
        }

		#region Implementation of IThermoPrinter

        /// <summary>
        /// Imprints the given Ticket & Logo. Pulse the printer to a fixed ending position.
        /// </summary>
        /// <param name="imprint">The image to imprint. Null cannot be used.</param>
        /// <param name="printParams">The ticket print params.</param>
        /// <exception cref="ArgumentNullException">Imprint is null.</exception>
        /// <remarks>
        /// Some printer models doesn't support double-sided printing. All available options for <c>TicketPrintOption</c> 
        /// are available for every ticket printer.
        /// </remarks>
        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams) {
            CheckClaimed();
            SO.PrintTicket(imprint, printParams);
		}

        /// <summary>
        /// Prints the test card with the defined printer attributes.
        /// </summary>
        /// <param name="printParams">The ticket test card params.</param>
        /// <exception cref="ArgumentNullException"></exception>
        /// <exception cref="ArgumentException">No resolution supplied.</exception>
        public void PrintTestCard(TicketTestCardParams printParams) {
            CheckClaimed();
            SO.PrintTestCard(printParams);
        }

        /// <summary>
        /// Clears the print buffer (pending data).
        /// </summary>
        public void ClearPrintBuffer()
        {
            // Clearing the print buffer needs a claim, just like printing.
            CheckClaimed();
            SO.ClearPrintBuffer();
        }

        /// <summary>
        /// Updates the print buffer.
        /// </summary>
        /// <param name="imprint">The image to imprint.</param>
        public void UpdatePrintBuffer(Bitmap imprint)        
        {
            // Updating the print buffer also needs a claim.
            CheckClaimed();
            SO.UpdatePrintBuffer(imprint);
        }
        #endregion

        #region Implementation of ITicketPrinter
		/// <summary>
		/// Print a ticket.
		/// </summary>
		/// <param name="printParams">Submit print parameters.</param>
		/// <returns>Print result.</returns>
		/// @event UpdateStatus Received when ticket printer is out of tickets.
		public TicketPrintResult PrintTicket(TicketPrintParams printParams) {
            CheckClaimed();
            // This overload returns a TicketPrintResult, while the Bitmap overload returns
            // nothing. Both need a claim.
            return SO.PrintTicket(printParams);
		}

        /// <summary>
        /// Returns the ticket printer capabilities for this device.
        /// </summary>
        public TicketPrinterCapabilities TicketPrinterCapabilities 
        {
            get { 
                // Capabilities can be read right after initialization, without claiming the
                // device.
                CheckInitialized();  
                return SO.TicketPrinterCapabilities;
            }
        }
        #endregion

        #region Implementation of IThermoEraser
        /// <summary>
        /// Erases a ticket at the given position. Pulse the printer to a fixed ending position.
        /// </summary>
        /// <param name="eraseParams">The ticket erase params.</param>
        /// <returns>Status of thermal erase operation.</returns>
        public TicketEraseResult EraseTicket(TicketEraseParams eraseParams) {
            CheckClaimed();
			// Erasing needs a claim, like printing.
			return SO.EraseTicket(eraseParams);
		}
        #endregion

        #region Implementation of IThermoHead

        /// <summary>
        /// Returns a read-only list of defined ticket positions for this device.
        /// </summary>
        public TicketPosition[] AvailablePositions {
	        get {
		        // Positions can be queried after initialization without a claim.
		        CheckInitialized();  
                return SO.AvailablePositions;
	        }
        }

        #endregion

        #region Implementation of ITicketPositioner

		/// <summary>
		/// Returns the default ticket position for ticket outfeed operations.
		/// </summary>
		public TicketPosition DefaultEjectPosition {
			get { 
                CheckInitialized();  
                return SO.DefaultEjectPosition;
			}
		}
		
		/// <summary>
		/// Feed from the specified position.
		/// </summary>
		/// <remarks>Positions the media from current position (somewhere outside of media path) to 
		/// the specified position. The specified position is an absolute positon within the media path.</remarks>
        /// <param name="source">The ticket feed position.</param>
        public void Feed(TicketPosition source) {
            // All Feed and Eject overloads need a claim because they act on the ticket.
            CheckClaimed();
            SO.Feed(source);
        }

        /// <summary>
        /// Feed from the specified position.
        /// </summary>
        /// <param name="source">The ticket feed position.</param>
        /// <param name="timeout">A suitable timeout to wait for ticket leave position</param>
        public void Feed(TicketPosition source, int timeout) {
            CheckClaimed();
            SO.Feed(source, timeout);
        }

        /// <summary>
        /// Feed from the specified position.
        /// </summary>
        /// <param name="feedParams">TicketFeedParams object</param>
        public void Feed(TicketFeedParams feedParams) {
            CheckClaimed();
            SO.Feed(feedParams);
        }  

		
		/// <summary>
		/// Ejects the ticket from current media position. This method uses the default eject position.
		/// </summary>
		public void Eject() 
		{
			CheckClaimed();  
			SO.Eject();
		}

		/// <summary>
		/// Ejects the ticket from current media position to specified destination position.
		/// </summary>
		/// <param name="destination">Destination ticket position.</param>
		public void Eject(TicketPosition destination) 
		{
			CheckClaimed();  
			SO.Eject(destination);
		}

		/// <summary>
		/// Ejects the ticket from current media position.
		/// </summary>
		/// <param name="ejectParams">Eject parameters</param>
		public void Eject(TicketEjectParams ejectParams) 
		{
			CheckClaimed();
			SO.Eject(ejectParams);
		}

		/// <summary>	
		/// Returns <c>true</c> if ticket is in given position, <c>false</c> otherwise.
		/// </summary>
		/// <param name="position">The position to check.</param>
		/// <returns><c>True</c> if a ticket has been detected at the given position, <c>false</c> otherwise.</returns>
        /// <exception cref="TorvoZo.Diagnostics.DeviceException">Position not reachable or not supported by 
        /// current configuration or ticket position detection is not supported.</exception>
		public bool IsTicketInPosition(TicketPosition position) 
		{
			CheckClaimed();  
			// The single-argument overload uses plain CheckClaimed and always lets DeviceException
			// through.
			return SO.IsTicketInPosition(position);
		}

        /// <summary>	
        /// Returns <c>true</c> if ticket is in given position, <c>false</c> otherwise.
        /// </summary>
        /// <param name="position">The position to check.</param>
        /// <returns><c>True</c> if a ticket has been detected at the given position, <c>false</c> otherwise.</returns>
        /// <exception cref="TorvoZo.Diagnostics.DeviceException">Position not reachable or not supported by 
        /// current configuration or ticket position detection is not supported.</exception>
        public bool IsTicketInPosition(TicketPosition position, bool suppressException)
        {
            bool found = false;
            try
            {
                // The guard sits inside the try. With suppressException true, a device that is not
                // initialized, ready or claimed gives false instead of a DeviceException. The same
                // holds for a position the service object rejects with a DeviceException.
                // Exceptions of other types always propagate. With suppressException false, the
                // caught exception is rethrown with its stack intact.
                CheckInitializedAndReadyAndClaimed();
                found = SO.IsTicketInPosition(position, suppressException);
            }
            catch(DeviceException)
            {
                if (!suppressException) 
                    throw;
            }
            return found;
        }

        /// <summary>	
        /// Returns <c>true</c> if ticket is in given position, <c>false</c> otherwise.
        /// </summary>
        /// <param name="positionList">List of positions to check.</param>
        /// <param name="suppressException">Suppress exception if any ticket position is<br/>
        /// not available?</param>
        /// <returns><c>True</c> if a ticket has been detected at the given position(s), <c>false</c> otherwise.</returns>
        /// <exception cref="TorvoZo.Diagnostics.DeviceException">Position not reachable or not supported by 
        /// current configuration or ticket position detection is not supported and exception is to be thrown.</exception>
        public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException)
        {
            bool found = false;
            try
            {
                // The list version is handled the same way. Any DeviceException makes the whole
                // result false when suppressed.
                CheckInitializedAndReadyAndClaimed();
                found = SO.IsTicketInPosition(positionList, suppressException);
            }
            catch (DeviceException)
            {
                if (!suppressException)
                    throw;
            }
            return found;
        }

        /// <summary>
        /// Returns a list of ticket positions supported by this device. (NOT the availble ticket positions,
        /// which might be a subset.
        /// </summary>
        public TicketPosition[] SupportedTicketPositions
        {
            get {
                CheckInitialized();
                // This may hold more positions than AvailablePositions.
                return SO.SupportedTicketPositions;                
            }
        }

        #endregion

        #region Implementation of IWirelessDevice
        /// <summary>
        /// Determines whether the device is wireless or connected via cables.
        /// </summary>
        /// <returns>Return <c>true</c> if the device is wireless, <c>false</c> otherwise</returns>
        public bool IsWirelessConnection() {
            CheckInitialized();
            return SO.IsWirelessConnection();
        }
        #endregion

        #region Implementation of IFunctionalSerialNumber
        /// <summary>
        /// Device serial number (so-called functional serial number). 
        /// </summary>
        /// <remarks>Before calling this property the device must be initialized. The serial number is reported 
        /// by the underlying hardware.</remarks>
        public string DeviceSerialNumber {
            get {
                CheckInitialized();
                // The identity values come from the hardware through the service object, so they
                // need initialization but no claim.
                return SO.DeviceSerialNumber;
            }
        }

        /// <summary>
        /// Specific code including device name when available (for example: "K62FFWRG6S.TCD").
        /// </summary>
        public string DeviceId {
            get {
                CheckInitialized();
                return SO.DeviceId;
            }
        }

        /// <summary>
        /// Device serial number (so-called functional serial number) excluding device name.
        /// </summary>
        public string CompleteDeviceSerialNumber {
            get {
                CheckInitialized();
                return SO.CompleteDeviceSerialNumber;
            }
        }
        #endregion
        #region Implementation of IFirmwareUpdater
        /// <summary>
        /// Creates a file name filter matching to requirements (exactly one file is allowed to match).
        /// </summary>
        public FileFilterCollection CreateFirmwareFileNameFilter() {
            CheckInitialized();
            // Firmware file checks need initialization only. Scanning also needs the device
            // online, and the update itself needs a claim.
            return SO.CreateFirmwareFileNameFilter();
        }

        /// <summary>
        /// Checks whether given firmware file name is matching with device requirements.
        /// Use method <see cref="CreateFirmwareFileNameFilter"/> to control test for file name.
        /// </summary>
        /// <param name="fileName">Full qualified file name</param>
        /// <returns><c>true</c> when file matches with current device requirements, <c>false</c> otherwise.</returns>
        /// <exception cref="NotInitializedException">Device not initialized.</exception>
        /// <exception cref="ArgumentNullException">Value of <c>fileName</c> is null.</exception>
        /// <exception cref="FirmwareUpdateException">File cannot be executed on this hardware.</exception>
        public bool IsFirmwareFileNameCorrect(string fileName) {
            CheckInitialized();
            return SO.IsFirmwareFileNameCorrect(fileName);
        }

        /// <summary>
        /// Whether a specific firmware update file can be handled by underlying device.
        /// </summary>
        /// <param name="fileName">The name of the file to handle</param>
        /// <returns>Returns <c>true</c> if the file can be processed, <c>false</c> otherwise</returns>
        public bool CanHandleFirmwareFile(string fileName) {
            CheckInitialized();
            return SO.CanHandleFirmwareFile(fileName);
        }

        /// <summary>
        /// Checks the given directory for available firmware updates.
        /// </summary>
        /// <param name="directoryName">Full qualified directory name</param>
        /// <param name="searchOption">Determines whether to search sub directories</param>
        /// <returns>A collection of available firmware updates</returns>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption) {
            CheckInitialized();
            // Scanning a directory for updates also requires the device to be online.
            // CheckInitialized runs first, so a device that is not initialized is reported as such
            // even when it is also offline.
            CheckOnline();
            return SO.CollectFirmwareUpdate(directoryName, searchOption);
        }

        /// <summary>
        /// Checks the given directory for newer firmware files (using file version).
        /// </summary>
        /// <param name="directory">Directory to search for updates in.</param>
        /// <returns>Collection of available firmware updates.</returns>
        /// <exception cref="ArgumentNullException">Device not initialized.</exception>
        /// <exception cref="ArgumentException">Directory does not exists.</exception>
        /// <exception cref="OposException"></exception>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory) {
            CheckInitialized();
            CheckOnline();
            return SO.CheckFirmwareUpdate(directory);
        }

        /// <summary>
        /// Checks the given directory for newer firmware files (using file version or directory name version).
        /// </summary>
        /// <param name="directory">Directory to search for updates in.</param>
        /// <param name="searchOption">Determines whether to search sub directories</param>
        /// <returns>Collection of available firmware updates.</returns>
        /// <exception cref="ArgumentNullException">Device not initialized.</exception>
        /// <exception cref="ArgumentException">Directory does not exists.</exception>
        /// <exception cref="OposException"></exception>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption) {
            CheckInitialized();
            CheckOnline();
            return SO.CheckFirmwareUpdate(directory, searchOption);
        }

        /// <summary>
        /// Checks the given directory for newer firmware files (using file version or directory name version).
        /// </summary>
        /// <param name="directory">Directory to search for updates in.</param>
        /// <param name="searchOption">Determines whether to search sub directories</param>
        /// <param name="useDirectoryVersion">Directory and file versions are used to determine the latest update version</param>
        /// <returns>Collection of available firmware updates.</returns>
        /// <exception cref="ArgumentNullException">Device not initialized.</exception>
        /// <exception cref="ArgumentException">Directory does not exists.</exception>
        /// <exception cref="OposException"></exception>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption,
            bool useDirectoryVersion) {
            CheckInitialized();
            CheckOnline();
            return SO.CheckFirmwareUpdate(directory, searchOption, useDirectoryVersion);
        }

        /// <summary>
        /// Performs the firmware update -> the device will be displayed as <see cref="DeviceSemanticState.Unavailable"/>
        /// while the update is in progress (the device will be removed by the OPOS Layer). If the updated could not be 
        /// finished the device stays in state <see cref="DeviceSemanticState.Unavailable"/>. You may try the
        /// update again or check the device manually.
        /// </summary>
        /// <param name="firmwareUpdate">FirmwareUpdate object</param>
        /// <exception cref="NotInitializedException">Update was called even if device has not been initialized.</exception>
        /// <exception cref="ArgumentNullException">Null passed as argument to update file.</exception>
        /// <exception cref="FirmwareUpdateException">File cannot be executed on this hardware.</exception>
        /// <exception cref="OposException"></exception>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate) {
            // Unlike the scans, an update needs a claim. Per the summary, the device stays
            // Unavailable if the update does not finish.
            CheckClaimed();  
            SO.UpdateFirmware(firmwareUpdate);
        }

        /// <summary>
        /// Performs the firmware update -> the device will be displayed as <see cref="DeviceSemanticState.Unavailable"/>
        /// while the update is in progress (the device will be removed by the OPOS Layer). If the updated could not be 
        /// finished the device stays in state <see cref="DeviceSemanticState.Unavailable"/>. You may try the
        /// update again or check the device manually.
        /// </summary>
        /// <param name="fileName">Update file name.</param>
        /// <exception cref="NotInitializedException">Update was called even if device has not been initialized.</exception>
        /// <exception cref="ArgumentNullException">Null passed as argument to update file.</exception>
        /// <exception cref="FirmwareUpdateException">File cannot be executed on this hardware.</exception>
        /// <exception cref="OposException"></exception>
        public void UpdateFirmware(string fileName) {
            CheckClaimed();  
            SO.UpdateFirmware(fileName);
        }

        /// <summary>
        /// Performs the firmware update -> the device will be displayed as <see cref="DeviceSemanticState.Unavailable"/>
        /// while the update is in progress (the device will be removed by the OPOS Layer). If the updated could not be 
        /// finished the device stays in state <see cref="DeviceSemanticState.Unavailable"/>. You may try the
        /// update again or check the device manually.
        /// </summary>
        /// <param name="fileName">Update file name.</param>
        /// <param name="subDeviceId">ID to update sub device (when suppported).</param>
        /// <exception cref="NotInitializedException">Update was called even if device has not been initialized.</exception>
        /// <exception cref="ArgumentException">Invalid value for sub-deivce ID. Valid values are 0x10 and 0x20</exception>
        /// <exception cref="ArgumentNullException">Null passed as argument to update file.</exception>
        /// <exception cref="FirmwareUpdateException">File cannot be executed on this hardware.</exception>
        /// <exception cref="OposException"></exception>
        public void UpdateFirmware(string fileName, int subDeviceId) {
            CheckClaimed();  
            SO.UpdateFirmware(fileName, subDeviceId);
        }

        /// <summary>
        /// The notification is made while update proceeds. <see cref="FirmwareUpdateChangedEventArgs"/>.
        /// </summary>
        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged
        {
            add
            {
                EventHandler<FirmwareUpdateChangedEventArgs> prev;
                do
                {
                    // This is the same compare-and-swap subscription pattern. The event is
                    // obsolete but is still raised from OnNotifySent.
                    prev = _firmwareUpdateChanged;
                    EventHandler<FirmwareUpdateChangedEventArgs> next = (EventHandler<FirmwareUpdateChangedEventArgs>)
                        Delegate.Combine(prev, value);
                    if (System.Threading.Interlocked.CompareExchange<EventHandler<FirmwareUpdateChangedEventArgs>>
                        (ref _firmwareUpdateChanged, next, prev) == prev) break;
                }
                while (true);
            }
            remove
            {
                EventHandler<FirmwareUpdateChangedEventArgs> prev;
                do
                {
                    prev = _firmwareUpdateChanged;
                    EventHandler<FirmwareUpdateChangedEventArgs> next = (EventHandler<FirmwareUpdateChangedEventArgs>)
                        Delegate.Remove(prev, value);
                    if (System.Threading.Interlocked.CompareExchange<EventHandler<FirmwareUpdateChangedEventArgs>>
                        (ref _firmwareUpdateChanged, next, prev) == prev) break;
                }
                while (true);
            }
        }

        /// <summary>
        /// Called to notify the <c>FirmwareUpdateChanged</c> event handler.
        /// </summary>
        /// <param name="args">Appropriate arguments.</param>
        protected override void OnNotifySent(NotifySentEventArgs args) {
            // The base notification goes out first. After it, FirmwareUpdateChanged is raised for
            // download progress only; other NotifySentEventArgs are not forwarded to it.
            base.OnNotifySent(args);
            var fupdateArgs = args as DownloadNotifyEventArgs;
            if(fupdateArgs != null) {
                var updateArgs = new FirmwareUpdateChangedEventArgs();
                // Progress is rounded up to a whole percent, so 42.1 becomes 43 and 99.2 becomes
                // 100. A value of 100 can therefore appear before PercentageDone itself reaches
                // 100.
                updateArgs.UpdateProgress = (int) Math.Ceiling(fupdateArgs.PercentageDone);
                EventsHelper.Fire(_firmwareUpdateChanged, this, updateArgs);
            }
        }
        #endregion

        #region >>>>> OPOS Redesign <<<<<

        #region Implementation of ITicketproducer
	    /// <summary>
		/// Gets the any warm-up state 
		/// </summary>
		public int WarmUpState {
	        get {
                CheckInitialized();
                // The warm-up state needs only initialization.
                return SO.WarmUpState;
			}
		}	

		/// <summary>
		/// Returns a value indicating whether warm-up is enabled or not.
		/// </summary>
		public bool IsWarmUpEnabled() {
			CheckInitialized();
            return SO.IsWarmUpEnabled();
		}

		/// <summary>
		/// Enables or disables warm-up.
		/// </summary>
		/// <param name="enable">Yes or no?</param>
		public void SetWarmUpEnabled(bool enable) {
			// This setter is guarded by CheckInitialized, not CheckClaimed, so enabling or
			// disabling warm-up does not require a claim.
			CheckInitialized();
			SO.SetWarmUpEnabled(enable);
		}
	    #endregion

        #region Implementation of ITicketProduction (Media Production)
        /// <summary>
        /// Initializes a ticket production process.
        /// </summary>
        /// @event UpdateStatus Received when any errors a reported by underlying coder.<p/>
        /// @event UpdateStatistics Received when statistics change.
        public void InitializeTicketProduction(params ProductionParamsBase[] prodParamsList) {
            CheckClaimed();
            // Calling this with no arguments passes an empty array to the service object.
            SO.InitializeTicketProduction(prodParamsList);
        }

        /// <summary>
		/// Produce the next printed and/or encoded/readable ticket of the queue.
		/// </summary>
        public void ProduceNow() {
            CheckClaimed();
            SO.ProduceNow();
        }

        /// <summary>
		/// Clears the ticket production process and resets all printer parameters.
		/// It is up to the caller to make sure that no more tickets are in the ticket
		/// production.
		/// </summary>
        public void FinalizeTicketProduction()
        {
            // Finalizing uses CheckClaimedOnly, unlike the other production calls, which use
            // CheckClaimed. Keep that difference when changing the guards. Per the summary, the
            // caller must make sure no tickets remain in production.
            CheckClaimedOnly();
            SO.FinalizeTicketProduction();
        }
        #endregion	
		
        #region>>>>> IBll4PermissionTableManipulator  <<<<<
        /// <summary>
        /// Clears the permission tables of the underlying device.
        /// </summary>
        public void ClearPermissionTable() {
            this.CheckClaimed();
            SO.ClearPermissionTable();
        }

        /// <summary>
        /// Write permission table to device.
        /// </summary>
        /// <param name="table">The table to write to device.</param>
        /// <remarks>This method does not do any further inspection and will simply<br/>
        /// write the bytes of the instance's data array to the device.<p/>
        /// If you want to make sure that the complete permission table <br/>
        /// - representing the current configuration - is written to the<br/>
        /// device as well as the ChipId property (if any) is configured, then you should<br/>
        /// call the method <see cref="IBll4PermissionTableManipulator.ApplyPermissionTable(Bll4PermissionTable)"/> instead.<p/>
        /// The method <c>IBll4PermissionTableManipulator.SetPermissionTable</c><br/>
        /// is meant to be used by advanced users only. Usually you will want<br/>
        /// to call <c>IBll4PermissionTableManipulator.ApplyPermissionTable</c>.</remarks>
        public void SetPermissionTable(Bll4PermissionTable table) {
            this.CheckClaimed();
            SO.SetPermissionTable(table);
        }

        /// <summary>
        /// Applies the given permission table and ChipId permission.
        /// </summary>
        /// <param name="table">The table to apply to device.</param>
        /// <remarks>This method will write the updated permission table by calling <see cref="IBll4PermissionTableManipulator.SetPermissionTable(Bll4PermissionTable)"/>
        /// and it will also configure the device with the complete ChipId permission (if any) 
        /// by calling <see cref="IBll4PermissionTableManipulator.SetChipIds(int[])"/>.<p/>
        /// Note: This method is called from <see cref="Configuration.UpdatePermissionTable"/> 
        /// and usually you will not have to call this method directly.</remarks>
        /// <seealso cref="IBll4PermissionTableManipulator.SetPermissionTable(Bll4PermissionTable)"/>
        public void ApplyPermissionTable(Bll4PermissionTable table) {
            this.CheckClaimed();
            SO.ApplyPermissionTable(table);
        }

        /// <summary>
        /// Clears the chip id permission of the underlying device.
        /// </summary>
        public void ClearChipIds() {
            this.CheckClaimed();
            SO.ClearChipIds();
        }

        /// <summary>
        /// Sets the chip ids.
        /// </summary>
        /// <param name="chipIds">Enabled chip ids.</param>
        public void SetChipIds(params int[] chipIds) {
            this.CheckClaimed();
            // params allows SetChipIds() with no arguments, which sends an empty array to the
            // service object.
            SO.SetChipIds(chipIds);
        }

        /// <summary>
        /// Applies the given ChipIds.
        /// </summary>
        /// <param name="chipIds">Enabled chip ids.</param>
        /// <remarks>This method will apply the given chip ids to the underlying device.
        /// The method will first call <see cref="IBll4PermissionTableManipulator.ClearChipIds"/> and then call
        /// <see cref="IBll4PermissionTableManipulator.SetChipIds(int[])"/>.</remarks>
        public void ApplyChipIds(params int[] chipIds) {
            this.CheckClaimed();
            SO.ApplyChipIds(chipIds);
        }
        #endregion

        #region >>>>> IBll4Configurator <<<<<
        /// <summary>
        /// Gets config records from device.
        /// </summary>
        /// <returns>List of config records even if empty.</returns>
        public List<Bll4ConfigRecord> GetConfigRecords() {
            this.CheckClaimed();
            return SO.GetConfigRecords();
        }

        /// <summary>
        /// Sets config records to device.
        /// </summary>
        /// <param name="configRecords">List of config records even if empty.</param>
        public void SetConfigRecords(List<Bll4ConfigRecord> configRecords) {
            this.CheckClaimed();
            SO.SetConfigRecords(configRecords);
        }

        /// <summary>
        /// Clears all config records of device.
        /// </summary>
        public void ClearConfigRecords() {
            this.CheckClaimed();
            SO.ClearConfigRecords();
        }
        #endregion

        #region >>>>> IRFIDReader <<<<<
        /// <summary>
        /// Gets the device internal ID (only IID_Reader is supported)
        /// </summary>
        /// <returns>32-Bit internal ID.</returns>
        public uint GetId() {
            CheckInitialized();
            // Reading the internal ID needs initialization only. The other RFID calls all need a
            // claim.
            return SO.GetId();
        }
        #endregion

        #region >>>>> IRFIDWriter <<<<<

        /// <summary>
        /// Send an ISO-Byte array to write / read. 
        /// </summary>
        /// <param name="isoCommand">The actual Byte-Array which should be send to the Coder</param>
        /// <returns>Return the Coder's response</returns>
        /// <remarks>This is a direct methode for ISO-Byte-commands.
        /// For all standard-Methodes use BLL4-Objects.</remarks>
        public byte[] SendIsoCommand(byte[] isoCommand) {
            CheckClaimed();
            // The command bytes go to the service object unchanged, and its reply is returned as
            // it is. No length or content check is made at this level.
            return SO.SendIsoCommand(isoCommand);
        }

        /// <summary>
        /// Read the current value of the transaction counter from the data carrier.
        /// </summary>
        /// <param name="antenna">Specify the read/write device's antenna to read the transaction counter from the data carrier.</param>
        /// <returns>The data of the data area on the data carrier.</returns>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error reading the value from the data carrier, underlying hardware specific exception.</exception>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error writing the feed params to the data carrier, underlying hardware specific exception.</exception>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error creating the read params for the data carrier, underlying hardware specific exception.</exception>
        public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna) {
            CheckClaimed();
            return SO.ReadTransactionCounter(antenna);
        }

        /// <summary>
        /// Read a data carriers OnlineId.
        /// </summary>
        /// <param name="antenna">Specific antenna to read from. <see cref="Bll4.ReadUnit.Default"/> is default.</param>
        /// <returns>Object of <see cref="Bll4.OnlineId"/> obtained from cipher.</returns>
        public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options) {
            CheckClaimed();
            return SO.ReadOnlineId(antenna, options);
        }

        /// <summary>
        /// Reads a Data Carrier for BLL4-Layer.
        /// </summary>
        /// <param name="antenna">Antenna in the coder which reads the data carrier</param>
        /// <param name="options">Additional flags to control the read operation of the cipher.</param>
        /// <returns>A list of <see cref="Bll4.PhysicalCardData"/> objects. Verify whether all expected entiries are present.</returns>
        public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options) {
            CheckClaimed();
            return SO.ReadCardData(antenna, options);
        }

        /// <summary>
        /// Reads a Data Carrier for BLL4-Layer.
        /// </summary>
        /// <param name="cardDatas">Array of <see cref="Bll4.PhysicalCardData"/> objects. Antenna property in entries must not be null.</param>
        /// <returns>A list of <see cref="Bll4.PhysicalCardData"/> objects containing data read from cipher.</returns>
        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas) {
            CheckClaimed();
            return SO.ReadCardData(cardDatas);
        }

        /// <summary>
        /// Read the free space directory of the data carrier.
        /// </summary>
        /// <param name="chipId">BLL ChipId of the data carrier to be processed.</param>
        /// <param name="serialNumber">Serial number of the data carrier to be processed.</param>
        /// <param name="readUnit">Specify the read/write device's antenna to read the data from the data carrier.</param>
        /// <returns>The directory data of a free space layout data carrier.</returns>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error reading the data area info from the data carrier, underlying hardware specific exception.</exception>
        /// <exception cref="TorvoZo.Diagnostics.NotSupportedException">Required layout not supported.</exception>
        public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit) {
            CheckClaimed();
            return SO.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
        }

        /// <summary>
        /// Read the free space layer of the data carrier.
        /// </summary>
        /// <param name="directory">The actual directory where the layer data is read from.</param>
        /// <param name="directoryEntry">FreeSpace layer directory entry where the layer data is read from.</param>
        /// <returns>The required layer of a free space layout data carrier.</returns>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error reading the layer data from the data carrier, underlying hardware specific exception.</exception>
        /// <exception cref="TorvoZo.Diagnostics.NotSupportedException">Required layout not supported.</exception>
        public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry) {
            CheckClaimed();
            return SO.ReadFreeSpaceLayer(directory, directoryEntry);
        }

        /// <summary>
        /// Write the desired layer to the data carrier.
        /// </summary>
        /// <param name="directory">The actual directory where the layer data is saved to.</param>
        /// <param name="directoryFlags">Defines flags for the directory.</param>
        /// <param name="layerNumber">FreeSpace layer index when writing an existing layer.</param>
        /// <param name="expirationDate">Expiration date of the layer to be saved. It is used only for validation an not serialized to/from datacarrier.</param>
        /// <param name="layerData">The layer data that should be written to the data carrier.</param>
        public void WriteLayer(
          Bll4.FreeSpaceDirectory directory,
          byte directoryFlags,
          int layerNumber,
          DateTime? expirationDate,
          byte[] layerData) {
            CheckClaimed();
            SO.WriteLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
        }

        /// <summary>
        /// Create a new layer on the data carrier.
        /// </summary>
        /// <param name="directory">The actual directory where the layer data is saved to.</param>
        /// <param name="directoryFlags">Defines flags for the directory</param>
        /// <param name="expirationDate">Expiration date of the layer to be saved. It is used only for validation an not serialized to/from datacarrier.</param>
        /// <param name="layerData">The layer data that should be written to the data carrier.</param>
        /// <returns>The layer number of the new layer.</returns>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error writing the layer data to the data carrier, underlying hardware specific exception.</exception>
        /// <exception cref="TorvoZo.Diagnostics.NotSupportedException">Required layout not supported.</exception>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error writing layer data to the data carrier. Data carrier does not have enough free space left.</exception>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData) {
            CheckClaimed();
            return SO.CreateLayer(directory, directoryFlags, expirationDate, layerData);
        }

        /// <summary>
        /// Delete a layer from the data carrier.
        /// </summary>
        /// <param name="directory">The actual directory where the layer to  delete the layer from.</param>
        /// <param name="layerNumber">The internal layer number.</param>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Error writing the layer data to the data carrier, underlying hardware specific exception.</exception>
        /// <exception cref="TorvoZo.Diagnostics.DataCarrierException">Layer does not exist or error writing the layer data to the data carrier..</exception>
        /// <exception cref="TorvoZo.Diagnostics.NotSupportedException">Required layout not supported.</exception>
        public void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber) {
            CheckClaimed();
            SO.DeleteLayer(directory, layerNumber);
        }

        /// <summary>
        /// Read the layer directory.
        /// </summary>
        /// <param name="antenna">Specific antenna to read the directory from. Default is 2.</param>
        /// <returns>The buffer contains the read layer data</returns>
        public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna) {
            this.CheckClaimed();
            return SO.ReadDirectory(antenna);
        }

        /// <summary>
        /// Read one layer.
        /// </summary>
        /// <param name="directory">Directory returned by <see cref="IRFIDWriter.ReadDirectory"/>.</param>
        /// <param name="layerNumber">The layer number to read from cipher.</param>
        /// <returns>An object <see cref="Bll4.Layer"/> containing data read from cipher.</returns>
        public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber) {
            CheckClaimed();
            return SO.ReadLayer(directory, layerNumber);
        }

        /// <summary>
        /// Write a layer to cipher.
        /// </summary>
        /// <param name="directory">Directory returned by <see cref="IRFIDWriter.ReadDirectory"/>.</param>
        /// <param name="layerNumber">The number of the layer.</param>
        /// <param name="applicationNumber">The application number.</param>
        /// <param name="companyNumber">The company number.</param>
        /// <param name="layerData">The actual layer data with all flags set.</param>
        /// <param name="writeFlags">Write operation flags</param>
        public void WriteLayer(
          Bll4.Directory directory,
          int layerNumber,
          int applicationNumber,
          int companyNumber,
          Bll4.LayerData layerData,
          Bll4.WriteFlags writeFlags) {
            CheckClaimed();
            SO.WriteLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// Create a new layer on cipher.
        /// </summary>
        /// <param name="directory">Directory returned by <see cref="IRFIDWriter.ReadDirectory"/>.</param>
        /// <param name="applicationNumber">The application number.</param>
        /// <param name="companyNumber">The company number.</param>
        /// <param name="layerData">The actual layer data with all flags set.</param>
        /// <param name="writeFlags">Write operation flags</param>
        /// <returns>Layer number of the new layer read from cipher.</returns>
        public int CreateLayer(
          Bll4.Directory directory,
          int applicationNumber,
          int companyNumber,
          Bll4.LayerData layerData,
          Bll4.WriteFlags writeFlags) {
            CheckClaimed();
            return SO.CreateLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// Delete a layer on cipher.
        /// </summary>
        /// <param name="directory">Directory returned by <see cref="IRFIDWriter.ReadDirectory"/>.</param>
        /// <param name="layerNumber">The layer number of the layer to delete.</param>
        public void DeleteLayer(Bll4.Directory directory, int layerNumber) {
            CheckClaimed();
            SO.DeleteLayer(directory, layerNumber);
        }
        #endregion

        #endregion

        #endregion
    }



    #endregion

	// ==============================================================================================

	#region >>>>> class CoderLightDevice <<<<<

   /// <summary>
    /// This device is light implementation (without additional Window Forms utilities) of an OPOS coder. 
    /// </summary>
    public class CoderLightDevice : OposDevice
    {
        #region >>>>> constructor / destructor <<<<<<

        /// <summary>
        /// Instantiates the coder light device with default configuration. 
        /// </summary>
        public CoderLightDevice() : base() 
        { }

        /// <summary>
        /// Instantiate cdoer ligth device with appropiate configuration.
        /// </summary>
        /// <param name="config">Configuration.</param>
        public CoderLightDevice(CoderLightConfig config) 
        {
            // Null is refused before anything is set. After the base constructor has run,
            // Configuration is replaced and Name is copied from the new configuration.
            if (config == null) throw new ArgumentNullException("config");
            this.Configuration = config;
            this.Name = config.Name;
        }

        #endregion

        #region >>>>> protected methods <<<<<<

        /// <summary>
        /// Create default configuration for an coder light device.
        /// </summary>
        /// <returns>Default configuration instance.</returns>
        protected override DeviceConfig CreateDefaultConfig() 
        {
            return new CoderLightConfig();
        }

        /// <summary>
        /// Instantiate DeviceSO, needed to initialize the underlying hardware.
        /// </summary>
        /// <param name="primaryComm">Primary Communication object used to communicate with deivce hardware.</param>
        /// <param name="secondaryComm">Secondary Communication object used to communicate with deivce hardware.</param>
        /// <returns>Instance of created DeivceSO</returns>
        public override DeviceSO CreateServiceObject(Communication primaryComm, Communication secondaryComm) 
        {
            // secondaryComm is ignored; the service object gets the primary communication only.
            return new CoderLightDeviceSO(primaryComm);
        }

        #endregion
    }

	#endregion

}
