#define CODE_ANALYSIS

namespace TorvoZo.Devices
{
	using System;
	using System.Collections.Generic;
	using System.Collections.ObjectModel;
	using System.Diagnostics.CodeAnalysis;
	using System.IO;
	using System.Threading;
	using TorvoZo.Communications;
	using TorvoZo.DataCarriers;
	using TorvoZo.Diagnostics;
	using TorvoZo.Common.Ticketing;
	using TorvoZo.Common.Identifications;

    /// <summary>
    /// wrapper class for KeyDetectorDuo device
    /// </summary>
    public class KeyDetectorDuoDeviceSO : DeviceSO, IDataCarrierReader, IDataCarrierWriter, ILight, ISound, IUpdatable, IBll4PermissionTableManipulator, ITicketDetector, IRFIDReader,
        IBll4Configurator, IIOPortProvider
	{
		#region Ctors
		/// <summary/>
		private KeyDetectorDuoDeviceSO()
		{
		}

		/// <summary>
		/// instantiation constructor
		/// </summary>
		public KeyDetectorDuoDeviceSO(Communication comm)
		{
			_theDevice = new KeyDetectorDuo(comm);
            // The data carrier access is built on the device's Bll4Device, so it must be created
            // after _theDevice.
            _bll4DataCarrierAccess = new Bll4DataCarrierAccess(_theDevice.Bll4Device);
		}
		#endregion

		#region Dispose Pattern Impl.
        /// <summary>
        /// Dispose method
        /// </summary>
		protected override void Dispose(bool disposing)
		{
			try {				
                // The Disposed guard makes a second Dispose call a no-op for this class's
                // resources.
                if (!this.Disposed)
				{
					if (disposing)
					{
						// Shutdown runs while _theDevice still exists, and the device is disposed
						// only afterwards.
						this.Shutdown();
						if (_theDevice != null)
						{
							_theDevice.Dispose();
							_theDevice = null;
						}
					}				
				}
			}
			finally {
				// base.Dispose runs in finally, so it is reached even when Shutdown or the device
				// Dispose throws.
				base.Dispose(disposing);
				/* must be at this position, see base.Dispose() documentation! */
			}
		}
		#endregion

        /// <summary>
        /// get device
        /// </summary>
		protected override BaseDevice BaseDevice { get { return _theDevice; } }

        /// <summary/>
        private KeyDetectorDuoConfig MyActiveConfig { get { return (KeyDetectorDuoConfig)this.ActiveConfig; } }

		/// <summary>
		/// get the boolean indicating if a given communication object can be used as
		/// communication object by this wrapper class
		/// </summary>
		public override bool IsValidDeviceComm(Communication comm)
		{			
            // Only an TorvoZoKeyDetectorProtocol communication is accepted for this device.
            return comm is TorvoZoKeyDetectorProtocol;
		}

		#region Annotations
        /// <summary>
        /// open connection to basic device
        /// </summary>
        protected override void BaseDeviceConnect()
        {
			Trace.Write("KeyDetectorDuoDeviceSO.BaseDeviceConnect() entered", TraceLevel.Enter, TC, TSC);
			
			SerialProperties prop = _theDevice.InnermostCommunication.GetProperties() as SerialProperties;
            // "(auto)" is resolved to a detected port before Connect. If no port is found, the
            // name stays "(auto)" and Connect is still attempted with it.
            if (prop != null && prop.PortName.Equals("(auto)", StringComparison.OrdinalIgnoreCase))
            {
                string foundPort = DeviceDetector.DetectKeyDetectorDuoDevicePort();
                if (!String.IsNullOrEmpty(foundPort))
                {
                    prop.PortName = foundPort;
                    _theDevice.Communication.InnerCommunication.ApplyProperties(prop);
                }
            }
			
			_theDevice.Connect();

            // This must follow Connect. OnDeviceConnected initialises Bll4 on the live connection
            // unless the device is in boot (Download) state.
            this.OnDeviceConnected();
			
			Trace.Write("KeyDetectorDuoDeviceSO.BaseDeviceConnect() finished", TraceLevel.Enter, TC, TSC);
		}
		#endregion

        /// <summary>
        /// Applies a device configuration
        /// </summary>
        protected override void ApplyConfig(DeviceConfig config)
        {
            // The arguments are validated before the entry trace, so invalid configs throw without
            // an "entered" trace line.
            if (config == null)
            {
                throw new ArgumentNullException("config", "config must not be a null instance");
            }

            KeyDetectorDuoConfig kddConfig = config as KeyDetectorDuoConfig;
            if (kddConfig == null)
            {
                throw new ArgumentException("Specified configuration must be of type KeyDetectorDuoConfig", "config");
            }
			
			Trace.Write("KeyDetectorDuoDeviceSO.ApplyConfig() entered", TraceLevel.Enter, TC, TSC);

            // In boot kernel (Download) state the config is skipped without an exception. Callers
            // cannot tell from the return value whether it was applied.
            if (this._theDevice.DeviceState == DeviceState.Download)
            {
                Trace.Write("KeyDetectorDuoDeviceSO.ApplyConfig() is in boot kernel mode!", TraceLevel.Warning, TC, TSC);
                return;
            }
			
			try 
			{
                // The base apply, the version query, and the permission table and chip id checks
                // run as one unit under the device lock, so no other locked device call can run
                // between them.
                lock (_theDevice.Synchronizer)
                {
                    base.ApplyConfig(config);
                    this._theDevice.GetVersion();
                    DeviceHelper.CheckAndUpdatePermissionTable(kddConfig, this._theDevice.Bll4Device, this._theDevice.SerialNumber);
                    DeviceHelper.CheckAndUpdateChipIdCollection(kddConfig, this._theDevice.Bll4Device);
                }
			}
			catch (Exception ex)
			{
				Trace.WriteException("KeyDetectorDuoDeviceSO.ApplyConfig()", ex, TC, TSC);
				// A bare throw keeps the original exception and stack after tracing.
				throw;
			}
			finally 
			{
				Trace.Write("KeyDetectorDuoDeviceSO.ApplyConfig() finished", TraceLevel.Enter, TC, TSC);	
			}
        }

        /// <summary>
        /// gets called, after an established communication to device has appeared
        /// </summary>
        protected override void OnDeviceConnected()
        {
            base.OnDeviceConnected();

            // A device in boot kernel mode does not get a Bll4 init. After a firmware download,
            // this runs again from UpdateFirmware.
            if (this._theDevice.DeviceState != DeviceState.Download)
            {
                this._theDevice.InitBll4();
            }
        }

        /// <summary>
        /// Stops all currently running asynchronous operations
        /// </summary>
        protected override void EndAllRunningAsyncOperations()
        {
            base.EndAllRunningAsyncOperations();
            ResetTicketDetectionOperation();
        }

        /// <summary>
        /// Determines the capabilities of a device
        /// normally you do not need to overwrite this method if you overwrite 
        /// the 'DetermineBaseDeviceCapabilityPart' instead, because this
        /// handles all components known by TORVOZO
        /// </summary>
        protected override DeviceCapabilities CreateDeviceCapabilities()
        {
            DeviceCapabilities result = new DeviceCapabilities();

            // A device that is not alive, or is in boot (Download) state, reports an empty
            // capability set.
            if (_theDevice.IsAlive() &&
                _theDevice.DeviceState != DeviceState.Download)
            {
                // capabilities must be set accordingly due to device
                result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.Swatch);
                result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);
                result.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.Other);

