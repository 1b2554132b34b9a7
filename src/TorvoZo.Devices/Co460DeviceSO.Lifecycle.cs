/*
 * Builds and runs the Co460 service object. The constructor wraps a Communication in the Co460
 * device object and a BLL4 data-carrier accessor, and subscribes to the device's async-message and
 * firmware-progress events, which Dispose removes before disposing the device. Connecting
 * reinitialises the hardware, and ApplyConfig writes a Co460Config into the device configuration;
 * both skip that work in Download state. Ticket detection is a one-shot flag under a Synchronizer:
 * Activate arms it, the next OnTicketDetected fires one event and disarms it, and connecting or
 * ending async operations disarms it too. CreateDeviceCapabilities turns utilisation bits into
 * functions, equipment, trays and positions.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Collections.Generic;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;
using TorvoZo.Common.Ticketing;
using TorvoZo.Common.Identifications;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Co460Device offers methods to control the CO460 ticket processing device
    /// </summary>
    public partial class Co460DeviceSO : DeviceSO, ICo460Extension, ITicketPrinter, ITicketEraser, ITicketPositioner, ITicketProducer, ITicketPrinterDevice, IDataCarrierReader, IDataCarrierWriter, ITicketPrinter2, ITicketProducer2, ITicketTransporter, ITicketDetector, ICleanable, IUpdatable, IDrawer, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator
    {
        /// <summary>
        /// Of these Synchronizer instances, the ticket-detection one is entered through Access in a
        /// using block around every read and write of _ticketDetectionActive below, so checks and
        /// updates of the flag do not interleave across threads.
        /// </summary>
        private Synchronizer _availablePositionsCacheSynchronizer = new Synchronizer();
        private Synchronizer _productionContextSynchronizer = new Synchronizer();
        private Synchronizer _ticketDetectionActiveSynchronizer = new Synchronizer();
        private Synchronizer _readResponseQueueSynchronizer = new Synchronizer();
        private Synchronizer _cardInsertedQueueSynchronizer = new Synchronizer();
        private Synchronizer _cardRemovedQueueSynchronizer = new Synchronizer();

        #region ITicketDetector members
        /// <summary>
		/// the TicketDetected event is fired as soon as a ticket has been detected
		/// </summary>
		public event EventHandler<TicketDetectedEventArgs> TicketDetected;

		/// <summary>
		/// fires the TicketDetected event
		/// </summary>
		/// <param name="args">the event arguments</param>
		protected virtual void OnTicketDetected( TicketDetectedEventArgs args )
		{
            // The check and the reset happen under one lock, so when two detections race, only the
            // first fires TicketDetected. The flag is cleared after the event is handed to
            // EventsHelper.FireAsync, which makes detection one-shot until Activate is called
            // again.
            using( _ticketDetectionActiveSynchronizer.Access )
            {
                // While detection is inactive, the args are dropped, not queued.
                if( _ticketDetectionActive == true )
                {
                    EventsHelper.FireAsync<TicketDetectedEventArgs>( TicketDetected, this, args );
                    _ticketDetectionActive = false;
                }
            }
		}

        /// <summary>
        /// sets the 'TicketDetectionActive' flag to false
        /// </summary>
        internal void ResetTicketDetectionActiveFlag()
        {
            // Called on connect and when async operations end, so a detection armed before either
            // cannot fire afterwards.
            using( _ticketDetectionActiveSynchronizer.Access )
            {
                _ticketDetectionActive = false;
            }
        }


        /// <summary>
		/// "By implementing this method, the ticket detection events (TicketChanged, TicketDetected) 
		/// are now fired in a case of any ticket recognition."
		/// </summary>
		public void Activate()
		{
            // Arming only sets the flag. The next ticket reported through OnTicketDetected fires
            // and clears it, so callers activate again for each detection they want.
            using( _ticketDetectionActiveSynchronizer.Access )
            {
                _ticketDetectionActive = true;
            }
		}

		/// <summary>
		/// "By implementing this method, no ticket detection events (TicketChanged, TicketDetected) 
		/// will be fired in a case of any ticket recognition."
		/// </summary>
		public void Deactivate()
		{
            using( _ticketDetectionActiveSynchronizer.Access )
            {
                _ticketDetectionActive = false;
            }
		}

		/// <summary>
		/// must be implemented in a derived class to check whether ticket detections are fired or not.
		/// This flag is used to verify the correct state of ActivateTicketDetection and DeactivateTicketDetection
		/// methods.
		/// </summary>
		/// <returns>true if TicketDetected events are actually fired, otherwise false</returns>
		public bool IsActivated()
		{
            bool isActivated = false;
            // Read under the same lock, so the result reflects the last completed Activate,
            // Deactivate, reset or firing.
            using( _ticketDetectionActiveSynchronizer.Access )
            {
                isActivated = _ticketDetectionActive;
            }
			return isActivated;
		}
		#endregion ITicketDetector members

        /// <summary>
        /// gets a cardtype array which holds the positions of all tickets found in the device
        /// </summary>
        /// <returns>the TicketPositions</returns>
        public List<TicketPosition> GetInsertedTickets()
        {
            // Every occupied position, in the order Leporello1, Leporello2,
            // ParkPosition1, ParkPosition2, ReadPos, Slot, is added. The list
            // is empty when no position is occupied.
            var ticketPositions = new List<TicketPosition>();
            // One device query gives all positions, and a nonzero field counts as occupied.
            // ReadPos is reported as Internal and Slot as Manual, the same names GetTicketPosition
            // uses for the device's Internal and Slot transport positions.
            Co460.CardPositions cardPositions = _theDevice.GetCardPositions();
            if( cardPositions.Leporello1 != 0 )
            {
                ticketPositions.Add( TicketPosition.Leporello1 );
            }
            if( cardPositions.Leporello2 != 0 )
            {
                ticketPositions.Add( TicketPosition.Leporello2 );
            }
            if( cardPositions.ParkPosition1 != 0 )
            {
                ticketPositions.Add( TicketPosition.ParkPosition1 );
            }
            if( cardPositions.ParkPosition2 != 0 )
            {
                ticketPositions.Add( TicketPosition.ParkPosition2 );
            }
            if( cardPositions.ReadPos != 0 )
            {
                ticketPositions.Add( TicketPosition.Internal );
            }
            if( cardPositions.Slot != 0 )
            {
                ticketPositions.Add( TicketPosition.Manual );
            }
            return ticketPositions;
        }

        /// <summary>
        /// constructor for derived classes only!
        /// </summary>
        protected Co460DeviceSO()
        {
        }

        /// <summary>
        /// constructor for the CO460 Device class
        /// </summary>
        /// <param name="comm">the Communication module</param>
        public Co460DeviceSO( Communication comm )
        {
            // Validation comes first, so no device object is created for a null module. The Co460
            // object must exist before the BLL4 accessor, which takes its Bll4Device, and the
            // event handlers are attached last.
            if( comm == null )
            {
                throw new ArgumentNullException( "comm" );
            }

            _theDevice = new Co460( comm );
            _bll4DataCarrierAccess = new Bll4DataCarrierAccess( _theDevice.Bll4Device );
            // Dispose detaches these handlers with new delegate instances. C# delegate removal
            // matches on target and method, so those instances remove these subscriptions.
            _theDevice.AsyncMessage += new EventHandler<Co460.AsyncMessageEventArgs>( BaseDevice_AsyncMessage );
            _theDevice.FirmwareUpdateChanged += new EventHandler<FirmwareUpdateChangedEventArgs>( BaseDevice_FirmwareUpdateChanged );
        }


        /// <summary>
        /// Relays firmware update progress from the device as a Download-state notification from
        /// this service object, passing UpdateProgress unchanged.
        /// </summary>
        private void BaseDevice_FirmwareUpdateChanged( object sender, FirmwareUpdateChangedEventArgs args )
        {
            double progess = args.UpdateProgress;
            OnNotifySent( new DownloadNotifyEventArgs( this, DownloadNotifyEventArgs.State.Download, progess ) );
        }

        /// <summary>
        /// frees all managed resources occupied by the device SO
        /// </summary>
        /// <param name="disposing">flag indicating normal or exceptional disposal</param>
        protected override void Dispose( bool disposing )
        {
            // Shutdown runs before the handlers are detached and the device is disposed.
            // base.Dispose sits in finally, so it runs even when Shutdown or the device's Dispose
            // throws. Nulling _theDevice makes a repeat pass skip the device, and the Disposed
            // check skips the whole managed cleanup.
            try
            {
                if( !Disposed )
                {
                    if( disposing )
                    {
                        Shutdown();
                        if( _theDevice != null )
                        {
                            _theDevice.AsyncMessage -= new EventHandler<Co460.AsyncMessageEventArgs>( BaseDevice_AsyncMessage );
                            _theDevice.FirmwareUpdateChanged -= new EventHandler<FirmwareUpdateChangedEventArgs>( BaseDevice_FirmwareUpdateChanged );
                            _theDevice.Dispose();
                            _theDevice = null;
                        }
                    }
                }
            }
            finally
            {
                base.Dispose( disposing );
            }
        }

        #region Shutdown/Restart relevant stuff
        /// <summary>
        /// called on disconnecting the Device
        /// </summary>
        protected override void OnDeviceDisconnecting()
        {
            Trace.Write( "Co460DeviceSO.OnDeviceDisconnecting() entered", TraceLevel.Exiting, "Co460", "CDL" );
            base.OnDeviceDisconnecting();

            Trace.Write( "Co460DeviceSO.OnDeviceDisconnecting() finished", TraceLevel.Exiting, "Co460", "CDL" );
        }

        /// <summary>
        /// called on connecting the Device
        /// </summary>
        protected override void OnDeviceConnected()
        {
            Trace.Write( "Co460DeviceSO.OnDeviceConnected() entered", TraceLevel.Exiting, "Co460", "CDL" );
            base.OnDeviceConnected();

            // The positions cache and detection flag are cleared before anything else, so neither
            // carries over from before the reconnect, even when the device is in Download state
            // and the rest is skipped.
            ClearAvailableTicketPositionsCache();
            ResetTicketDetectionActiveFlag();

            // In Download state none of the setup commands below are sent; ApplyConfig also
            // returns early in that state.
            if( _theDevice.DeviceState != DeviceState.Download )
            {
                // set date and time and other initialisations for new devices

                _theDevice.SetDateTime( DateTime.Now );

                var timings = new byte[ 4 ];
                timings[ 0 ] = 3;       // front slot minimum size
                timings[ 1 ] = 3;       // rear slot minimum size
                timings[ 2 ] = 15;      // eject waiting time
                timings[ 3 ] = 15;      // retract waiting time
                _theDevice.SetInputMode( timings );

                _theDevice.OpenShutter();


                // clean out device, if configured as such

                Co460Config co460Config = MyActiveConfig;
                // Clean-out runs only when the config asks for it. A Retract eject position cleans
                // out to Retract, Front cleans out to the front Slot, and any other position
                // cleans out to SlotEject. A DeviceException is swallowed, so a failed clean-out
                // does not stop BLL4 and printer initialisation.
                if( co460Config.CleanOutOnReconnect )
                {
                    try
                    {
                        Trace.Write( "Co460DeviceSO.OnDeviceConnected(): clean out ticket now", TraceLevel.Info, "Co460", "CDL" );
                        if( co460Config.EjectPosition == TicketPosition.Retract )
                        {
                            _theDevice.CleanOut( Co460.TransportPosition.Retract );
                        }
                        else if( co460Config.EjectPosition == TicketPosition.Front )
                        {
                            _theDevice.CleanOut( Co460.TransportPosition.Slot );
                        }
                        else
                        {
                            _theDevice.CleanOut( Co460.TransportPosition.SlotEject );
                        }
                    }
                    catch( DeviceException )
                    {
                    }
                }

                // BLL4 and printer initialisation run after the clean-out attempt, whether or not
                // it succeeded.
                _theDevice.InitBll4();

                _theDevice.InitPrinter();

            }

            Trace.Write( "Co460DeviceSO.OnDeviceConnected() finished", TraceLevel.Exiting, "Co460", "CDL" );
        }

        protected override void OnDeviceInitialized()
        {
            // The base handling runs first. IsTicketInPosition is queried only outside Download
            // state, because && short-circuits.
            base.OnDeviceInitialized();

            // eject potential ticket in ReadPosition after reboot
            if( _theDevice.DeviceState != DeviceState.Download && IsTicketInPosition( TicketPosition.Internal ) )
            {
                Eject();
            }
        }

        #endregion

        /// <summary>
        /// gets the BaseDevice instance
        /// </summary>
        protected override BaseDevice BaseDevice
        {
            get
            {
                return _theDevice;
            }
        }

        /// <summary>
        /// Gets the active device configuration as Co460Config cast convenience property
        /// </summary>
        private Co460Config MyActiveConfig
        {
            get
            {
                // A direct cast, so an ActiveConfig of another type throws InvalidCastException.
                // ApplyConfig, by contrast, checks with as and throws ArgumentException.
                return (Co460Config)ActiveConfig;
            }
        }

        /// <summary>
        /// checks whether the specified Communication module is the right 
        /// type for this device
        /// </summary>
        /// <param name="comm">specified Communication module</param>
        /// <returns>true if it is the correct Communication module</returns>
        public override bool IsValidDeviceComm( Communication comm )
        {
            // The is checks also accept subclasses of either protocol type; any other
            // Communication, or null, returns false.
            return (comm is TorvoZoUsbDeviceProtocol || comm is TorvoZoSecurityProtocol);
        }

        /// <summary>
        /// Applies the known parameters from the configuration to the actual device (hardware).
        /// </summary>
        /// <param name="config">the configuration object to apply</param>
        protected override void ApplyConfig( DeviceConfig config )
        {
            // Null and wrong-type configs are rejected before anything is traced or sent to the
            // device.
            if( config == null )
            {
                throw new ArgumentNullException( "config", "config must not be a null instance" );
            }

            Co460Config co460Config = config as Co460Config;
            if( co460Config == null )
            {
                throw new ArgumentException( "Specified configuration must be of type Co460Config", "config" );
            }

            Trace.Write( "Co460DeviceSO.ApplyConfig() entered", TraceLevel.Exiting, "Co460", "CDL" );


            // In Download state the method traces an error and returns without calling
            // base.ApplyConfig or touching the device, so nothing is applied and the finished
            // trace is not written.
            if( _theDevice.DeviceState == DeviceState.Download )
            {
                Trace.Write( "Co460DeviceSO.ApplyConfig() is in boot kernel mode!", TraceLevel.Error, "Co460", "CDL" );
                return;
            }

            try
            {
                base.ApplyConfig( config );


                // Read-modify-write: the device's current configuration is fetched, so fields not
                // set here keep their device values when SetConfiguration writes it back.
                Co460.Configuration co460Conf = _theDevice.GetConfiguration();

                co460Conf.Co460ConfigType = Co460.Co460ConfigType.OEMCoder;
                co460Conf.TransportOptions = (byte)0;

                // Config type precedence: OEMCoder with transport option 0 by default, SkiCoder
                // with option 1 for HighSpeedEject, and ParkCoder with option 0 for
                // AutoRotateBarcodeImprint. AutoRotateBarcodeImprint is checked last and so wins;
                // with both flags true the result is ParkCoder with TransportOptions 0.
                if( co460Config.HighSpeedEject == true )
                {
                    co460Conf.Co460ConfigType = Co460.Co460ConfigType.SkiCoder;
                    co460Conf.TransportOptions = (byte)1;
                }

                if( co460Config.AutoRotateBarcodeImprint == true )
                {
                    co460Conf.Co460ConfigType = Co460.Co460ConfigType.ParkCoder;
                    co460Conf.TransportOptions = (byte)0;
                }

                // IgnoreFixedBarcodeLength is always set, and UseInfrared is ORed in only when
                // UseInfraredLed is true.
                co460Conf.BarcodeFilter = Co460.BarcodeFilter.IgnoreFixedBarcodeLength;
                if( co460Config.UseInfraredLed == true )
                {
                    co460Conf.BarcodeFilter = co460Conf.BarcodeFilter | Co460.BarcodeFilter.UseInfrared;
                }

                // set ejection direction
                co460Conf.EjectionDirection = 0;
                // EjectionDirection is 1 only for a Retract eject position; Front, FrontTray and
                // any other value leave it at 0.
                if( co460Config.EjectPosition == TicketPosition.Retract )
                {
                    co460Conf.EjectionDirection = 1;
                }

                co460Conf.BlockingFlags = 0;

                // set cleaning interval
                co460Conf.StackerCleanInterval = (byte)co460Config.StackerCleaningInterval;

                // The stacker cleaning interval above is narrowed with a plain byte cast, so in an
                // unchecked context a value of 300 would be written as 44. Nothing reaches the
                // device until this SetConfiguration call.
                _theDevice.SetConfiguration( co460Conf ); // write configuration in the CO460


                DeviceCapabilities capabilities = Capabilities;
                // The BLL4 tables are synchronised only when the capabilities report a swatch or
                // keycard reader. In CreateDeviceCapabilities those flags come from the external
                // and internal BLL antenna bits.
                if( (capabilities.Equipment & DeviceEquipment.SwatchReader) != 0 || (capabilities.Equipment & DeviceEquipment.KeycardReader) != 0 )
                {
                    try
                    {
                        // The version query, permission table, chip-id collection and config
                        // records run in this order, and an exception in one skips the later ones.
                        _theDevice.GetSubDeviceVersionString( 11 );

                        // check permission table...
                        DeviceHelper.CheckAndUpdatePermissionTable( co460Config, _theDevice.Bll4Device, _theDevice.SerialNumber );

                        // check chipIdCollection
                        DeviceHelper.CheckAndUpdateChipIdCollection( co460Config, _theDevice.Bll4Device );

                        // check config carriers
                        DeviceHelper.CheckAndUpdateConfigRecordCollection( co460Config, _theDevice.Bll4Device );
                    }
                    catch( Co460MechanicException co460ME )
                    {
                        // Only the two BLL4 key errors are tolerated: they are traced as a warning
                        // and configuration continues. Any other mechanic error is rethrown and
                        // then traced again by the outer catch.
                        if( co460ME.MechanicErrorCode == Co460.Error.KEY_INTERNAL_ERROR ||
                            co460ME.MechanicErrorCode == Co460.Error.KEY_EXTERNAL_ERROR )
                        {
                            Trace.Write( "Co460DeviceSO.ApplyConfig() - Warning: There is a BLL4 module configured but it is not reachable. Consider a reconfiguration of the coding device!", TraceLevel.Error, "Co460", "CDL" );
                        }
                        else
                        {
                            throw;
                        }
                    }
                }
            }
            catch( Exception ex )
            {
                // Every failure, including rethrown mechanic errors, is traced with its exception
                // and rethrown, so callers still see it and the finished trace is skipped.
                Trace.WriteException( "Co460DeviceSO.ApplyConfig()", ex, "Co460", "CDL" );
                throw;
            }

            Trace.Write( "Co460DeviceSO.ApplyConfig() finished", TraceLevel.Exiting, "Co460", "CDL" );
        }

        protected override void EndAllRunningAsyncOperations()
        {
            // The detection flag is cleared after the base class has ended its operations, so
            // ticket detection has to be activated again afterwards.
            base.EndAllRunningAsyncOperations();
            
            // reset flag for ticket detection
            ResetTicketDetectionActiveFlag();
        }

        /// <summary>
        /// Creates the device capabilities.
        /// </summary>
        /// <returns>DeviceCapabilities.</returns>
        [SuppressMessage( "Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity" )]
        protected override DeviceCapabilities CreateDeviceCapabilities()
        {
            // A device that is not alive or is in Download state gets a new DeviceCapabilities
            // with nothing added to it.
            var deviceCapabilities = new DeviceCapabilities();

            if( _theDevice.IsAlive() && _theDevice.DeviceState != DeviceState.Download )
            {
                // Utilization is read once, and every capability below is derived from its Bits.
                // Each check ANDs one device bit and, for most, tests the result for nonzero.
                Co460.Utilisation utilisationBits = _theDevice.Utilization;

                //ProduceCheckinTicket
                if( (utilisationBits.Bits & Co460.UtilisationBits.PrintHead) != 0 )
                {
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ProduceTicket, TicketMediaType.MagneticCard );
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ProduceTicket, TicketMediaType.MagneticCard );
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ProduceTicket, TicketMediaType.BarCode );
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ProduceTicket, TicketMediaType.Receipt );
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.BllAntennaExtern) != 0 )
                {
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ProduceTicket, TicketMediaType.KeyTicket );
                }

                //EraseTicket
                if( (utilisationBits.Bits & Co460.UtilisationBits.PrintHead) != 0 )
                {
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.EraseTicket, TicketMediaType.MagneticCard );
                }

                //CheckBarcodeTicket
                if( ((utilisationBits.Bits & Co460.UtilisationBits.BarcodeDiode1) != 0) ||
                    ((utilisationBits.Bits & Co460.UtilisationBits.BarcodeReader1) != 0) )
                {
                    // Either the first barcode diode or the first barcode reader is enough to
                    // report barcode reading.
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ReadTicket, TicketMediaType.BarCode );
                }

                //CheckContactTicket
                if( (utilisationBits.Bits & Co460.UtilisationBits.BllAntennaIntern) != 0 )
                {
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ReadTicket, TicketMediaType.MagneticCard );
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ReadTicket, TicketMediaType.MagneticCard );
                }

                //CheckMagneticTicket
                if( (utilisationBits.Bits & Co460.UtilisationBits.MagnetHead1) != 0 )
                {
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ReadTicket, TicketMediaType.MagneticCard );
                }

                //CheckRfidTicket
                if( (utilisationBits.Bits & Co460.UtilisationBits.BllAntennaExtern) != 0 )
                {
                    deviceCapabilities.AddDeviceFunctionality( DeviceFunction.ReadTicket, TicketMediaType.KeyTicket );
                }

                // Pairs of device bits collapse into one equipment flag: BarcodeReader1 or 2 give
                // CrosswiseBarcodeReader, and BarcodeDiode1 or 2 give LengthwiseBarcodeReader. The
                // external antenna gives SwatchReader and the internal one KeycardReader, and the
                // same pairing holds for leporellos, magnet heads and park positions.
                DeviceEquipment deviceEquipment = DeviceEquipment.None;

                if( (utilisationBits.Bits & Co460.UtilisationBits.BarcodeReader1) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.CrosswiseBarcodeReader;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.BarcodeReader2) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.CrosswiseBarcodeReader;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.BarcodeDiode1) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.LengthwiseBarcodeReader;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.BarcodeDiode2) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.LengthwiseBarcodeReader;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.BllAntennaExtern) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.SwatchReader;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.BllAntennaIntern) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.KeycardReader;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.Cutter) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.Cutter;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.Diverter) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.Diverter;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.Leporello1) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.Leporello;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.Leporello2) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.Leporello;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.MagnetHead1) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.MagnetReader;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.MagnetHead2) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.MagnetReader;
                }


                if( (utilisationBits.Bits & Co460.UtilisationBits.ParkPosition1) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.ParkPosition;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.ParkPosition2) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.ParkPosition;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.PrintHead) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.PrintHead;
                }

                // The tower bits are masked with TicketTower3 and compared for equality. A masked
                // value equal to TicketTower1 means one tray, one equal to TicketTower3 means
                // three, and any other value adds no Tray flag. The same two tests recur for
                // TrayEquipment, TrayCount and the feed positions.
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower1 )
                {
                    deviceEquipment |= DeviceEquipment.Tray;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower3 )
                {
                    deviceEquipment |= DeviceEquipment.Tray;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.ValidationHoleDetector) != 0 )
                {
                    deviceEquipment |= DeviceEquipment.ValidationHoleDetector;
                }

                deviceCapabilities.Equipment = deviceEquipment;


                TrayEquipment trayEquipment = TrayEquipment.None;
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower1 )
                {
                    trayEquipment |= TrayEquipment.Tray1;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower3 )
                {
                    trayEquipment |= TrayEquipment.Tray1;
                    trayEquipment |= TrayEquipment.Tray2;
                    trayEquipment |= TrayEquipment.Tray3;
                }

                if( (utilisationBits.Bits & Co460.UtilisationBits.Leporello1) != 0 )
                {
                    trayEquipment |= TrayEquipment.Leporello1;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.Leporello2) != 0 )
                {
                    trayEquipment |= TrayEquipment.Leporello2;
                }

                deviceCapabilities.TrayEquipment = trayEquipment;

                // Stays 0 when neither tower test matches; with three towers, the second
                // assignment gives 3.
                int trayCount = 0;
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower1 )
                {
                    trayCount = 1;
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower3 )
                {
                    trayCount = 3;
                }

                deviceCapabilities.TrayCount = trayCount;

                var ticketPositions = new List<TicketPosition>();
                // Manual feeding is always listed first, ahead of any trays and leporellos.
                ticketPositions.Add( TicketPosition.Manual );
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower1 )
                {
                    ticketPositions.Add( TicketPosition.Tray1 );
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.TicketTower3) == Co460.UtilisationBits.TicketTower3 )
                {
                    ticketPositions.Add( TicketPosition.Tray1 );
                    ticketPositions.Add( TicketPosition.Tray2 );
                    ticketPositions.Add( TicketPosition.Tray3 );
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.Leporello1) != 0 )
                {
                    ticketPositions.Add( TicketPosition.Leporello1 );
                }
                if( (utilisationBits.Bits & Co460.UtilisationBits.Leporello2) != 0 )
                {
                    ticketPositions.Add( TicketPosition.Leporello2 );
                }
                deviceCapabilities.TicketFeedPositions = ticketPositions;


                var ejectPositions = new List<TicketPosition>();
                // Front and FrontTray are always offered as eject positions, and Retract is added
                // only when the Leporello1 bit is set.
                ejectPositions.Add( TicketPosition.Front );
                ejectPositions.Add( TicketPosition.FrontTray );
                if( (utilisationBits.Bits & Co460.UtilisationBits.Leporello1) != 0 )
                {
                    ejectPositions.Add( TicketPosition.Retract );
                }
                deviceCapabilities.TicketEjectPositions = ejectPositions;


                // printer capabilities

                deviceCapabilities.PrintingCaps = CreateTicketPrinterCapabilities();
            }

            return deviceCapabilities;
        }

        /// <summary>
        /// Printer capabilities are fixed except for the resolutions, which come from a fresh read
        /// of Utilization: 1 bit per pixel, a 640 by 1024 image, print and erase intensities from
        /// 50 to 150, and print-head pressures from 1 to 4.
        /// </summary>
        private TicketPrinterCapabilities CreateTicketPrinterCapabilities()
        {
            Co460.Utilisation utilisationBits = _theDevice.Utilization;

            return new TicketPrinterCapabilities()
            {
                BitsPerPixel = 1,
                Width = 640,
                Height = 1024,
                HorizontalResolution = utilisationBits.PrinterResolutionX,
                VerticalResolution = utilisationBits.PrinterResolutionY,
                HorizontalOffset = -0.2f,
                VerticalOffset = 0,

                ValidPrintIntensities = new Range<float>( (float)50, (float)150 ),
                ValidEraseIntensities = new Range<float>( (float)50, (float)150 ),

                ValidPrintHeadPressures = new Range<int>( 1, 4 )
            };
        }
    }
}
