using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.IO;
using TorvoZo.Common.Identifications;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;

namespace TorvoZo.Devices
{
    /// <summary>
    /// This class implements an Evolis card printer device.
    /// </summary>
    public class EvolisPrinterDevice : ClientDevice, IEvolisPrinterDevice
    {
        /// <summary>
        /// Default ctor. 
        /// </summary>
        public EvolisPrinterDevice()
        {
        }

        #region construction functions

        /// <summary>
        /// Ctor with parameters.
        /// </summary>
        /// <param name="config">Reference to configuration object</param>
        public EvolisPrinterDevice(EvolisPrinterConfig config)
        {
            // The check comes before any assignment, so a null argument leaves the configuration
            // and name untouched.
            if (config == null) { throw new ArgumentNullException("config"); }
            Configuration = config;

            // set optional basic interface member
            Name = config.Name;
        }
        #endregion construction functions

        #region overrides ClientDevice 

        /// <summary>
        /// Creates device service object instance.
        /// </summary>
        /// <param name="primaryComm">Reference to primary (L2-)Communication object.</param>
        /// <param name="secondaryComm">Reference to secondary (L2-)Communication object.</param>
        /// <returns>New device A-class instance.</returns>
        public override DeviceSO CreateServiceObject(TorvoZo.Communications.Communication primaryComm, TorvoZo.Communications.Communication secondaryComm)
        {
            // The object created here must be an EvolisPrinterDeviceSO; OnDeviceAttach rejects any
            // other type with InvalidOperationException.
            return new EvolisPrinterDeviceSO(primaryComm, secondaryComm);
        }

        #endregion // overrides ClientDevice

        #region overrides Device