                // read/write is also possible
                result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.Swatch);
                result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);
                result.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.Other);
                result.TicketFeedPositions = new List<TicketPosition>(new TicketPosition[] { TicketPosition.Manual });

                DeviceEquipment equipment = DeviceEquipment.None;
                equipment |= DeviceEquipment.KeycardReader;
                equipment |= DeviceEquipment.SwatchReader;
                equipment |= DeviceEquipment.Sound;
                equipment |= DeviceEquipment.Light;                
                result.Equipment = equipment;
            }
            return result;
        }

		#region IDataCarrierReader Members

		/// <summary>
		/// read a data carrier
		/// </summary>		
        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
        {
            // feedParams is not used. This overload only forwards readParams and timeout.
            return ReadDataCarrier(readParams, timeout);
        }

        /// <summary>
        /// read a data carrier. The Stop button will NOT work with this overload when no timeout has been passed
        /// ('timeout' parameter not specified).
        /// </summary>
		public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout)
		{
            if (readParams == null)
            {
                throw new ArgumentNullException("readParams");
            }
            // A Technology of None is rejected before any antenna is scanned.
            if (readParams.Technology == DataCarrierTechnology.None)
            {
                throw new ArgumentException("The read technology in the readParams must not be 0!", "readParams");
            }

            DataCarrierReadResult result = new DataCarrierReadResult();

            //
            // 1) read unit
            //
            Bll4.ReadUnit bll4ReadUnit = GetBll4ReadUnit(readParams.ReadPositions);            

            //
            // 2) scan antenna for readable data carrier
            //
            Bll4.ReadUnit realReadUnit = _bll4DataCarrierAccess.ScanAntennas(bll4ReadUnit, timeout);
            if (realReadUnit == Bll4.ReadUnit.None)
            {
                // This is thrown outside the try below, so "no carrier found" surfaces as NoTicket
                // and is not wrapped as DataCarrierReadError.
                throw new DeviceException(DeviceErrorCode.NoTicket);
            }

            try
            {
                DataCarriers.DataCarrier dataCarrier = null;
                int retriesOnError = readParams.RetriesOnError;
                // SerialNumberOnly reads skip the technology and read-flag mapping. Only the
                // secure flags and retries apply.
                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly)
                {
                    //
                    // 3) read serial number of data carrier
                    //
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly(realReadUnit, secureFlags, retriesOnError);
                }
                else
                {
                    //
                    // 3) read data carrier
                    //
                    Bll4.Technology bll4Techology = GetBll4Technology(readParams.Technology);
                    Bll4.ReadFlags bll4ReadFlags = GetBll4ReadFlags(readParams);
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
                    //
                    // 3) read data carrier
                    //
                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierStandard(bll4Techology, realReadUnit, bll4ReadFlags, secureFlags, retriesOnError);
                }
                if (dataCarrier == null)
                {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                }
                //
                // 4) data carrier has been read, create result set and assign data
                //
                result.AssignDataCarrier(dataCarrier);
            }
            catch (Bll4DeviceException dce)
            {
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, dce);
            }

            return result;
		}

        /// <summary>
        /// determines whether a data carrier is present on the specified read write position
        /// </summary>
        /// <param name="antenna"></param>
        /// <returns></returns>
        public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna)
        {
            bool isPresent = false;

            //
            // 1) read unit
            //
            Bll4.ReadUnit bll4ReadUnit = GetBll4ReadUnit(new DataCarrierReadWritePosition[]{ antenna });            

            //
            // 2) scan antenna for readable data carrier
            //
            isPresent = _bll4DataCarrierAccess.IsDataCarrierPresent(bll4ReadUnit);

            return isPresent;
        }

        /// <summary>
        /// time consuming reading of data carriers with RFID hardware is done
        /// in background. After data carrier has been read, the event 'DataCarrierRead'
        /// is raised.
        /// this is the official event of 'IDataCarrierReader' and does overwrite the 
        /// general device event 'DeviceSO.DataCarrierRead'!
        /// </summary>
        public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead;

        /// <summary>
        /// event raiser - be careful, you must not lock anything within this method!!
        /// </summary>
        protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args)
        {
            this.DataCarrierRead.FireAsync(this, args);
        }

        #endregion


        #region IDataCarrierWriter Members

		/// <summary>
		/// Writes all pending updates of the dataCarrier.
		/// </summary>
		public void WriteDataCarrier(TorvoZo.DataCarriers.DataCarrier dataCarrier)
		{
            WriteDataCarrier(dataCarrier, new DataCarrierWriteParams());
		}

        /// <summary>
		/// Writes all pending updates of the dataCarrier.
		/// </summary>
		public void WriteDataCarrier(TorvoZo.DataCarriers.DataCarrier dataCarrier, DataCarrierWriteParams writeParams)
		{
            if (dataCarrier == null)
            {
                throw new ArgumentNullException("dataCarrier");
            }
            if (writeParams == null)
            {
                throw new ArgumentNullException("writeParams");
            }

            // A Verify value in writeParams overrides the VerifyBll setting from the active
            // config. When it is null, the config decides.
            bool verify = this.MyActiveConfig.VerifyBll;
            if (writeParams.Verify.HasValue)
            {
                verify = writeParams.Verify.Value;
            }

            // Nothing is written unless an RF, free space or Mifare layer has pending updates.
            // Otherwise the call returns without touching the device.
            if (dataCarrier.HasPendingLayerUpdates(typeof(RFLayer), typeof(FreeSpaceLayer), typeof(MifareLayer)))
            {
                // Pending updates on a carrier whose Identification is not a DataCarrierDescriptor
                // are only traced. No exception reaches the caller, and the updates stay pending.
                if (dataCarrier.Identification is DataCarrierDescriptor)
                {
                    _bll4DataCarrierAccess.Write(dataCarrier, verify);
                }
                else
                {
                    Trace.Write("KeyDetetcorDuoDeviceSO.WriteDataCarrier() - pending updates detected that cannot be written to the data carrier!!!", TraceLevel.Warning, TC, TSC);
                }                
            }
		}

        /// <summary>
        /// in 'DataCarrierInfo' one can specify SeveralReadWritePositions, e.g.
        /// external and internal antenna. Using this signature will return the 
        /// to be used single antenna.
        /// </summary>
        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType)
        {
            // Media types other than KeyCard, Other and Swatch get an empty array. Passing that
            // array on to GetBll4ReadUnit throws ArgumentException.
            DataCarrierReadWritePosition[] result = new DataCarrierReadWritePosition[0];

            switch (ticketMediaType)
            {                
                case TicketMediaType.KeyCard:
                case TicketMediaType.Other:
                case TicketMediaType.Swatch:
                    result = new DataCarrierReadWritePosition[]{DataCarrierReadWritePosition.InternalAntenna};
                    break;

                default:
                    break;
            }

            return result;
        }

        #endregion


        #region IBll4Configurator Members
        /// <summary>
        /// reads enabled chip ids of device
        /// </summary>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds
        {
            // This reads the ids from the device on every access.
            get { return _theDevice.Bll4Device.EnabledChipIds; }
        }
        #endregion


        #region ISound Members

        /// <summary>
        /// Operator beep
        /// </summary>
        public void Beep()
        {
            _theDevice.SetSound(250);
        }

        /// <summary>
        /// Operator jingle
        /// </summary>
        public void Jingle()
        {
            // 450 ms in total, with 100 ms on and 50 ms off, gives three on/off cycles (450 /
            // 150).
            _theDevice.SetSound(450, 100, 50);
        }

        /// <summary>
        /// Operator sound
        /// </summary>
        /// <param name="duration">duration of the sound in ms</param>
        /// <param name="on">on-time in ms</param>
        /// <param name="off">off-time in ms</param>
        public void Sound(int duration, int on, int off)
        {
            _theDevice.SetSound(duration, on, off);
        }


        /// <summary>
        /// Operator sound
        /// </summary>
        /// <param name="frequency">frequency of the sound in Hertz</param>
        /// <param name="duration">duration of the sound in ms</param>
        /// \deprecated Duration only (frequency has no meaning!)
        public void Sound(int frequency, int duration)
        {
            // frequency is not used. Only the duration reaches the device.
            _theDevice.SetSound(duration);
        }

        /// <summary>
        /// sound device of device with a series of sounds.
        /// A frequency value of '0' in <see cref="SoundEntry"/> are 
        /// interpreted as 'pause'
        /// </summary>
        /// <param name="sounds"></param>
        public void Sound(SoundEntryCollection sounds)
        {
            // Notes:
            // * idle times (frequency 0) must still be supported for backward compatibility
            foreach (SoundEntry entry in sounds)
            {
                // A zero-frequency entry pauses the calling thread for Duration ms. For other
                // entries only Duration is sent, and the frequency value is not passed to the
                // device. A null collection throws NullReferenceException in foreach.
                if (entry.Frequency == 0)   // idle is specified by 0 frequency!
                {
                    Thread.Sleep(entry.Duration);
                }
                else
                {
                    _theDevice.SetSound(entry.Duration);
                }
            }
        }
        #endregion 

        #region ILight Members

        /// <summary>
        /// Notify operator by flashing light (don't block)
        /// </summary>
        public void LightOn(LightColor color)
        {
            KeyDetectorDuo.LightColor lightColor = DetermineLightColor(color);
            _theDevice.SetLight(lightColor);
        }

        /// <summary>
        /// Notify operator by flashing light (don't block)
        /// </summary>
        public void LightOn(LightColor color1, LightColor color2)
        {
            KeyDetectorDuo.LightControl lightControl = DetermineLightControl(color1, color2);
            // 333 ms on and 333 ms off gives a period of about two thirds of a second.
            _theDevice.SetLightFlashing(lightControl, 333, 333);
        }

        /// <summary>
        /// Notify operator by flashing light (don't block)
        /// </summary>
        public void LightOff()
        {
            _theDevice.SetLight(KeyDetectorDuo.LightColor.Off);
        }

        /// <summary>
        /// Notify operator by flashing light (don't block)
        /// </summary>
        public void LightBlink(LightColor color)
        {
            KeyDetectorDuo.LightControl lightControl = DetermineLightControl(color);
            _theDevice.SetLightFlashing(lightControl, 333, 333);
        }

        /// <summary>
        /// Notify operator by flashing light (don't block)
        /// </summary>
        public void LightBlink(LightColor color1, LightColor color2)
        {
            KeyDetectorDuo.LightControl lightControl = DetermineLightControl(color1, color2);
            _theDevice.SetLightFlashing(lightControl, 333, 333);
        }

        /// <summary>
        /// Notify operator by flashing light (don't block)
        /// </summary>
        public void LightBlink(LightColor color1, int onTime1, LightColor color2, int onTime2)
        {
            KeyDetectorDuo.LightControl lightControl = DetermineLightControl(color1, color2);
            // On-times follow their colours. The control value names the pair in a fixed order
            // (GreenRed, GreenOrange, RedOrange, Off first), whatever order the caller gave. The
            // times are swapped exactly when color1 is the second colour in that name. For
            // example, (Red, 200, Green, 500) maps to GreenRed and is sent as (500, 200), so green
            // still gets 500 ms.
            if (DetermineOnTimeExchange(color1, lightControl))
            {
                _theDevice.SetLightFlashing(lightControl, onTime2, onTime1);
            }
            else
            {
                _theDevice.SetLightFlashing(lightControl, onTime1, onTime2);
            }
        }

        /// <summary>
        /// Notify operator by flashing light (don't block): blink by light colors after each other by colors - e.g. Red-Off-Green or Red-Orange-Off
        /// </summary>
        public void LightBlinkAlternate(LightColor color1, LightColor color2)
        {
            KeyDetectorDuo.LightControl lightControl = DetermineLightControl(color1, color2);
            _theDevice.SetLightFlashing(lightControl, 333, 333);
        }

        /// <summary>
        /// Notify operator by flashing light (don't block): blink by light colors synchronous - e.g. Red-Off-Red-Orange-Off
        /// </summary>
        public void LightBlinkSynchronous(LightColor color1, LightColor color2)
        {
            KeyDetectorDuo.LightControl lightControl = DetermineLightControl(color1, color2);
            _theDevice.SetLightFlashing(lightControl, 333, 333);
        }

        #endregion

        #region IBll4PermissionTableManipulator Members
        /// <summary>
        /// clear the permission table of device
        /// </summary>
        public void ClearPermissionTable()
        {
            _theDevice.Bll4Device.ClearPermissionTable();
        }

        /// <summary>
        /// set the bll 4 permission table at device
        /// </summary>
        public void SetPermissionTable(Bll4PermissionTable table)
        {
            // The table is cleared first. ApplyPermissionTable below writes the table without
            // clearing.
            _theDevice.Bll4Device.ClearPermissionTable();
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        /// <summary>
        /// applies the passed permission table without checking for 
        /// previously applied equal table
        /// </summary>
        public void ApplyPermissionTable(Bll4PermissionTable table)
        {
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        /// <summary>
        /// clears all chip ids
        /// </summary>
        public void ClearChipIds()
        {
            _theDevice.Bll4Device.ClearChipIds();
        }

        /// <summary>
        /// sets all chip ids
        /// </summary>
        public void SetChipIds(params int[] chipIds)
        {
            // SetChipIds and ApplyChipIds both pass the ids straight to SpecifyChipIds.
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }

        /// <summary>
        /// applies the passed chip ids without checking for 
        /// previously applied equal chip ids
        /// </summary>
        /// <param name="chipIds"></param>
        public void ApplyChipIds(params int[] chipIds)
        {
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }
        #endregion

        #region IBll4TorvoZoLayerManipulator Members

        /// <summary>
        /// get list of torvozo layer configuration records
        /// </summary>
        public List<Bll4ConfigRecord> GetConfigRecords()
        {
            return new List<Bll4ConfigRecord>();
        }

        /// <summary>
        /// set list of torvozo layer configuration records at device
        /// </summary>
        public void SetConfigRecords(List<Bll4ConfigRecord> configRecords)
        {
        }

        /// <summary>
        /// clears all torvozo layer configuration records
        /// </summary>
        public void ClearConfigRecords()
        {
        }

        #endregion 

        #region low-level bll4 API

        #region Bll4 API
        /// <summary>
        /// provides unique serial number of active write station
        /// </summary>
        /// <returns></returns>
        public uint GetId()
        {
            return _bll4DataCarrierAccess.GetId();
        }

        /// <summary>
        /// sends ISO 14443 command to active write station
        /// </summary>
        /// <param name="isoCommand">ISO command to execute on write stations</param>
        /// <returns>ISO command result from data carrier</returns>
        public byte[] SendIsoCommand(byte[] isoCommand)
        {
            return _bll4DataCarrierAccess.SendIsoCommand(isoCommand);
        }

        /// <summary>
        /// reads transaction counter of active write station
        /// </summary>
        public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
        {
            return _bll4DataCarrierAccess.ReadTransactionCounter(antenna);
        }

        /// <summary>
        /// read online id on active read/write station 
        /// </summary>
        /// <param name="antenna">ReadUnit to use()</param>
        /// <param name="options">read options</param>
        /// <returns>online id</returns>
        /// <exception cref="Bll4DeviceException">if bll 4 exception error occured</exception>
        public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options)
        {
            return this._bll4DataCarrierAccess.ReadOnlineId(antenna, options);
        }

        /// <summary>
        /// reads card data (minimum information of data carrier), 
        /// 'uncertain' read options for read station
        /// </summary>
        /// <param name="antenna">ReadUnit to use()</param>
        /// <param name="options">read options</param>
        /// <returns>read result</returns>
        /// <exception cref="Bll4DeviceException">if bll 4 exception error occured</exception>
        public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options)
        {
            return this._bll4DataCarrierAccess.ReadCardData(antenna, options);
        }

        /// <summary>
        /// reads card data (minimum information of data carrier), 
        /// use passed collection of card data as input if there are any (stop optimization)
        /// </summary>
        /// <param name="cardDatas">card data hint</param>
        /// <returns>read result</returns>
        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
        {
            return this._bll4DataCarrierAccess.ReadCardData(cardDatas);
        }

        /// <summary>
        /// reads free space directory of given data carrier
        /// </summary>
        /// <param name="chipId"></param>
        /// <param name="serialNumber"></param>
        /// <param name="readUnit"></param>
        public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit)
        {
            return this._bll4DataCarrierAccess.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
        }

        /// <summary>
        /// read free space layer with a given layer number
        /// </summary>
        /// <param name="directory"></param>
        /// <param name="directoryEntry"></param>
        /// <returns></returns>
        /// <exception cref="Bll4DeviceException">if bll 4 exception error occured</exception>
        public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
        {
            return this._bll4DataCarrierAccess.ReadFreeSpaceLayer(directory, directoryEntry);
        }

        /// <summary>
        /// write FreeSpaceEntry 
        /// </summary>
        public void WriteLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData)
        {
            this._bll4DataCarrierAccess.WriteFreeSpaceLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
        }

        /// <summary>
        /// create FreeSpaceEntry 
        /// </summary>
        /// <param name="directory"></param>
        /// <param name="directoryFlags"></param>
        /// <param name="expirationDate"></param>
        /// <param name="layerData"></param>
        /// <returns>layer number of new free space entry</returns>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData)
        {
            return this._bll4DataCarrierAccess.CreateFreeSpaceLayer(directory, directoryFlags, expirationDate, layerData);
        }

        /// <summary>
        /// delete free space layer
        /// </summary>
        public void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber)
        {
            this._bll4DataCarrierAccess.DeleteFreeSpaceLayer(directory, layerNumber);
        }

        /// <summary>
        /// read directory of active write stations data carrier
        /// </summary>
        public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
        {
            return this._bll4DataCarrierAccess.ReadDirectory(antenna);
        }

        /// <summary>
        /// read standard layer
        /// </summary>
        public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber)
        {
            return this._bll4DataCarrierAccess.ReadLayer(directory, layerNumber);
        }

        /// <summary>
        /// write torvozo layer
        /// </summary>
        public void WriteLayer(Bll4.Directory directory, int layerNumber, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            this._bll4DataCarrierAccess.WriteTorvoZoLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// create torvozo layer
        /// </summary>
        /// <returns>layer number of new layer record</returns>
        public int CreateLayer(Bll4.Directory directory, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            return this._bll4DataCarrierAccess.CreateTorvoZoLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// delete torvozo layer
        /// </summary>
        public void DeleteLayer(Bll4.Directory directory, int layerNumber)
        {
            this._bll4DataCarrierAccess.DeleteTorvoZoLayer(directory, layerNumber);
        }
        #endregion Bll4 API

        #region IIOPortProvider impl
        /// <summary>
        /// get io input port states
        /// </summary>
        /// <returns>input port status, each bit signals if it is closed (1) or open (0)</returns>
        public InputPortStatus GetInputPortStatus()
        {
            return this._theDevice.GetInputPortStatus();
        }

        /// <summary>
        /// set io output port
        /// </summary>
        /// <param name="port">1 or 2</param>
        /// <param name="onOff">if 'true', set port on, if false, set port off</param>
        /// <param name="duration">on-time in milliseconds or 0</param>
        public void SetOutputPort(int port, bool onOff, int duration)
        {
            this._theDevice.SetOutputPort(port, onOff, duration);
        }
        #endregion
        #endregion low-level bll4 API

        #region Stuff

        /// <summary/>
        /// <exception cref="ArgumentNullException">
        /// if parameter 'positions' is a null reference
        /// </exception>
        /// <exception cref="ArgumentException">
        /// if parameter 'positions' is an empty list
        /// </exception>
        internal static Bll4.ReadUnit GetBll4ReadUnit(DataCarrierReadWritePosition[] positions)
        {
            if (positions == null)
            {
                throw new ArgumentNullException("positions", "read/write position instance must not be a null instance!");
            }
            if (positions.Length == 0)
            {
                throw new ArgumentException("list of read/write positions must not be an empty list!", "positions");
            }

            // Each position is tested flag by flag, so a combined Internal|External value sets
            // both antenna bits. A position with neither flag adds nothing, and a non-empty list
            // can still yield None.
            Bll4.ReadUnit result = Bll4.ReadUnit.None;
            foreach (DataCarrierReadWritePosition position in positions)
            {
                if ((position & DataCarrierReadWritePosition.InternalAntenna) != 0)
                {
                    result |= Bll4.ReadUnit.InternalAntenna;
                }
                if ((position & DataCarrierReadWritePosition.ExternalAntenna) != 0)
                {
                    result |= Bll4.ReadUnit.ExternalAntenna;
                }
            }
            return result;
        }

		/// <summary/>
		private static Bll4.ReadFlags GetBll4ReadFlags(DataCarrierReadParams readParams)
		{
            return Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);
		}

		/// <summary/>
		private static Bll4.Technology GetBll4Technology(DataCarrierTechnology technology)
		{
			return Bll4DataCarrierAccess.CreateBll4TechnologyFlags(technology);
		}

        /// <summary>
        /// Yellow maps to the device's Orange. None and any unlisted value switch the light off.
        /// </summary>
        private static KeyDetectorDuo.LightColor DetermineLightColor(LightColor color)
        {
            KeyDetectorDuo.LightColor result = KeyDetectorDuo.LightColor.Off;
            switch (color)
            {
                case LightColor.Green:
                    result = KeyDetectorDuo.LightColor.Green;
                    break;
                case LightColor.Red:
                    result = KeyDetectorDuo.LightColor.Red;
                    break;
                case LightColor.Yellow:
                    result = KeyDetectorDuo.LightColor.Orange;
                    break;
                case LightColor.None:
                default:
                    result = KeyDetectorDuo.LightColor.Off;
                    break;
            }
            return result;
        }

        /// <summary>
        /// The mapping ignores order: (Red, Green) and (Green, Red) both give GreenRed. Yellow is
        /// sent as the device's Orange. If one colour is None, the single-colour Off... value is
        /// used. Both None gives Off.
        /// </summary>
        private static KeyDetectorDuo.LightControl DetermineLightControl(LightColor color1, LightColor color2)
        {
            KeyDetectorDuo.LightControl lightControl = KeyDetectorDuo.LightControl.Off;
            if (color1 == LightColor.None && color2 == LightColor.None)
            {
                lightControl = KeyDetectorDuo.LightControl.Off;
            }
            else if (color1 == LightColor.None)
            {
                lightControl = DetermineLightControl(color2);
            }
            else if (color2 == LightColor.None)
            {
                lightControl = DetermineLightControl(color1);
            }
            else if (color1 == LightColor.Green)
            {
                if (color2 == LightColor.Green)
                {
                    lightControl = KeyDetectorDuo.LightControl.GreenGreen;
                }
                else if (color2 == LightColor.Red)
                {
                    lightControl = KeyDetectorDuo.LightControl.GreenRed;
                }
                else if (color2 == LightColor.Yellow)
                {
                    lightControl = KeyDetectorDuo.LightControl.GreenOrange;
                }
            }
            else if (color1 == LightColor.Red)
            {
                if (color2 == LightColor.Green)
                {
                    lightControl = KeyDetectorDuo.LightControl.GreenRed;
                }
                else if (color2 == LightColor.Red)
                {
                    lightControl = KeyDetectorDuo.LightControl.RedRed;
                }
                else if (color2 == LightColor.Yellow)
                {
                    lightControl = KeyDetectorDuo.LightControl.RedOrange;
                }
            }
            else if (color1 == LightColor.Yellow)
            {
                if (color2 == LightColor.Green)
                {
                    lightControl = KeyDetectorDuo.LightControl.GreenOrange;
                }
                else if (color2 == LightColor.Red)
                {
                    lightControl = KeyDetectorDuo.LightControl.RedOrange;
                }
                else if (color2 == LightColor.Yellow)
                {
                    lightControl = KeyDetectorDuo.LightControl.OrangeOrange;
                }
            }
            return lightControl;
        }

        /// <summary>
        /// The single-colour control pairs the colour with Off, for example Green becomes OffGreen.
        /// </summary>
        private static KeyDetectorDuo.LightControl DetermineLightControl(LightColor color)
        {
            KeyDetectorDuo.LightControl result = KeyDetectorDuo.LightControl.Off;
            switch (color)
            {
                case LightColor.Green:
                    result = KeyDetectorDuo.LightControl.OffGreen;
                    break;
                case LightColor.Red:
                    result = KeyDetectorDuo.LightControl.OffRed;
                    break;
                case LightColor.Yellow:
                    result = KeyDetectorDuo.LightControl.OffOrange;
                    break;
                case LightColor.None:
                default:
                    result = KeyDetectorDuo.LightControl.Off;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Returns true when color1 is the second colour named in the control value. Same-colour
        /// pairs such as GreenGreen never swap, and color1 None never swaps.
        /// </summary>
        private static bool DetermineOnTimeExchange(LightColor color1, KeyDetectorDuo.LightControl lightControl)
        {
            bool result = false;
            if (color1 == LightColor.Green)
            {
                if (lightControl == KeyDetectorDuo.LightControl.OffGreen)
                {
                    result = true;
                }
            }
            else if (color1 == LightColor.Red)
            {
                if (lightControl == KeyDetectorDuo.LightControl.OffRed ||
                    lightControl == KeyDetectorDuo.LightControl.GreenRed)
                {
                    result = true;
                }
            }
            else if (color1 == LightColor.Yellow)
            {
                if (lightControl == KeyDetectorDuo.LightControl.OffOrange ||
                    lightControl == KeyDetectorDuo.LightControl.GreenOrange ||
                    lightControl == KeyDetectorDuo.LightControl.RedOrange)
                {
                    result = true;
                }
            }
            return result;
        }
        #endregion

        #region ITicketDetector Members

        /// <summary>
        /// event notifying ticket detected (through active operator)
        /// </summary>
        public event EventHandler<TicketDetectedEventArgs> TicketDetected;

        /// <summary>
        /// event raiser - be careful, you must not lock anything within this method!!
        /// </summary>
        /// <param name="args"></param>
        protected virtual void OnTicketDetected(TicketDetectedEventArgs args)
        {
            this.TicketDetected.FireAsync(this, args);
        }

        private void ResetTicketDetectionOperation()
        {
            lock (_ticketDetectionOperSynchronizer)
            {
                if (_ticketDetectionOper != null)
                {
                    try
                    {
                        // EndOperation errors are swallowed so that Dispose and the reset to null
                        // always happen.
                        _ticketDetectionOper.EndOperation();
                    }
                    catch
                    {
                    }
                    _ticketDetectionOper.Dispose();
                    _ticketDetectionOper = null;
                }
            }
        }

        /// <summary>
        /// activates insertion of swatch transponders through operator, ticket must be inserted at internal position
        /// raises the 'TicketDetected' event if the transponder can be read.
        /// </summary>
        public void Activate()
        {
            Trace.Write("KeyDetectorDuoDevice.Activate() entered!", TraceLevel.Enter, TC, TSC);

            lock (_ticketDetectionOperSynchronizer)
            {
                // A completed operation is disposed and replaced. A running one is left as is, so
                // calling Activate repeatedly starts at most one detection.
                if (_ticketDetectionOper != null && _ticketDetectionOper.IsCompleted)
                {
                    _ticketDetectionOper.Dispose();
                    _ticketDetectionOper = null;
                }
                if (_ticketDetectionOper == null)
                {
                    _ticketDetectionOper = new TicketDetectionAsyncOperation(this, TicketDetectionOperation_Completed);
                    _ticketDetectionOper.BeginOperation();
                }
            }

            Trace.Write("KeyDetectorDuoDevice.Activate() finished!", TraceLevel.Enter, TC, TSC);
        }

        /// <summary>
        /// deactivates insertion of swatch transponders through operator
        /// </summary>
        public void Deactivate()
        {
            Trace.Write("KeyDetectorDuoDevice.Deactivate() entered!", TraceLevel.Enter, TC, TSC);

            lock (_ticketDetectionOperSynchronizer)
            {
                if (_ticketDetectionOper != null)
                {
                    try
                    {
                        _ticketDetectionOper.EndOperation();
                    }
                    catch
                    {
                    }
                    _ticketDetectionOper.Dispose();
                    _ticketDetectionOper = null;
                }
            }

            Trace.Write("KeyDetectorDuoDevice.Deactivate() finished!", TraceLevel.Enter, TC, TSC);
        }

        /// <summary>
        /// Determines if ticket reader is activated to detect tickets
        /// </summary>
        /// <returns></returns>
        public bool IsActivated()
        {
            bool result;

            lock (_ticketDetectionOperSynchronizer)
            {
                // Once the detection operation has completed, this returns false until Activate is
                // called again, even though the operation object is still held.
                result = _ticketDetectionOper != null && !_ticketDetectionOper.IsCompleted;
            }

            return result;
        }

        /// <summary>
        /// returns the list of tickets which are inserted at the moment
        /// </summary>
        /// <returns></returns>
        public List<TicketPosition> GetInsertedTickets()
        {
            List<TicketPosition> result = new List<TicketPosition>();

            // Both antennas map to TicketPosition.Manual. A carrier on each yields two Manual
            // entries. Each check is a separate device query.
            if (IsDataCarrierPresent(DataCarrierReadWritePosition.InternalAntenna))
            {
                result.Add(TicketPosition.Manual);
            }
            if (IsDataCarrierPresent(DataCarrierReadWritePosition.ExternalAntenna))
            {
                result.Add(TicketPosition.Manual);
            }

            return result;
        }

        /// <summary>
        /// This is the completion callback of the detection operation. It raises TicketDetected
        /// once per completed operation and does not start a new one.
        /// </summary>
        private void TicketDetectionOperation_Completed(IAsyncResult ar)
        {
            Trace.Write("KeyDetectorDuoDevice.TicketDetectionOperation_Completed() entered!", TraceLevel.Enter, TC, TSC);

            TicketDetectionAsyncOperation operation = ar as TicketDetectionAsyncOperation;
            if (operation == null)
            {
                throw new InvalidOperationException("wrong type");
            }
            try
            {
                TicketDetectedEventArgs args = operation.EndOperation();
                // A null result from EndOperation raises no event.
                if (args != null)
                {
                    Trace.Write("**** Ticket detected at KeyDetectorDuo!", TraceLevel.Info, TC, TSC);
                    OnTicketDetected(args);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteException("KeyDetectorDuoDevice.TicketDetectionOperation_Completed()", ex, TC, TSC);
            }

            Trace.Write("KeyDetectorDuoDevice.TicketDetectionOperation_Completed() finished!", TraceLevel.Enter, TC, TSC);
        }
        #endregion

        #region IRFIDReader Members

        /// <summary>
        /// determines if device communication is wireless
        /// </summary>
        /// <returns></returns>
        public bool IsWirelessConnection()
        {
            // The device always reports a wired connection.
            return false;
        }

        /// <summary>
        /// returns short serial number of device as string
        /// </summary>
        public string DeviceSerialNumber { get { return this.SerialNumber; } }

        /// <summary>
        /// returns id of device - complete serial number as used in trace
        /// </summary>
        public string DeviceId { get { return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo); } }

        /// <summary>
        /// returns complete serial number of device
        /// </summary>
        public string CompleteDeviceSerialNumber { get { return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo); } }

        #endregion

        #region IUpdatable Members

        /// <summary>
        /// create an applicable filename filter
        /// </summary>
        public FileFilterCollection CreateFirmwareFileNameFilter()
        {
            // The pattern KM??????.o70 matches "KM" followed by exactly six characters.
            return new FileFilterCollection() { new FileFilter("KeyDetector DUO firmware (KM*.o70)", "KM??????.o70") };
        }

        /// <summary>
        /// is called as firmware files are collected to determine whether a file is valid
        /// and can be handled at all.
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public bool IsFirmwareFileNameCorrect(string fileName)
        {
            bool result = false;

            string name = Path.GetFileName(fileName);
            // This check is looser than the dialog filter KM??????.o70. Any name starting with
            // "KM" and ending with "o70" passes, such as "KM1.o70", even without a dot.
            // Path.GetFileName returns null for a null path, so callers must pass a non-null name.
            if (name.StartsWith("KM", StringComparison.OrdinalIgnoreCase) &&
                name.EndsWith("o70", StringComparison.OrdinalIgnoreCase))
            {
                result = true;
            }

            return result;
        }

        /// <summary>
        /// is called as firmware files are collected, SerialNumber and current HW/SW is known at that time,
        /// returns weather firmware file can be handled - will filter list of found files to those
        /// files which can be applied to specific device type (after checking its version and
        /// serial number)
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        public bool CanHandleFirmwareFile(string fileName)
        {
            // Every file is accepted, so UpdateFirmware's second check never rejects a file.
            return true;
        }

        /// <summary>
        /// collects firmware update of device, if a new firmware can be found according the current config
        /// one has to create a new Config instance and apply the config!
        /// </summary>
        /// <param name="directoryName">directory where to collect the firmware for device</param>
        /// <returns>firmware update (won't be null, but empty collection, if no firmware can be found)</returns>
        public Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption)
        {
            // An empty string is reported as ArgumentNullException, the same as null.
            if (string.IsNullOrEmpty(directoryName))
            {
                throw new ArgumentNullException("directoryName");
            }
            if (!Directory.Exists(directoryName))
            {
                throw new ArgumentException("directoryName");
            }

            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            // The updates found are compared against the device's current Version.
            result = DeviceHelper.CollectFirmwareUpdate("KeyDetector DUO", "KM", "??????", ".o70", directoryName, searchOption, this.Version);

            return result;
        }

        /// <summary>
        /// analyses an update info - compare read versions with version in update info
        /// </summary>
        /// <param name="directory"></param>
        /// <returns></returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory)
        {
            // This defaults to searching all subdirectories. The next overload defaults
            // useDirectoryVersion to false.
            return CheckFirmwareUpdate(directory, SearchOption.AllDirectories);
        }

        /// <summary>
        /// analyses an update info - compare read versions with version in update info
        /// </summary>
        /// <param name="directory"></param>
        /// <returns></returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption)
        {
            return CheckFirmwareUpdate(directory, searchOption, false);
        }

        /// <summary>
        /// Collect firmware updates and filter for applicable versions
        /// </summary>
        /// <param name="directory"></param>
        /// <param name="searchOption"></param>
        /// <param name="useDirectoryVersion"></param>
        /// <returns></returns>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption, bool useDirectoryVersion)
        {
            Collection<FirmwareUpdate> result = new Collection<FirmwareUpdate>();

            Collection<FirmwareUpdate> allUpdates = CollectFirmwareUpdate(directory, searchOption);
            result = DeviceHelper.FilterFirmwareUpdates(allUpdates, useDirectoryVersion);

            return result;
        }

        /// <summary>
        /// applies firmware update on a device
        /// device must be connected and DeviceConfig.Active must be called after successfully update
        /// </summary>
        /// <param name="firmwareUpdate"></param>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
        {
            if (firmwareUpdate == null)
            {
                throw new ArgumentNullException("firmwareUpdate");
            }

            UpdateFirmware(firmwareUpdate.FullFileName);
        }

        /// <summary>
        /// device dependent update firmware of sub device.
        /// for details refer to the device manual
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="subDeviceId"></param>
        public void UpdateFirmware(string fileName, int subDeviceId)
        {
            // subDeviceId is not used. The main processor is always updated.
            UpdateFirmware(fileName);
        }

        /// <summary>
        /// Updates the firmware of the target. target must be main processor
        /// </summary>
        public void UpdateFirmware(string fileName)
        {
            // Arguments and the file name are checked before anything is traced or sent to the
            // device. A rejected file leaves the device untouched.
            if (string.IsNullOrEmpty(fileName))
            {
                throw new ArgumentNullException("fileName");
            }
            if (!File.Exists(fileName))
            {
                throw new FileNotFoundException("Firmware file not found", fileName);
            }
            if (!this.IsFirmwareFileNameCorrect(fileName))
            {
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
            }
            if (!CanHandleFirmwareFile(fileName))
            {
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
            }

            Trace.Write("KeyDetectorDuoDeviceSO.FirmwareUpdate() entered", TraceLevel.Enter, TC, TSC);

            DeviceHelper.TraceDeviceVersionInfo(this._theDevice, TraceLevel.Info, TC, TSC);

            Trace.Write("Applying firmware file " + Path.GetFileName(fileName), TraceLevel.Info, TC, TSC);

            // The whole update runs under the device Synchronizer, so ApplyConfig and other locked
            // device access cannot interleave with the boot download.
            lock (this._theDevice.Synchronizer)
            {
                try
                {
                    //
                    // 0) firmware update has started
                    //
                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 0));
                    // The 100 ms pause separates the two Enter notifications, so the listener sees
                    // 0 and then 100 as distinct steps.
                    Thread.Sleep(100);
                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 100));

                    //
                    // 1) try enter boot, it might be already there, errors can be ignored
                    //
                    try
                    {
                        // The device may already be in boot mode, for example after an earlier
                        // download was broken off. That is why a failure here is only traced and
                        // the download still goes ahead.
                        this._theDevice.EnterBoot();
                    }
                    catch (Exception exBoot)
                    {
                        Trace.WriteException("Ignoring error during 'EnterBoot' of firmware update!", exBoot, TC, TSC);
                    }

                    //
                    // 2) download firmware
                    //
                    try
                    {
                        // The communication is switched for the boot download before any data is
                        // loaded. It is switched back in step 3 only after the download succeeds.
                        // A failed download throws out of the method before that switch-back.
                        this._theDevice.SwitchCommunication(true);

                        this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 0));

                        int retry;
                        // Up to five attempts are made. Each attempt reopens the file and sends it
                        // again from the first line. A failure on any attempt but the last is
                        // swallowed, and the last one is rethrown into the handler below.
                        for (retry = 5; retry > 0; retry--)
                        {
                            bool returnValues = true;
                            try
                            {
                                int percentage = -1;
                                using (StreamReader fw = new StreamReader(fileName))
                                {
                                    long length = fw.BaseStream.Length;
                                    Thread.Sleep(5);// to improve notification, try 'U2' otherwise
                                    string line;
                                    while ((line = fw.ReadLine()) != null)
                                    {
                                        this._theDevice.LoadBootData(line);
                                        // Position counts the bytes the reader has pulled from the
                                        // file, and StreamReader reads ahead in blocks, so the
                                        // percentage runs ahead of the lines actually sent and
                                        // rises in block-sized steps. For example, Position 5000
                                        // of a 20000 byte file gives 25. Decimal Math.Round rounds
                                        // a midpoint to even, so 12.5 becomes 12.
                                        int newPercentage = Convert.ToInt32(Math.Round(Convert.ToDecimal(fw.BaseStream.Position) / Convert.ToDecimal(length) * 100, 0));
                                        // An event is raised only when the rounded value changes,
                                        // so at most one Download event per percent reaches
                                        // listeners.
                                        if (newPercentage != percentage)
                                        {
                                            percentage = newPercentage;
                                            this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, percentage));
                                        }
                                    }
                                } // end of using
                            }
                            catch
                            {
                                returnValues = false;
                                // When retry is 1, this is the fifth and final attempt, so the
                                // exception leaves the loop and becomes FirmwareDownloadFailed.
                                if (retry <= 1)
                                    throw;
                            }
                            if (returnValues)
                            {
                                break;
                            }
                        } // end of retry for
                    }
                    catch (Exception exDownload)
                    {
                        Trace.WriteException("Error during firmware update!", exDownload, TC, TSC);
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, exDownload);
                    }
                    finally
                    {
                        // This runs in a finally, so a Download 100 event is sent even when the
                        // download failed.
                        this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 100));
                    }

                    //
                    // 3) reconnect, at least actual device
                    //
                    try
                    {
                        this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 0));

                        // The order matters here. The communication is switched back first, then
                        // the device gets a one second pause, and only then is Bll4 re-initialised
                        // and the config re-applied.
                        this._theDevice.SwitchCommunication(false);
                        Thread.Sleep(1000);
                        this.OnDeviceConnected();

                        DeviceConfig oldConfig = this.ActiveConfig;
                        if (oldConfig != null)
                        {
                            // ApplyConfig takes the same Synchronizer lock that this method
                            // already holds. C# lock is re-entrant on the same thread, so this
                            // call does not block.
                            this.ApplyConfig(oldConfig);
                        }
                    }
                    catch (Exception exReconnect)
                    {
                        Trace.WriteException("Error during reconnect after firmware update!", exReconnect, TC, TSC);
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, exReconnect);
                    }
                    finally
                    {
                        this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 100));
                    }
                }
                finally // send exit events and reconnect
                {
                    // Exit events are always sent, on success and on failure. Listeners can rely
                    // on an Exit for every Enter.
                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 0));
                    Thread.Sleep(100);
                    this.OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 100));
                }

                //
                // 4) set state
                //
                this.SetDeviceState(_theDevice.DeviceState);
                this.SetDeviceBusyState(DeviceBusyState.Idle);
                this.SetPowerState(PowerState.Online);
                // Toggling to Offline and back to Online raises power-state changed events, so
                // listeners see the device as freshly online after the update.
                if (this.ActiveConfig != null && this.ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate)
                {
                    this.SetPowerState(PowerState.Offline);
                    Thread.Sleep(100);
                    this.SetPowerState(PowerState.Online);
                }
            }

            Trace.Write("Firmware update OK!", TraceLevel.Info, TC, TSC);
            DeviceHelper.TraceDeviceVersionInfo(this._theDevice, TraceLevel.Info, TC, TSC);

            Trace.Write("KeyDetectorDuoDeviceSO.UpdateFirmware() finished", TraceLevel.Enter, TC, TSC);
        }

        /// <summary/>
        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;
        #endregion

		#region TypeConst
		/// <summary/>
		private const string TC = "KDDuo";
        #endregion

		#region TypeStaticConst
		/// <summary/>
        private const string TSC = "CDL";
		#endregion

		#region ObjMembs
		/// <summary/>
		private KeyDetectorDuo _theDevice = null;
        private Bll4DataCarrierAccess _bll4DataCarrierAccess = null;
        /// <summary>
        /// This guards every read and write of _ticketDetectionOper, in Activate, Deactivate,
        /// IsActivated and the reset.
        /// </summary>
        private Synchronizer _ticketDetectionOperSynchronizer = new Synchronizer();
        private TicketDetectionAsyncOperation _ticketDetectionOper = null;
		#endregion
    }
}