        /// <summary>
        /// Provides additional handler code when a service object is attached
        /// </summary>
        /// <param name="deviceSO">Reference to DeviceSO instance.</param>
        [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
        protected override void OnDeviceAttach(DeviceSO deviceSO)
        {
            if (deviceSO == null)
                throw new ArgumentNullException("deviceSO");

            // The type is checked before base.OnDeviceAttach, so a service object of another type
            // is rejected before the base class attaches it.
            if (!(deviceSO is EvolisPrinterDeviceSO))
            {
                throw new InvalidOperationException("Wrong device type, must be of type 'EvolisPrinterDeviceSO'");
            }

            // required to forward "EvolisPrinterDeviceSO" events via "EvolisPrinterDevice" here
            base.OnDeviceAttach(deviceSO);

            // The handlers below are added after the base attach, once per attach. Each attach
            // therefore needs a matching detach, or every event would reach the device's
            // subscribers more than once.
            EvolisPrinterDeviceSO so = (EvolisPrinterDeviceSO)deviceSO;

            // pass all local events to device service object local event handler
            so.FaultAppeared += new EventHandler<IncidentEventArgs<Fault>>(DeviceSO_FaultAppeared);
            so.FaultDisappeared += new EventHandler<IncidentEventArgs<Fault>>(DeviceSO_FaultDisappeared);
            so.WarningAppeared += new EventHandler<IncidentEventArgs<Warning>>(DeviceSO_WarningAppeared);
            so.WarningDisappeared += new EventHandler<IncidentEventArgs<Warning>>(DeviceSO_WarningDisappeared);
        }

        /// <summary>
        /// Provides additional handler code when a service object is detached
        /// </summary>
        /// <param name="deviceSO">Reference to DeviceSO instance.</param>
        [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
        protected override void OnDeviceDetach(DeviceSO deviceSO)
        {
            if (deviceSO == null)
                throw new ArgumentNullException("deviceSO");

            if (!(deviceSO is EvolisPrinterDeviceSO))
            {
                throw new InvalidOperationException("Wrong device type, must be of type 'EvolisPrinterDeviceSO'");
            }

            // Removing a newly created delegate works because delegates for the same method on the
            // same instance compare equal, so this undoes the subscriptions made on attach.
            EvolisPrinterDeviceSO so = (EvolisPrinterDeviceSO)deviceSO;

            // release previous registered event handler
            so.FaultAppeared -= new EventHandler<IncidentEventArgs<Fault>>(DeviceSO_FaultAppeared);
            so.FaultDisappeared -= new EventHandler<IncidentEventArgs<Fault>>(DeviceSO_FaultDisappeared);
            so.WarningAppeared -= new EventHandler<IncidentEventArgs<Warning>>(DeviceSO_WarningAppeared);
            so.WarningDisappeared -= new EventHandler<IncidentEventArgs<Warning>>(DeviceSO_WarningDisappeared);

            // Base detach runs last, the reverse of the attach order, so the local handlers are
            // removed first.
            base.OnDeviceDetach(deviceSO);
        }

        /// <summary>
        /// Hooks the <see cref="Claimed"/> event
        /// </summary>
        /// <param name="options">Claim options</param>
        protected override void OnDeviceClaimed(DeviceClaimOptions options)
        {
            // This only forwards to the base hook; an override that adds work should keep this
            // call.
            base.OnDeviceClaimed(options);
        }

        /// <summary>
        /// Hooks the <see cref="Released"/> event
        /// </summary>
        protected override void OnDeviceReleased()
        {
            base.OnDeviceReleased();
        }

        /// <summary>
        /// Hook method which subclasses must override to use a custom configuration class!
        /// </summary>
        /// <returns>New instance of actual <see cref="DeviceConfig"/> type.</returns>
        protected override DeviceConfig CreateDefaultConfig()
        {
            // This must stay an EvolisPrinterConfig, the same type the parameterised constructor
            // takes.
            return new EvolisPrinterConfig();
        }

        #endregion // overrides Device

        #region overrides EvolisPrinterDevice

        /// <summary>
        /// Fires the <see cref="FaultAppeared"/> event.
        /// </summary>
        protected void OnFaultAppeared(IncidentEventArgs<Fault> args)
        {
            // The event is re-raised with this device as sender, so subscribers see the device and
            // not the service object.
            EventsHelper.Fire(FaultAppeared, this, args);
        }

        /// <summary>
        /// Passes the local device service object events to device instance.
        /// </summary>
        private void DeviceSO_FaultAppeared(object sender, IncidentEventArgs<Fault> args)
        {
            OnFaultAppeared(args);
        }

        /// <summary>
        /// Fires the <see cref="FaultDisappeared"/> event.
        /// </summary>
        protected void OnFaultDisappeared(IncidentEventArgs<Fault> args)
        {
            // This follows the same pattern as OnFaultAppeared: the sender becomes this device.
            EventsHelper.Fire(FaultDisappeared, this, args);
        }

        /// <summary>
        /// Passes the local device service object events to device instance.
        /// </summary>
        private void DeviceSO_FaultDisappeared(object sender, IncidentEventArgs<Fault> args)
        {
            OnFaultDisappeared(args);
        }

        /// <summary>
        /// Fires the <see cref="WarningAppeared"/> event.
        /// </summary>
        protected void OnWarningAppeared(IncidentEventArgs<Warning> args)
        {
            EventsHelper.Fire(WarningAppeared, this, args);
        }

        /// <summary>
        /// Passes the local device service object events to device instance.
        /// </summary>
        private void DeviceSO_WarningAppeared(object sender, IncidentEventArgs<Warning> args)
        {
            OnWarningAppeared(args);
        }

        /// <summary>
        /// Fires the <see cref="WarningDisappeared"/> event.
        /// </summary>
        protected void OnWarningDisappeared(IncidentEventArgs<Warning> args)
        {
            EventsHelper.Fire(WarningDisappeared, this, args);
        }

        /// <summary>
        /// Passes the local device service object events to device instance.
        /// </summary>
        private void DeviceSO_WarningDisappeared(object sender, IncidentEventArgs<Warning> args)
        {
            OnWarningDisappeared(args);
        }
        #endregion // overrides Device

        /// <summary>
        /// Gets the corresponding device service object.
        /// </summary>
        private EvolisPrinterDeviceSO SO
        {
            // OnDeviceAttach admits only EvolisPrinterDeviceSO. When no service object is set, the
            // cast of null yields null rather than failing.
            get { return (EvolisPrinterDeviceSO)DeviceSO; }
        }

        #region IDataCarrierReader overrides
        /// <summary>
        /// Reads data out of a data carrier with specified parameters.
        /// </summary>
        /// <remarks>
        /// Same as <see cref="Device.ReadDataCarrier(DataCarrierReadParams, Int32)">Device.ReadDataCarrier(readParams, timeout)</see>
        /// </remarks>
        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout)
        {
            // Calls that act on the printer require a claim, while read-only queries such as
            // capabilities, positions, faults and versions require only initialization.
            CheckClaimed();
            return SO.ReadDataCarrier(readParams, timeout);
        }

        /// <summary>
        /// In this case feedParams are ignored.
        /// </summary>
        /// <param name="feedParams"></param>
        /// <param name="readParams"></param>
        /// <param name="timeout"></param>
        /// <returns></returns>
        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
        {
            CheckClaimed();
            return SO.ReadDataCarrier(feedParams, readParams, timeout);
        }

        /// <summary>
        /// Gets the set of enabled <see cref="ChipId"/> values for <see cref="DataCarrierReader.ReadDataCarrier(DataCarrierReadParams, Int32)">ReadDataCarrier(DataCarrierReadParams readParams, Int32 timeout)</see> and <see cref="EvolisPrinter.DriverWrapper.ReadDataCarrier(int)">ReadDataCarrier(timeout)</see>.
        /// </summary>
        /// <remarks>
        /// Via this collection the application specifies the data carriers that shall be read in all print/read/write/produce operations.
        /// </remarks>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds
        {
            get
            {
                CheckInitialized();
                return SO.EnabledChipIds;
            }
        }

        /// <summary>
        /// Checks for data carrier present at the specified read/write position.
        /// </summary>
        public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna)
        {
            CheckClaimed();
            return SO.IsDataCarrierPresent(antenna);
        }

        #endregion // IDataCarrierReader overrides

        #region ITicketPrinter overrides

        /// <summary>
        /// Prints the specified ticket image to the leading edge of the smart card.
        /// </summary>
        /// <param name="imprint">Ticket imprint.</param>
        /// <param name="printParams">Print parameters.</param>
        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams)
        {
            CheckClaimed();
            SO.PrintTicket(imprint, printParams);
        }

        /// <summary>
        /// Gets the ticket printer capabilities.
        /// </summary>
        public TicketPrinterCapabilities TicketPrinterCapabilities
        {
            get
            {
                CheckInitialized();
                return SO.TicketPrinterCapabilities;
            }
        }
        #endregion // ITicketPrinter overrides

        #region ITicketPrinter2 overrides
        /// <summary>
        /// This function clears the printer <see cref="EvolisPrinter.SmartCardRegister.Printing"/> buffer and the offset values (partial impression).
        /// This function must be called before any new image is transferred to the printer memory.
        /// This function must also be called if an exception was raised in one of the previous <see cref="EvolisPrinter.SmartCardRegister.Printing"/> <see cref="UpdatePrintBuffer"/> function call.
        /// </summary>
        public void ClearPrintBuffer()
        {
            CheckClaimed();
            SO.ClearPrintBuffer();
        }

        /// <summary>
        /// This function updates the printer <see cref="EvolisPrinter.SmartCardRegister.Printing"/> buffer with print image data.
        /// The function sends the color components of the <see cref="Bitmap"/> to the printer.
        /// It creates first a print buffer with 8 bits per point and convert it to a RCT or a MONO channel buffer.
        /// The function handles offset print.
        /// <list type="table">
        /// <listheader><term>Error Messages</term><description>Description</description></listheader>
        /// <item><term><see cref="EvolisPrinter.InternalErrorCode.ErrPrintFlags"/>(0x13)</term><description>INVALID SETTINGS</description></item>
        /// <item><term><see cref="EvolisPrinter.InternalErrorCode.ErrPrinterMemoryInsufficient"/>(0x3)</term><description>The printing flat not ready - the printer memory is full</description></item>
        /// <item><term><see cref="EvolisPrinter.InternalErrorCode.ErrPrintImageTooBig"/>(0x18)</term><description>"too much data" -> the image is too bia</description></item>
        /// </list>
        /// </summary>
        /// <param name="imprint">The image to print. If the size of the image greater than the card size, the <see cref="EvolisPrinter.InternalErrorCode.ErrPrintImageTooBig"/> error will be raised.</param>
        /// <exception cref="EvolisPrinterException">
        /// Thrown when MoveToPosition fails; check the exception error code
        /// </exception>
        public void UpdatePrintBuffer(Bitmap imprint)
        {
            CheckClaimed();
            SO.UpdatePrintBuffer(imprint);
        }

        /// <summary>
        /// Returns an object describing the printing results.
        /// </summary>
        /// <param name="printParams">Parameters controlling the printing.</param>
        public TicketPrintResult PrintTicket(TicketPrintParams printParams)
        {
            CheckClaimed();
            return SO.PrintTicket(printParams);
        }
        #endregion // ITicketPrinter overrides

        #region ITicketPositioner overrides

        /// <summary>
        /// Gets the <see cref="TicketPosition"/> of the default destination for dispensing a managed ticket.
        /// </summary>
        /// <exception cref="NotSupportedException">
        /// Never thrown, native wrapper does the dispensing / eject position handling
        /// </exception>
        public TicketPosition DefaultEjectPosition
        {
            get
            {
                CheckInitialized();
                return SO.DefaultEjectPosition;
            }
        }

        /// <summary>
        /// Gets a collection containing all available <see cref="TicketPosition"/> instances.
        /// The actual set may be dependent on the printer configuration.
        /// </summary>
        public TicketPosition[] AvailablePositions
        {
            get
            {
                CheckInitialized();
                return SO.AvailablePositions;
            }
        }

        /// <summary>
        /// Gets the array of all supported ticket positions.
        /// </summary>
        public TicketPosition[] SupportedTicketPositions
        {
            get
            {
                CheckInitialized();
                return SO.SupportedTicketPositions;
            }
        }

        /// <summary>
        /// Moves a managed ticket from the specifiec source to the internal transport path, if it is
        /// not already there. If a ticket is on the internal position the method simply returns.
        /// </summary>
        /// <param name="source">Source <see cref="TicketPosition"/> to load and transport the ticket from.</param>
        /// <exception cref="NotSupportedException">
        /// Never thrown, native wrapper does the dispensing / eject position handling
        /// </exception>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods")]
        public void Feed(TicketPosition source)
        {
            CheckClaimed();
            // This forwards to the service object's single-argument Feed, not to the overload that
            // takes a timeout.
            SO.Feed(source);
        }

        /// <summary>
        /// Moves a managed ticket from the specifiec source to the internal transport path, if it is
        /// not already there. If a ticket is on the internal position the method simply returns.
        /// </summary>
        /// <param name="source">Source <see cref="TicketPosition"/> to load and transport the ticket from.</param>
        /// <param name="timeout">timeout to be used / ignored on EPR</param>
        /// <exception cref="NotSupportedException">
        /// Never thrown, native wrapper does the dispensing / eject position handling
        /// </exception>
        public void Feed(TicketPosition source, int timeout)
        {
            CheckClaimed();
            SO.Feed(source, timeout);
        }

        /// <summary>
        /// Moves a managed ticket from the specifiec source to the internal transport path, if it is
        /// not already there. If a ticket is on the internal position the method simply returns.
        /// </summary>
        /// <param name="feedParams"></param>
        public void Feed(TicketFeedParams feedParams)
        {
            CheckClaimed();
            SO.Feed(feedParams);
        }

        /// <summary>
        /// Ejects the ticket from the transport unit to one of the specified destinations.
        /// </summary>
        /// <exception cref="NotSupportedException">
        /// Never thrown, native wrapper does the dispensing / eject position handling
        /// </exception>
        public void Eject()
        {
            CheckClaimed();
            // The claim is checked first; reading DefaultEjectPosition then runs its own
            // initialization check, and the ticket goes to that position.
            SO.Eject(DefaultEjectPosition);
        }

        /// <summary>
        /// Ejects the ticket from the transport unit to one of the specified destinations.
        /// </summary>
        /// <param name="destination">destination of ticket after ejection</param>
        /// <exception cref="NotSupportedException">
        /// Never thrown, native wrapper does the dispensing / eject position handling
        /// </exception>
        public void Eject(TicketPosition destination)
        {
            CheckClaimed();
            SO.Eject(destination);
        }

        /// <summary>
        /// Ejects the ticket from the transport unit to one of the specified destinations.
        /// </summary>
        /// <param name="ejectParams"></param>
        public void Eject(TicketEjectParams ejectParams)
        {
            CheckClaimed();
            SO.Eject(ejectParams);
        }

        /// <summary>
        /// Gets the information if a ticket is in the specified position.
        /// </summary>
        /// <param name="position">The position to check for a ticket.</param>
        /// <returns>
        /// True if a ticket is in the requested position, otherwise false.
        /// </returns>
        /// <exception cref="NotSupportedException">
        /// Never thrown, native wrapper does the dispensing / eject position handling
        /// </exception>
        public bool IsTicketInPosition(TicketPosition position)
        {
            CheckClaimed();
            return SO.IsTicketInPosition(position);
        }

        /// <summary>
        /// Gets the information if a ticket is in the specified position or not. 
        /// If <see langword="true"/> is passed as <paramref name="suppressException"/> no exeption is thrown
        /// in the case of an error and <see langword="false"/> gets returned.
        /// </summary>
        /// <param name="position">The position to check for a ticket.</param>
        /// <param name="suppressException">If <see langword="true"/> no exceptions are thrown from this method.</param>
        /// <returns>
        /// True if a ticket is in the requested position, otherwise false.
        /// </returns>
        public bool IsTicketInPosition(TicketPosition position, bool suppressException)
        {
            // This stays false and is returned only after a swallowed DeviceException; a
            // successful call returns from inside the try.
            bool present = false;
            try
            {
                // The claim check sits inside the try, so a DeviceException from it is also
                // swallowed when suppressException is true. Exceptions of other types always
                // propagate.
                CheckClaimed();
                return SO.IsTicketInPosition(position, suppressException);
            }
            catch (DeviceException)
            {
                if (!suppressException)
                {
                    throw;
                }
            }
            return present;
        }

        /// <summary>
        /// Checks if a ticket (smartcard) is present inside the specified <see cref="TicketPosition"/>.
        /// Per <see cref="EvolisPrinter.Bezel"/> position only the return value of the <see cref="Sensors"/> property (Card Present) is checked.
        /// </summary>
        /// <param name="positionList">The current position.</param>
        /// <param name="suppressException">Specifies if exceptions are to be suppressed. If true no exceptions are thrown, otherwise the return values from the function can be used to detect errors.</param>
        /// <returns>Returns true if a card is present, false otherwise. NOTE: depending on the supprssException flag no exceptions may get thrown.</returns>
        public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException)
        {
            bool present = false;
            try
            {
                // This overload is stricter than the single-position one because the device must
                // also be ready. A DeviceException from this check is covered by suppressException
                // as well.
                CheckInitializedAndReadyAndClaimed();
                present = SO.IsTicketInPosition(positionList, suppressException);
            }
            catch (DeviceException)
            {
                if (!suppressException)
                {
                    throw;
                }
            }
            return present;
        }

        /// <summary>
        /// Transport with options
        /// </summary>
        /// <param name="source">Source of ticket</param>
        /// <param name="destination">destination of ticket after transportation</param>
        public void Transport(TicketPosition source, TicketPosition destination)
        {
            CheckClaimed();
            SO.Transport(source, destination);
        }

        /// <summary>
        /// Transport with options
        /// </summary>
        /// <param name="source">Source of ticket</param>
        /// <param name="destination">destination of ticket after transportation</param>
        /// <param name="options">optional params</param>
        public void Transport(TicketPosition source, TicketPosition destination, TransportOptions options)
        {
            CheckClaimed();
            SO.Transport(source, destination, options);
        }

        #endregion // ITicketPositioner overrides

        #region ITicketTransporter members

        /// <summary>
        /// Gets a collection of all <see cref="Fault"/> instances currently active.
        /// </summary>
        public ICollection<Fault> Faults
        {
            get
            {
                CheckInitialized();
                return SO.Faults;
            }
        }

        /// <summary>
        /// Gets a collection of all <see cref="Warning"/> instances currently active.
        /// </summary>
        public ICollection<Warning> Warnings
        {
            get
            {
                CheckInitialized();
                return SO.Warnings;
            }
        }

        #endregion // ITicketTransporter members

        #region ITicketTransporter events

        /// <summary>
        /// Event raised when a fault condition raised.
        /// </summary>
        /// <remarks>
        /// Will be fired only once when the Fault appears at the first time. 
        /// If the same Fault appears again before it disappears, this event will not be fired.
        /// </remarks>
        public event EventHandler<IncidentEventArgs<Fault>> FaultAppeared;

        /// <summary>
        /// Event raised when a fault condition eliminated.
        /// </summary>
        public event EventHandler<IncidentEventArgs<Fault>> FaultDisappeared;

        /// <summary>
        /// Event raised when a warning condition raised.
        /// </summary>
        /// <remarks>
        /// Will be fired only once when the <see cref="Warning"/> appears at the first time. 
        /// If the same <see cref="Warning"/> appears again before it disappears, this event will not be fired.
        /// </remarks>
        public event EventHandler<IncidentEventArgs<Warning>> WarningAppeared;

        /// <summary>
        /// Event raised when a warning condition eliminated.
        /// </summary>
        public event EventHandler<IncidentEventArgs<Warning>> WarningDisappeared;

        #endregion // ITicketTransporter events

        #region ITicketProducer2 overrides

        /// <summary>
        /// This function performs the magstripe production, smartcard production and printing
        /// on the smartcard leading edge according to the specified parameters as performed by
        /// the methods <see cref="SetDataCarrier"/> and <see cref="SetImprint"/>.
        /// </summary>
        /// <param name="prodParamsList">list of production parameters</param>
        public void InitProduction(params ProductionParamsBase[] prodParamsList)
        {
            CheckClaimed();
            // The parameters are forwarded as one array; a call with no arguments passes an empty
            // array.
            SO.InitProduction(prodParamsList);
        }

        /// <summary>
        /// Performs read only action (beware, it is not completely redundant with TicketTransporter.Feed).
        /// </summary>
        /// <param name="feedParams"></param>
        /// <param name="readParams"></param>
        /// <param name="timeout"></param>
        /// <returns></returns>
        public DataCarrier ReadTicket(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
        {
            CheckClaimed();
            return SO.ReadTicket(feedParams, readParams, timeout);
        }

        /// <summary>
        /// Defines or changes the printing that shall be performed by the subsequent <see cref="Produce"/> calls.
        /// </summary>
        /// <param name="imprint"></param>
        public void SetImprint(Bitmap imprint)
        {
            CheckClaimed();
            SO.SetImprint(imprint);
        }

        /// <summary>
        /// Defines or changes the newly produced data carrier.
        /// </summary>
        /// <param name="dataCarrier"></param>
        public void SetDataCarrier(DataCarrier dataCarrier)
        {
            CheckClaimed();
            SO.SetDataCarrier(dataCarrier);
        }

        /// <summary>
        /// Produces a smart card according to the previous <see cref="InitProduction"/>.<see cref="Produce"/>  function calls.
        /// </summary>
        public void Produce()
        {
            CheckClaimed();
            SO.Produce();
        }

        /// <summary>
        /// This function completes the <see cref="InitProduction"/>-to-<see cref="EndProduction"/> action.
        /// This function will eject a card, if a card is present in the printer.
        /// </summary>
        public void EndProduction()
        {
            CheckClaimed();
            SO.EndProduction();
        }
        #endregion // ITicketProducer2 overrides

        #region IEvolisPrinterDevice overrides

        /// <summary>
        /// This function allows the application to know the offset for smart card reader.
        /// </summary>
        /// <returns>Integer offset.</returns>
        public int GetSmartCardReaderOffset()
        {
            CheckClaimed();
            return SO.GetSmartCardReaderOffset();
        }

        /// <summary>
        /// Sets the smart card reader offset
        /// </summary>
        /// <param name="offset">New smart card reader offset</param>
        public void SetSmartCardReaderOffset(int offset)
        {
            CheckClaimed();
            SO.SetSmartCardReaderOffset(offset);
        }

        /// <summary>
        /// This function gets the feeder sensor status.
        /// </summary>
        public EvolisPrinter.FeederSensorResult GetFeederStatus(EvolisPrinter.FeederSensor sensor)
        {
            // Only initialization is required, so the feeder sensors can be queried without
            // claiming the device.
            CheckInitialized();
            return SO.GetFeederStatus(sensor);
        }

        /// <summary>
        /// Notifies that a smart card hast been taken and no longer belongs to the printer.
        /// </summary>
        public void DiscardTicket()
        {
            CheckClaimed();
            SO.DiscardTicket();
        }

        /// <summary>
        /// Notifies that a smart card hast been taken and no longer belongs to the printer.
        /// </summary>
        /// <param name="suppressExc">if <c>true</c> no exception is thrown from this method</param>
        public void DiscardTicket(bool suppressExc)
        {
            try
            {
                // The same suppression rule as IsTicketInPosition applies: with suppressExc true,
                // a DeviceException, including one from the claim check, is swallowed and the call
                // simply returns.
                CheckClaimed();
                SO.DiscardTicket(suppressExc);
            }
            catch (DeviceException)
            {
                if (!suppressExc)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Notifies that a ticket has been taken out of a printer (typically the dispenser position) and no longer belongs to the printer.
        /// </summary>
        /// <param name="destination">position the ticket has been taken out of the printer</param>
        public void DiscardTicket(TicketPosition destination)
        {
            CheckClaimed();
            SO.DiscardTicket(destination);
        }

        /// <summary>
        /// Notifies that a ticket has been taken out of a printer (typically the dispenser position) and no longer belongs to the printer.
        /// </summary>
        /// <param name="destination">position the ticket has been taken out of the printer</param>
        /// <param name="suppressExc">if <c>true</c> no exception is thrown from this method</param>
        public void DiscardTicket(TicketPosition destination, bool suppressExc)
        {
            try
            {
                // This overload requires initialized, ready and claimed, while the other
                // DiscardTicket overloads check only the claim.
                CheckInitializedAndReadyAndClaimed();
                SO.DiscardTicket(destination, suppressExc);
            }
            catch (DeviceException)
            {
                if (!suppressExc)
                {
                    throw;
                }
            }
        }

        #endregion // IEvolisPrinterDevice overrides

        #region IVersionInfoProvider overrides


        /// <summary>
        /// Event raised when an update for any device direct part changes.
        /// </summary>
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        /// <summary>
        /// The service object reports download progress as NotifySent with
        /// DownloadNotifyEventArgs; it is passed on as FirmwareUpdateChanged too.
        /// </summary>
        protected override void OnNotifySent(NotifySentEventArgs args)
        {
            base.OnNotifySent(args);
            var d = args as DownloadNotifyEventArgs;
            if (d != null)
            {
                var eventArgs = new FirmwareUpdateChangedEventArgs();
                eventArgs.UpdateProgress = (Int32)Math.Ceiling(d.PercentageDone);
                EventsHelper.Fire(FirmwareUpdateChanged, this, eventArgs);
            }
        }
        #endregion // IVersionInfoProvider overrides

        #region IUpdatable overrides

        /// <summary>
        /// Gets the device type id.
        /// </summary>
        /// <remarks>
        /// The device type is returned as 4-digit number string, eg. "0019".
        /// </remarks>
        public String DeviceId
        {
            get
            {
                CheckInitialized();
                return SO.DeviceId;
            }
        }

        /// <summary>
        /// Gets the complete serial number which also identifies the device.
        /// </summary>
        public String CompleteDeviceSerialNumber
        {
            get
            {
                CheckInitialized();
                return SO.CompleteDeviceSerialNumber;
            }
        }

        /// <summary>
        /// Gets the device serial number.
        /// This is the trailing part of <see cref="CompleteDeviceSerialNumber"/> that does not count device type and fw type.
        /// </summary>
        public String DeviceSerialNumber
        {
            get
            {
                CheckInitialized();
                return SO.DeviceSerialNumber;
            }
        }

        /// <summary>
        /// Checks whether a wireless component is attached to this device.
        /// </summary>
        public bool IsWirelessConnection()
        {
            CheckInitialized();
            return SO.IsWirelessConnection();
        }

        /// <summary>
        /// Returns the filter strings for file selection dialogs.
        /// </summary>
        /// <remarks>
        /// All filter strings are delimited by the '|' character.
        /// For example:
        /// =================================================
        /// [FILE PATTERN] + "-Files (" + [FILE PATTERN] + ")" + "|" + [FILE PATTERN] + "|" + "All files (*.*)" + "|" + "*.*"
        /// =================================================
        /// Same as <see cref="FirmwareUpdate.CreateFirmwareFileNameFilter()"/>
        /// </remarks>
        /// <returns>an filter string containing pairs of two stings delimited by'l' character</returns>
        public FileFilterCollection CreateFirmwareFileNameFilter()
        {
            CheckInitialized();
            return SO.CreateFirmwareFileNameFilter();
        }

        /// <summary>
        /// Determines whether the file is for the right device type.
        /// </summary>
        public bool IsFirmwareFileNameCorrect(String fileName)
        {
            CheckInitialized();
            return SO.IsFirmwareFileNameCorrect(fileName);
        }

        /// <summary>
        /// Provides a flag if a component can handle the specified firmware update, or not. 
        /// </summary>
        /// <param name="fileName">new firmware version</param>
        /// <returns>
        /// <c>true</c> if device can handle the file, 
        /// <c>false</c> if device can not handle it
        /// </returns>
        public bool CanHandleFirmwareFile(String fileName)
        {
            CheckInitialized();
            return SO.CanHandleFirmwareFile(fileName);
        }

        /// <summary>
        /// Collects update from the specified directory.
        /// </summary>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption)
        {
            CheckInitialized();
            // Both arguments are forwarded unchanged; SearchOption.AllDirectories also searches
            // subdirectories.
            return SO.CollectFirmwareUpdate(directoryName, searchOption);
        }

        /// <summary>
        /// Collects updates from the specified directory.
        /// </summary>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(String directory)
        {
            CheckInitialized();
            return SO.CheckFirmwareUpdate(directory);
        }

        /// <summary>
        /// Collects updates from the specified directory using option whether to examine also subdirectories.
        /// </summary>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(String directory, SearchOption searchOption)
        {
            CheckInitialized();
            return SO.CheckFirmwareUpdate(directory, searchOption);
        }

        /// <summary>
        /// Collects updates from the specified directory using option whether to examine also subdirectories.
        /// </summary>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(String directory, SearchOption searchOption, bool useDirectoryVersion)
        {
            CheckInitialized();
            return SO.CheckFirmwareUpdate(directory, searchOption, useDirectoryVersion);
        }

        /// <summary>
        /// Updates the firmware after connecting device.
        /// Calls the <see cref="FirmwareUpdateChanged"/> event handler to report current status.
        /// </summary>
        /// <param name="firmwareUpdate">Update information.</param>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
        {
            CheckInitialized();
            // Only initialization is checked here, while the sub-device overload requires a claim.
            SO.UpdateFirmware(firmwareUpdate);
        }

        /// <summary>
        /// Updates the firmware after connecting device.
        /// </summary>
        /// <param name="fileName">File to be used.</param>
        public void UpdateFirmware(String fileName)
        {
            CheckInitialized();
            SO.UpdateFirmware(fileName);
        }

        /// <summary>
        /// Update firmware of a subdevice of the component
        /// (Opos)
        /// </summary>
        /// <param name="fileName">name of einhex file</param>
        /// <param name="subDeviceId">Sub device id!</param>
        public void UpdateFirmware(String fileName, Int32 subDeviceId)
        {
            CheckClaimed();
            // This is the only firmware update overload that requires a claim.
            SO.UpdateFirmware(fileName, subDeviceId);
        }

        #endregion // IUpdatable overrides
    }
}
