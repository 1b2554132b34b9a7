#region Using Directives

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Threading;

using TorvoZo.Communications;
using TorvoZo.Common;
using TorvoZo.Common.Identifications;
using TorvoZo.Common.Ticketing;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;

#endregion

namespace TorvoZo.Devices
{
    /// <summary>
    /// Implements Server-Object for a device that is derived from <see cref="TicketReaderFamily"/>.
    /// </summary>
    /// <remarks>Device config is handled as instance of <see cref="TicketReaderFamilyConfig"/>.</remarks>
    /// <seealso cref="TicketReaderFamilyConfig"/>
    public abstract class TicketReaderFamilyDeviceSO : DeviceSO, IDataCarrierReader, IDataCarrierWriter, ISound, ILight, IUpdatable, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator
    {
        #region Fields

        protected TicketReaderFamily _theDevice;

        protected Bll4DataCarrierAccess _bll4DataCarrierAccess;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="TicketReaderFamilyDeviceSO"/> class.
        /// </summary>
        protected TicketReaderFamilyDeviceSO()
        {
        }

        #endregion

        #region Methods

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="TicketReaderFamilyDeviceSO"/> and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(Boolean disposing)
        {
            try
            {
                // Shutdown and device disposal run only once and only for explicit disposal.
                // base.Dispose sits in finally, so it runs even if Shutdown throws.
                if (!Disposed)
                {
                    if (disposing)
                    {
                        // dispose managed resources
                        Shutdown();

                        if (_theDevice != null)
                        {
                            _theDevice.Dispose();
                            // After disposal BaseDevice returns null.
                            _theDevice = null;
                        }
                    }
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #region Base Device Integration

        /// <summary>
        /// Returns the base device instance, the device-server instance delegates its operations to.
        /// </summary>
        /// <value>Returns the base device instance, the device-server instance to yield access to ticket handler device.</value>
        /// <remarks>May be null, if super class was disposed.</remarks>
        protected override BaseDevice BaseDevice
        {
            get 
            { 
                return _theDevice; 
            }
        }

        /// <summary>
        /// Gets the active configuration as <see cref="TicketReaderFamilyConfig"/>.
        /// </summary>
        private TicketReaderFamilyConfig MyActiveConfig
        {
            get
            {
                // This throws InvalidCastException if the active config is not a
                // TicketReaderFamilyConfig. ApplyConfig rejects any other config type.
                return (TicketReaderFamilyConfig)ActiveConfig;
            }
        }

        /// <summary>
        /// Determines whether the specified device Communication is valid for this device instance.
        /// </summary>
        /// <param name="comm">The device Communication to be checked.</param>
        /// <returns>
        /// 	<c>true</c> if the specified device Communication is valid for this device instance; otherwise, <c>false</c>.
        /// </returns>
        public override Boolean IsValidDeviceComm(Communication comm)
        {
            // Any Communication that is an TorvoZoSIO450SimpleProtocol, including a derived type,
            // is accepted.
            bool ret = comm is TorvoZoSIO450SimpleProtocol;

            return ret;
        }

        /// <summary>
        /// Determines the read position for a single position read operation.
        /// </summary>
        /// <param name="ticketMediaType">The ticket media type.</param>
        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType)
        {
            // Media types other than the three card types get an empty list, meaning no single
            // read position.
            DataCarrierReadWritePosition[] readPositions = new DataCarrierReadWritePosition[0];

            switch (ticketMediaType)
            {
                case TicketMediaType.KeyCard:
                    readPositions = new DataCarrierReadWritePosition[]{DataCarrierReadWritePosition.InternalAntenna};
                    break;

                default:
                    break;
            }

            return readPositions;
        }

        /// <summary>
        /// Gets enabled ChipIDs.
        /// </summary>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds
        {
            get
            {
                return _theDevice.Bll4Device.EnabledChipIds;
            }
        }

        /// <summary>
        /// Applies the given configuration to the device.
        /// </summary>
        /// <param name="config">New device configuration to be applied.</param>
        protected override void ApplyConfig(DeviceConfig config)
        {
            if (config == null)
            {
                throw new ArgumentNullException("config", "config must not be a null instance");
            }

            TicketReaderFamilyConfig ticketReaderConfig = config as TicketReaderFamilyConfig;
            if (ticketReaderConfig == null)
            {
                throw new ArgumentException("Specified configuration must be of type TicketReaderFamilyConfig", "config");
            }

            Trace.Write("TicketReaderFamilyDeviceSO.ApplyConfig() entered", TraceLevel.Info, "TicketReader", "CDL");

            // In boot-kernel mode the whole config is skipped, including base.ApplyConfig. It is
            // applied again after a firmware update.
            if (_theDevice.DeviceState == DeviceState.Download)
            {
                Trace.Write("TicketReaderFamilyDeviceSO.ApplyConfig() is in boot kernel mode!", TraceLevel.Warning, "TicketReader", "CDL");
                return;
            }

            try
            {
                // The order is base config, permission table, chip IDs, then config records. Any
                // failure is logged and rethrown as is.
                base.ApplyConfig(config);

                DeviceHelper.CheckAndUpdatePermissionTable(ticketReaderConfig, _theDevice.Bll4Device, _theDevice.SerialNumber);
                DeviceHelper.CheckAndUpdateChipIdCollection(ticketReaderConfig, _theDevice.Bll4Device);

                DeviceHelper.CheckAndUpdateConfigRecordCollection(ticketReaderConfig, _theDevice.Bll4Device);
            }
            catch (Exception ex)
            {
                Trace.WriteException("TicketReaderFamilyDeviceSO.ApplyConfig()", ex, "TicketReader", "CDL");
                throw;
            }

            Trace.Write("TicketReaderFamilyDeviceSO.ApplyConfig() finished", TraceLevel.Info, "TicketReader", "CDL");
        }

        /// <summary>
        /// Called after device communication is connected.
        /// </summary>
        protected override void OnDeviceConnected()
        {
            base.OnDeviceConnected();

            // Bll4 is not initialised while the device runs its boot kernel.
            if (_theDevice.DeviceState != DeviceState.Download)
            {
                _theDevice.InitBll4();
            }
        }

        /// <summary>
        /// Called after device is initialized.
        /// </summary>
        protected override void OnDeviceInitialized()
        {
            base.OnDeviceInitialized();
        }

        /// <summary>
        /// Creates the device capabilities from the device.
        /// </summary>
        /// <returns>The detected device capabilities.</returns>
        protected override DeviceCapabilities CreateDeviceCapabilities()
        {
            DeviceCapabilities deviceCapabilities = new DeviceCapabilities();

            // A device that is not alive or is in boot-kernel mode reports empty capabilities.
            if (_theDevice.IsAlive() && _theDevice.DeviceState != DeviceState.Download)
            {
                deviceCapabilities.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);
                deviceCapabilities.AddDeviceFunctionality(DeviceFunction.ProduceTicket, TicketMediaType.KeyCard);

                deviceCapabilities.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);
                deviceCapabilities.AddDeviceFunctionality(DeviceFunction.ReadTicket, TicketMediaType.KeyCard);

                // NOTE: MoboPlus has no ticket feed and provides always automatic readout
                deviceCapabilities.TicketFeedPositions = new List<TicketPosition> { TicketPosition.Manual };

                // NOTE: reader provides data-carrier reader (and electronic key reader)
                DeviceEquipment equipment = DeviceEquipment.None;
                equipment |= DeviceEquipment.KeycardReader;
                equipment |= DeviceEquipment.Sound;

                deviceCapabilities.Equipment = equipment;
            }

            return deviceCapabilities;
        }

        #endregion

        #region Private Helpers

        private static Bll4.ReadUnit GetBll4ReadUnit(DataCarrierReadWritePosition[] positions)
        {
            if (positions == null)
            {
                throw new ArgumentNullException("positions", "read/write position instance must not be a null instance!");
            }

            if (positions.Length == 0)
            {
                throw new ArgumentException("list of read/write positions must not be an empty list!", "positions");
            }

            Bll4.ReadUnit readUnit = Bll4.ReadUnit.None;

            // Position flags from all entries are combined. INTERNAL|EXTERNAL selects both
            // antennas, and a position with neither flag adds nothing, leaving None.
            foreach (DataCarrierReadWritePosition position in positions)
            {
                if ((position & DataCarrierReadWritePosition.InternalAntenna) != 0)
                {
                    readUnit |= Bll4.ReadUnit.InternalAntenna;
                }
                if ((position & DataCarrierReadWritePosition.ExternalAntenna) != 0)
                {
                    readUnit |= Bll4.ReadUnit.ExternalAntenna;
                }
            }
            return readUnit;
        }

        private static Bll4.ReadFlags GetBll4ReadFlags(DataCarrierReadParams readParams)
        {
            return Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);
        }

        #endregion

        #region IDataCarrierReader Members

        private static Bll4.Technology GetBll4Technology(DataCarrierTechnology technology)
        {
            return Bll4DataCarrierAccess.CreateBll4TechnologyFlags(technology);
        }

        /// <summary>
        /// Determines whether data-carrier is present at specified antenna.
        /// </summary>
        /// <param name="antenna">antenna position to check for presence of data-carrier.</param>
        /// <returns>
        /// 	<c>true</c> if data-carrier is present; otherwise, <c>false</c>.
        /// </returns>
        public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna)
        {
            bool isPresent = false;
            Bll4.ReadUnit unit = GetBll4ReadUnit(new DataCarrierReadWritePosition[] { antenna });
            isPresent = _bll4DataCarrierAccess.IsDataCarrierPresent(unit);
            return isPresent;
        }

        /// <summary>
        /// Reads a data carrier with the on the device specific technology (e.g. smart-media, contactless smart-media or magnetic-stripe...).
        /// </summary>
        /// <param name="feedParams">ticket feed parameters</param>
        /// <param name="readParams">read parameters</param>
        /// <param name="timeout">timeout in milliseconds, until data carrier is present</param>
        /// <returns>
        /// Returns the read <see cref="DataCarrierReadResult">reading result</see> (if carrier was present and read successfuly)
        /// </returns>
        /// <exception cref="DeviceException">throws <see cref="DeviceException"/> or derived exception, if error occured during operation.</exception>
        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
        {
            // Feed parameters are ignored, because this reader has no ticket feed.
            return ReadDataCarrier(readParams, timeout);
        }

        /// <summary>
        /// Reads a data carrier with the on the device specific technology (e.g. smart-media, contactless smart-media or magnetic-stripe...).
        /// </summary>
        /// <param name="readParams">The read paramters.</param>
        /// <param name="timeout">Timeout in milli-seconds, until data carrier is present.</param>
        /// <returns>Returns the read <see cref="DataCarrierReadResult">reading result</see> (if carrier was present and read successfuly)</returns>
        /// <exception cref="ArgumentNullException">throws <see cref="ArgumentNullException"/>, if readParams was null.</exception>
        /// <exception cref="ArgumentException">throws <see cref="ArgumentException"/>, if read technology in readParams was zero.</exception>
        /// <exception cref="DeviceException">throws <see cref="DeviceException"/> or derived exception, if error occured during operation.</exception>
        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, Int32 timeout)
        {
            if (readParams == null)
            {
                throw new ArgumentNullException("readParams");
            }

            // The technology must not be None even for a serial-number-only read, which does not
            // use it.
            if (readParams.Technology == DataCarrierTechnology.None)
            {
                throw new ArgumentException("The read technology in the readParams must not be 0!", "readParams");
            }

            DataCarrierReadResult result = new DataCarrierReadResult();

            // A null or empty ReadPositions list throws in GetBll4ReadUnit before any scan.
            // DetermineSingleReadPosition returns an empty list for unsupported media types, so
            // those types fail here.
            Bll4.ReadUnit readUnit = GetBll4ReadUnit(readParams.ReadPositions);
            // The scan reports which antenna or antennas found a card, and only those are read.
            // None means the timeout ran out. That NoTicket is thrown outside the try block below,
            // so it is never turned into DataCarrierReadError.
            Bll4.ReadUnit scanResult = _bll4DataCarrierAccess.ScanAntennas(readUnit, timeout);
            if (scanResult == Bll4.ReadUnit.None)
            {
                // timeout
                throw new DeviceException(DeviceErrorCode.NoTicket);
            }

            // ticket/card is present...
            try
            {
                DataCarrier dataCarrier = null;
                Int32 retries = readParams.RetriesOnError;

                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly)
                {
                    Bll4.SecureFlags flags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly(scanResult, flags, retries);
                }
                else
                {
                    Bll4.Technology technology = GetBll4Technology(readParams.Technology);
                    Bll4.ReadFlags options = GetBll4ReadFlags(readParams);
                    Bll4.SecureFlags flags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierStandard(technology, scanResult, options, flags, retries);
                }
                if (dataCarrier == null)
                {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                }
                result.AssignDataCarrier(dataCarrier);
            }
            catch (Bll4DeviceException bll4Ex)
            {
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, bll4Ex);
            }
            return result;
        }

        /// <summary>
        /// Occurs when IDataCarrierReader device detects a data-carrier.
        /// </summary>
        /// <seealso cref="DataCarrierReadEventArgs"/>
        public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead;

        /// <summary>
        /// Raises the <see cref="E:DataCarrierRead"/> event.
        /// </summary>
        /// <param name="args">The <see cref="TorvoZo.Devices.DataCarrierReadEventArgs"/> instance containing the event data.</param>
        /// <remarks>
        /// The event is raised from a non-GUI worker thread, so client implementations should care about thread-safety issues,
        /// e.g. if you implicate controls/visual components in event handling code!
        /// </remarks>
        protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args)
        {
            // NOTE: device should raise event asynchronously
            EventsHelper.FireAsync(DataCarrierRead, this, args);
        }

        #endregion

        #region IDataCarrierWriter Members

        /// <summary>
        /// Writes a data carrier with the current technology.
        /// </summary>
        /// <param name="dataCarrier">The data carrier.</param>
        /// <exception cref="ArgumentNullException">throws <see cref="ArgumentNullException"/>, if <paramref name="dataCarrier"/> was null.</exception>
        /// <exception cref="DeviceException">throws <see cref="DeviceException"/> or derived exception, if error occured during operation.</exception>
        public void WriteDataCarrier(DataCarrier dataCarrier)
        {
            WriteDataCarrier(dataCarrier, new DataCarrierWriteParams());
        }

        /// <summary>
        /// Writes a data carrier with the current technology.
        /// </summary>
        /// <param name="dataCarrier">The data carrier.</param>
        /// <param name="writeParams">The write paramters.</param>
        /// <exception cref="ArgumentNullException">throws <see cref="ArgumentNullException"/>, if <paramref name="writeParams"/> was null.</exception>
        /// <exception cref="DeviceException">throws <see cref="DeviceException"/> or derived exception, if error occured during operation.</exception>
        public void WriteDataCarrier(DataCarrier dataCarrier, DataCarrierWriteParams writeParams)
        {
            if (dataCarrier == null)
            {
                throw new ArgumentNullException("dataCarrier");
            }
            if (writeParams == null)
            {
                throw new ArgumentNullException("writeParams");
            }

            // The configured verify setting applies unless the write parameters set Verify
            // explicitly.
            Boolean verify = MyActiveConfig.VerifyBll;
            if (writeParams.Verify != null)
            {
                verify = writeParams.Verify.Value;
            }

            // A write happens only if the carrier has pending changes in RF, free-space or Mifare
            // layers. Otherwise the call does nothing.
            if (dataCarrier.HasPendingLayerUpdates(new Type[] { typeof(RFLayer), typeof(FreeSpaceLayer), typeof(MifareLayer) }))
            {
                // Pending changes on a carrier that is not identified by a DataCarrierDescriptor
                // are only logged as a warning, and the call returns without an exception.
                if (dataCarrier.Identification is DataCarrierDescriptor)
                {
                    _bll4DataCarrierAccess.Write(dataCarrier, verify);
                }
                else
                {
                    Trace.Write("TicketReaderFamilyDeviceSO.WriteDataCarrie() - pending updates detected that cannot be written to the data carrier!!!", TraceLevel.Warning, "TicketReader", "CDL");
                }
            }
        }

        #endregion

        #region ISound Members

        /// <summary>
        /// Produces a standard "beep" audio signal.
        /// </summary>
        public void Beep()
        {
            _theDevice.SetSound(150, /* frequency */ 440);
        }

        /// <summary>
        /// Produces a standard "jingle" audio signal.
        /// </summary>
        public void Jingle()
        {
            // The jingle is four ascending 100 ms tones, each sent as a separate command.
            _theDevice.SetSound(/* duration */100, /* frequency */1000);
            _theDevice.SetSound(/* duration */100, /* frequency */2000);
            _theDevice.SetSound(/* duration */100, /* frequency */3000);
            _theDevice.SetSound(/* duration */100, /* frequency */4000);
        }

        /// <summary>
        /// Produces a specific "jingle" audio signal, dependent on specified frequency and duration.
        /// </summary>
        /// <param name="frequency">frequency of the "jingle" audio signal</param>
        /// <param name="duration">duration of the "jingle" audio signal</param>
        public void Sound(Int32 frequency, Int32 duration)
        {
            // The parameter order differs: SetSound takes the duration first and the frequency
            // second.
            _theDevice.SetSound(duration, frequency);
        }

        /// <summary>
        /// Produces a specific "jingle" audio signal, dependent on specified frequency and duration, given as byte array.
        /// </summary>
        /// <param name="sounds">frequency AND duration of the "jingle" audio signal</param>
        public void Sound(SoundEntryCollection sounds)
        {
            foreach (SoundEntry sound in sounds)
            {
                // A zero frequency is a pause. It blocks the calling thread for that duration
                // instead of sending a tone.
                if (sound.Frequency == 0)
                {
                    // frequency of zero simulate a break
                    Thread.Sleep(sound.Duration);
                }
                else
                {
                    _theDevice.SetSound(sound.Duration, sound.Frequency);
                }
            }
        }

        #endregion

        #region ILight Members

        /// <summary>
        /// Turns the (status) light to off.
        /// </summary>
        public void LightOff()
        {
            _theDevice.SetLight(TicketReaderFamily.LightColor.Off);
        }

        /// <summary>
        /// Turns the (status) light to a specific color.
        /// </summary>
        /// <param name="color">Light color to be set</param>
        public void LightOn(LightColor color)
        {
            TicketReaderFamily.LightColor ticketReaderLightColor = DetermineLightColor(color);
            _theDevice.SetLight(ticketReaderLightColor);
        }

        /// <summary>
        /// Lets blink the (status) light with a specific color.
        /// </summary>
        /// <param name="color">Light color to be blinked</param>
        public void LightBlink(LightColor color)
        {
            TicketReaderFamily.LightControl ticketReaderLightControl = DetermineLightControl(color);

            // The single colour alternates with off at 333 ms each.
            _theDevice.SetLightFlashing(ticketReaderLightControl, 333, 333);
        }

        /// <summary>
        /// Lets blink the (status) light with a two specific colors.
        /// </summary>
        /// <param name="color1">First light color to be blinked</param>
        /// <param name="color2">Second light color to be blinked</param>
        public void LightBlink(LightColor color1, LightColor color2)
        {
            TicketReaderFamily.LightControl ticketReaderLightControl = DetermineLightControl(color1, color2);

            _theDevice.SetLightFlashing(ticketReaderLightControl, 333, 333);
        }

        /// <summary>
        /// Lets blink the (status) light with two specific colors.
        /// </summary>
        /// <param name="color1">First light color to be blinked</param>
        /// <param name="onTime1">On-Time of the first light color</param>
        /// <param name="color2">Second light color to be blinked</param>
        /// <param name="onTime2">On-Time of the second light color</param>
        public void LightBlink(LightColor color1, Int32 onTime1, LightColor color2, Int32 onTime2)
        {
            TicketReaderFamily.LightControl ticketReaderLightControl = DetermineLightControl(color1, color2);

            // determine whether on-time order of the colors has to be exchanged in the device (due to deviating order of second color)
            if (DetermineOnTimeExchange(color1, ticketReaderLightControl))
            {
                _theDevice.SetLightFlashing(ticketReaderLightControl, onTime2, onTime1);
            }
            else
            {
                _theDevice.SetLightFlashing(ticketReaderLightControl, onTime1, onTime2);
            }
        }

        /// <summary>
        /// Determines the devices light color depending on the API-light color.
        /// </summary>
        /// <param name="color">The API-light color.</param>
        /// <returns>TicketReaderFamily.LightColor.</returns>
        protected static TicketReaderFamily.LightColor DetermineLightColor(LightColor color)
        {
            TicketReaderFamily.LightColor ticketReaderLightColor = TicketReaderFamily.LightColor.Off;

            switch (color)
            {
                case LightColor.Green: 
                    ticketReaderLightColor = TicketReaderFamily.LightColor.Green;
                    break;

                case LightColor.Red: 
                    ticketReaderLightColor = TicketReaderFamily.LightColor.Red;
                    break;

                case LightColor.Yellow: 
                    // The device has no yellow, so Yellow is shown as orange.
                    ticketReaderLightColor = TicketReaderFamily.LightColor.Orange;
                    break;

                case LightColor.None: 
                default: 
                    ticketReaderLightColor = TicketReaderFamily.LightColor.Off;
                    break;
            }

            return ticketReaderLightColor;
        }

        /// <summary>
        /// Determines the devices light-control value depending on the API-light two color values.
        /// </summary>
        /// <param name="color1">First API-light color.</param>
        /// <param name="color2">Second API-light color.</param>
        /// <returns>TicketReaderFamily.LightControl.</returns>
        protected static TicketReaderFamily.LightControl DetermineLightControl(LightColor color1, LightColor color2)
        {
            TicketReaderFamily.LightControl ticketReaderLightControl = TicketReaderFamily.LightControl.Off;

            // If only one colour is given, this falls back to the single-colour blink, which
            // alternates that colour with off. Two None values turn the light off. Pairs not
            // listed below also leave the result at Off.
            if ((color1 == LightColor.None) && (color2 == LightColor.None))
            {
                ticketReaderLightControl = TicketReaderFamily.LightControl.Off;
            }
            else if (color1 == LightColor.None)
            {
                ticketReaderLightControl = DetermineLightControl(color2);
            }
            else if (color2 == LightColor.None)
            {
                ticketReaderLightControl = DetermineLightControl(color1);
            }
            else if (color1 == LightColor.Green)
            {
                if (color2 == LightColor.Green)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.GreenGreen;
                }
                else if (color2 == LightColor.Red)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.GreenRed;
                }
                else if (color2 == LightColor.Yellow)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.GreenOrange;
                }
            }
            else if (color1 == LightColor.Red)
            {
                // Red paired with Green maps to the same control as Green paired with Red, because
                // the device has only one control per colour pair. DetermineOnTimeExchange
                // restores the caller's order by swapping the on-times.
                if (color2 == LightColor.Green)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.GreenRed;
                }
                else if (color2 == LightColor.Red)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.RedRed;
                }
                else if (color2 == LightColor.Yellow)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.RedOrange;
                }
            }
            else if (color1 == LightColor.Yellow)
            {
                if (color2 == LightColor.Green)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.GreenOrange;
                }
                else if (color2 == LightColor.Red)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.RedOrange;
                }
                else if (color2 == LightColor.Yellow)
                {
                    ticketReaderLightControl = TicketReaderFamily.LightControl.OrangeOrange;
                }
            }

            return ticketReaderLightControl;
        }

        /// <summary>
        /// Determines the devices light-control value depending on the API-light color value.
        /// </summary>
        /// <param name="color">The API-light color.</param>
        /// <returns>TicketReaderFamily.LightControl.</returns>
        protected static TicketReaderFamily.LightControl DetermineLightControl(LightColor color)
        {
            TicketReaderFamily.LightControl ticketReaderLightControl = TicketReaderFamily.LightControl.Off;

            switch (color)
            {
                case LightColor.Green: 
                    ticketReaderLightControl = TicketReaderFamily.LightControl.OffGreen;
                    break;

                case LightColor.Red: 
                    ticketReaderLightControl = TicketReaderFamily.LightControl.OffRed;
                    break;

                case LightColor.Yellow: 
                    ticketReaderLightControl = TicketReaderFamily.LightControl.OffOrange;
                    break;

                case LightColor.None: 
                default: 
                    ticketReaderLightControl = TicketReaderFamily.LightControl.Off;
                    break;
            }

            return ticketReaderLightControl;
        }

        /// <summary>
        /// Determines whether the On-times of the first and second light color must be exchanged.
        /// </summary>
        /// <param name="color1">First light color.</param>
        /// <param name="lightControl">Resulting light control (light image struct) of TicketReaderFamily.</param>
        /// <returns><c>true</c> if time-prooperty values of first and second color must be exchanged; otherwise, <c>false</c>.</returns>
        /// <remarks><para>The color order within a LightControl (light image struct) is: LightChanlA-Color-FORWARD, LightChanlA-Color-BACKWARD, LightChanlB-Color-FORWARD, LightChanlB-Color-BACKWARD</para>
        /// <para>The order is always LightColor-FORWARD,BACKWARD. To change the order of colors the time properties of FORWARD and BACKWARD has to be exchanged.</para></remarks>
        protected static bool DetermineOnTimeExchange(LightColor color1, TicketReaderFamily.LightControl lightControl)
        {
            bool onTimeExchange = false;

            if (color1 == LightColor.Green)
            {
                if (lightControl == TicketReaderFamily.LightControl.OffGreen)
                {
                    onTimeExchange = true;
                }
            }
            else if (color1 == LightColor.Red)
            {
                if ((lightControl == TicketReaderFamily.LightControl.OffRed) || (lightControl == TicketReaderFamily.LightControl.GreenRed))
                {
                    onTimeExchange = true;
                }
            }
            else if (color1 == LightColor.Yellow)
            {
                if ((lightControl == TicketReaderFamily.LightControl.OffOrange) || (lightControl == TicketReaderFamily.LightControl.GreenOrange) || (lightControl == TicketReaderFamily.LightControl.RedOrange))
                {
                    onTimeExchange = true;
                }
            }

            return onTimeExchange;
        }

        #endregion

        #region IElectronicKeyReader Members

        /// <summary>
        /// Occurs when ticket is detected.
        /// </summary>
        /// <remarks><see cref="TorvoZo.Devices.IElectronicKeyReader.Activate"/></remarks>
        /// <seealso cref="TorvoZo.Devices.TicketDetectedEventArgs"/>
        public event EventHandler<TicketDetectedEventArgs> TicketDetected;

        /// <summary>
        /// Raises the <see cref="E:TicketDetected"/> event.
        /// </summary>
        /// <param name="args">The <see cref="TorvoZo.Devices.TicketDetectedEventArgs"/> instance containing the event data.</param>
        protected virtual void OnTicketDetected(TicketDetectedEventArgs args)
        {
            EventsHelper.FireAsync(TicketDetected, this, args);
        }

        private Synchronizer _ticketDetectionOperSynchronizer = new Synchronizer();

        private void ResetTicketDetectionOperation()
        {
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
                        // ignore error and release operation
                    }

                    _ticketDetectionOper.Dispose();

                    _ticketDetectionOper = null;
                }
            }
        }

        /// <summary>
        /// Activates the ticket detection.
        /// </summary>
        public void Activate()
        {
            Trace.Write("TicketReaderFamilyDeviceSO.Activate() entered!", TraceLevel.Info, "TicketReader", "CDL");

            lock (_ticketDetectionOperSynchronizer)
            {
                // A detection that already completed is disposed and replaced. A running detection
                // is kept, so repeated Activate calls start nothing new.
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

            Trace.Write("TicketReaderFamilyDeviceSO.Activate() finished!", TraceLevel.Info, "TicketReader", "CDL");
        }

        /// <summary>
        /// Deactivates the ticket detection.
        /// </summary>
        public void Deactivate()
        {
            Trace.Write("TicketReaderFamilyDeviceSO.Deactivate() entered!", TraceLevel.Info, "TicketReader", "CDL");

            lock (_ticketDetectionOperSynchronizer)
            {
                if (_ticketDetectionOper != null)
                {
                    try
                    {
                        // Errors from ending the detection are ignored so that it is always
                        // disposed and cleared.
                        _ticketDetectionOper.EndOperation();
                    }
                    catch
                    {
                        // ignore error and release operation
                    }

                    _ticketDetectionOper.Dispose();

                    _ticketDetectionOper = null;
                }
            }

            Trace.Write("TicketReaderFamilyDeviceSO.Deactivate() finished!", TraceLevel.Info, "TicketReader", "CDL");
        }

        /// <summary>
        /// Determines whether the ticket detection is activated.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if the ticket detection is activated; otherwise, <c>false</c>.
        /// </returns>
        public Boolean IsActivated()
        {
            Boolean ret;

            lock (_ticketDetectionOperSynchronizer)
            {
                // A detection that has completed counts as not activated. The completion handler
                // does not restart it, so each Activate reports at most one ticket.
                ret = (_ticketDetectionOper != null && !_ticketDetectionOper.IsCompleted);
            }

            return ret;
        }

        private TicketDetectionAsyncOperation _ticketDetectionOper;

        /// <summary>
        /// Check for a ticket but need not to be activated.
        /// </summary>
        /// <remarks><see cref="TorvoZo.Devices.IElectronicKeyReader.Activate"/></remarks>
        /// <returns>Returns list of detected ticket positions.</returns>
        public List<TicketPosition> GetInsertedTickets()
        {
            List<TicketPosition> ticketPositions = new List<TicketPosition>();
            // This works without activation. Each antenna with a card adds a Manual entry, so
            // cards at both antennas give two entries.
            if (IsDataCarrierPresent(DataCarrierReadWritePosition.InternalAntenna))
            {
                ticketPositions.Add(TicketPosition.Manual);
            }
            if (IsDataCarrierPresent(DataCarrierReadWritePosition.ExternalAntenna))
            {
                ticketPositions.Add(TicketPosition.Manual);
            }

            return ticketPositions;
        }

        private void TicketDetectionOperation_Completed(IAsyncResult ar)
        {
            Trace.Write("TicketReaderFamilyDeviceSO.TicketDetectionOperation_Completed() entered!", TraceLevel.Info, "TicketReader", "CDL");

            TicketDetectionAsyncOperation oper = ar as TicketDetectionAsyncOperation;

            // A completion result of any other type is rejected before EndOperation is called.
            if (oper == null)
            {
                throw new InvalidOperationException("wrong type");
            }

            try
            {
                // Detection errors are swallowed here. A null result raises no event. The event is
                // raised asynchronously through FireAsync.
                TicketDetectedEventArgs args = oper.EndOperation();

                if (args != null)
                {
                    Trace.Write("**** Ticket detected at a TicketReaderFamily-Device!", TraceLevel.Active, "TicketReader", "CDL");
                    OnTicketDetected(args);
                }
            }
            catch (Exception ex)
            {
                // ignore errors of the detection operation
                Trace.WriteException("TicketReaderFamilyDeviceSO.TicketDetectionOperation_Completed()", ex, "TicketReader", "CDL");
            }

            Trace.Write("TicketReaderFamilyDeviceSO.TicketDetectionOperation_Completed() finished!", TraceLevel.Info, "TicketReader", "CDL");
        }

        #endregion

        #region IBll4PermissionTableManipulator Members

        /// <summary>
        /// Clears the permission table (no permissions - exclusion is default if no permission table flash is installed).
        /// </summary>
        public void ClearPermissionTable()
        {
            _theDevice.Bll4Device.ClearPermissionTable();
        }

        /// <summary>
        /// Sets the <see cref="Bll4PermissionTable"/> in writeable table (clears and sets the specified permissions).
        /// </summary>
        /// <param name="table">The new permission table.</param>
        /// <remarks>
        /// Note that this method clears the specified permission table and sets the given permissions.
        /// </remarks>
        public void SetPermissionTable(Bll4PermissionTable table)
        {
            // The table is cleared first so that only the given permissions remain.
            // ApplyPermissionTable skips the clear and only adds permissions.
            _theDevice.Bll4Device.ClearPermissionTable();
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        /// <summary>
        /// Applies the <see cref="Bll4PermissionTable"/> to the existing table in writeable table (adds and not clears the specified permissions).
        /// </summary>
        /// <param name="table">The new permission table.</param>
        /// <remarks>
        /// Note that this method only adds the specified permissions from the given permission table and doesn't clear the existing one.
        /// </remarks>
        public void ApplyPermissionTable(Bll4PermissionTable table)
        {
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        #endregion

        #region IBll4Configurator Members

        /// <summary>
        /// Clears the BLL4 ChipIds.
        /// </summary>
        public void ClearChipIds()
        {
            _theDevice.Bll4Device.ClearChipIds();
        }

        /// <summary>
        /// Sets the specified BLL4 ChipIds.
        /// </summary>
        /// <param name="chipIds">The chip ids.</param>
        public void SetChipIds(params Int32[] chipIds)
        {
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }

        /// <summary>
        /// Applies the specified BLL4 ChipIds.
        /// </summary>
        /// <param name="chipIds">The chip ids.</param>
        public void ApplyChipIds(params Int32[] chipIds)
        {
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }

        /// <summary>
        /// Gets a list of <see cref="Bll4ConfigRecord"/>.
        /// </summary>
        /// <returns>
        /// Returns the configuration records as <see cref="List{Bll4ConfigRecord}"/>.
        /// </returns>
        public List<Bll4ConfigRecord> GetConfigRecords()
        {
            return Bll4.GetConfigRecordsFromBll4Device(_theDevice.Bll4Device);
        }

        /// <summary>
        /// Sets the <see cref="Bll4ConfigRecord"/>s in device (clear and set new records).
        /// </summary>
        /// <param name="configRecords">The new configuration records.</param>
        public void SetConfigRecords(List<Bll4ConfigRecord> configRecords)
        {
            Bll4.SetConfigRecordsToBll4Device(_theDevice.Bll4Device, configRecords);
        }

        /// <summary>
        /// Clears all <see cref="Bll4ConfigRecord"/>s in device.
        /// </summary>
        public void ClearConfigRecords()
        {
            _theDevice.Bll4Device.ClearConfigRecords();
        }
        #endregion

        #region Data-Carrier Access Members

        /// <summary>
        /// Gets the id reported by the data-carrier access.
        /// </summary>
        /// <returns>The id.</returns>
        public UInt32 GetId()
        {
            return _bll4DataCarrierAccess.GetId();
        }

        /// <summary>
        /// Sends an ISO command to the data carrier.
        /// </summary>
        /// <param name="isoCommand">The ISO command.</param>
        /// <returns>The response of the data carrier.</returns>
        public Byte[] SendIsoCommand(Byte[] isoCommand)
        {
            return _bll4DataCarrierAccess.SendIsoCommand(isoCommand);
        }

        /// <summary>
        /// Reads the transaction counter at the specified antenna.
        /// </summary>
        /// <param name="antenna">The antenna.</param>
        /// <returns>The transaction counter.</returns>
        public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
        {
            return _bll4DataCarrierAccess.ReadTransactionCounter(antenna);
        }

        /// <summary>
        /// Reads the online id at the specified antenna.
        /// </summary>
        /// <param name="antenna">The antenna.</param>
        /// <param name="options">The read options.</param>
        /// <returns>The online id.</returns>
        public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options)
        {
            return _bll4DataCarrierAccess.ReadOnlineId(antenna, options);
        }

        /// <summary>
        /// Reads the physical card data at the specified antenna.
        /// </summary>
        /// <param name="antenna">The antenna.</param>
        /// <param name="options">The read options.</param>
        /// <returns>The read card data.</returns>
        public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options)
        {
            return _bll4DataCarrierAccess.ReadCardData(antenna, options);
        }

        /// <summary>
        /// Reads the specified physical card data.
        /// </summary>
        /// <param name="cardDatas">The card data to be read.</param>
        /// <returns>The read card data.</returns>
        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
        {
            return _bll4DataCarrierAccess.ReadCardData(cardDatas);
        }

        /// <summary>
        /// Reads the free-space directory of a data carrier.
        /// </summary>
        /// <param name="chipId">The chip id.</param>
        /// <param name="serialNumber">The serial number of the data carrier.</param>
        /// <param name="readUnit">The read unit.</param>
        /// <returns>The free-space directory.</returns>
        public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(UInt32 chipId, UInt64 serialNumber, Bll4.ReadUnit readUnit)
        {
            return _bll4DataCarrierAccess.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
        }

        /// <summary>
        /// Reads a free-space layer.
        /// </summary>
        /// <param name="directory">The free-space directory.</param>
        /// <param name="directoryEntry">The directory entry of the layer.</param>
        /// <returns>The free-space layer.</returns>
        public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
        {
            return _bll4DataCarrierAccess.ReadFreeSpaceLayer(directory, directoryEntry);
        }

        /// <summary>
        /// Writes a free-space layer.
        /// </summary>
        /// <param name="directory">The free-space directory.</param>
        /// <param name="directoryFlags">The directory flags.</param>
        /// <param name="layerNumber">The layer number.</param>
        /// <param name="expirationDate">The optional expiration date.</param>
        /// <param name="layerData">The layer data.</param>
        public void WriteLayer(Bll4.FreeSpaceDirectory directory, Byte directoryFlags, Int32 layerNumber, DateTime? expirationDate, Byte[] layerData)
        {
            _bll4DataCarrierAccess.WriteFreeSpaceLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
        }

        /// <summary>
        /// Creates a free-space layer.
        /// </summary>
        /// <param name="directory">The free-space directory.</param>
        /// <param name="directoryFlags">The directory flags.</param>
        /// <param name="expirationDate">The optional expiration date.</param>
        /// <param name="layerData">The layer data.</param>
        /// <returns>The number of the created layer.</returns>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public Int32 CreateLayer(Bll4.FreeSpaceDirectory directory, Byte directoryFlags, DateTime? expirationDate, Byte[] layerData)
        {
            return _bll4DataCarrierAccess.CreateFreeSpaceLayer(directory, directoryFlags, expirationDate, layerData);
        }

        /// <summary>
        /// Deletes a free-space layer.
        /// </summary>
        /// <param name="directory">The free-space directory.</param>
        /// <param name="layerNumber">The layer number.</param>
        public void DeleteLayer(Bll4.FreeSpaceDirectory directory, Int32 layerNumber)
        {
            _bll4DataCarrierAccess.DeleteFreeSpaceLayer(directory, layerNumber);
        }

        /// <summary>
        /// Reads the directory of the data carrier at the specified antenna.
        /// </summary>
        /// <param name="antenna">The antenna.</param>
        /// <returns>The directory.</returns>
        public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
        {
            return _bll4DataCarrierAccess.ReadDirectory(antenna);
        }

        /// <summary>
        /// Reads a layer.
        /// </summary>
        /// <param name="directory">The directory.</param>
        /// <param name="layerNumber">The layer number.</param>
        /// <returns>The layer.</returns>
        public Bll4.Layer ReadLayer(Bll4.Directory directory, Int32 layerNumber)
        {
            return _bll4DataCarrierAccess.ReadLayer(directory, layerNumber);
        }

        /// <summary>
        /// Writes a layer.
        /// </summary>
        /// <param name="directory">The directory.</param>
        /// <param name="layerNumber">The layer number.</param>
        /// <param name="applicationNumber">The application number.</param>
        /// <param name="companyNumber">The company number.</param>
        /// <param name="layerData">The layer data.</param>
        /// <param name="writeFlags">The write flags.</param>
        public void WriteLayer(Bll4.Directory directory, Int32 layerNumber, Int32 applicationNumber, Int32 companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            _bll4DataCarrierAccess.WriteTorvoZoLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// Creates a layer.
        /// </summary>
        /// <param name="directory">The directory.</param>
        /// <param name="applicationNumber">The application number.</param>
        /// <param name="companyNumber">The company number.</param>
        /// <param name="layerData">The layer data.</param>
        /// <param name="writeFlags">The write flags.</param>
        /// <returns>The number of the created layer.</returns>
        public Int32 CreateLayer(Bll4.Directory directory, Int32 applicationNumber, Int32 companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            return _bll4DataCarrierAccess.CreateTorvoZoLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// Deletes a layer.
        /// </summary>
        /// <param name="directory">The directory.</param>
        /// <param name="layerNumber">The layer number.</param>
        public void DeleteLayer(Bll4.Directory directory, Int32 layerNumber)
        {
            _bll4DataCarrierAccess.DeleteTorvoZoLayer(directory, layerNumber);
        }

        #endregion

        #region ITorvoZoRFReader Members

        /// <summary>
        /// Determines whether the device is wire- and/or wireless connected to the host device.
        /// </summary>
        /// <returns>
        /// true, if it is wireless connected; otherwise, false.
        /// </returns>
        public bool IsWirelessConnection()
        {
            return _theDevice.IsWirelessConnection();
        }

        #endregion

        #region IRFIDReader Members

        /// <summary>
        /// Gets the ID of the device for online communication with the Access Controller (serial number of the MIFARE RFID chip).
        /// </summary>
        /// <value>
        /// The RFID device id.
        /// </value>
        public string DeviceSerialNumber
        {
            get { return this.SerialNumber; }
        }

        /// <summary>
        /// Gets the read device's ID.
        /// </summary>
        /// <value>
        /// The read device ID.
        /// </value>
        public string DeviceId
        {
            // This returns the same value as CompleteDeviceSerialNumber.
            get { return DeviceHelper.CreateCompleteDeviceSerialNumber(SerialNumberInfo); }
        }

        /// <summary>
        /// Gets the complete serial number of the device.
        /// </summary>
        /// <value>
        /// The complete serial number.
        /// </value>
        public string CompleteDeviceSerialNumber
        {
            get { return DeviceHelper.CreateCompleteDeviceSerialNumber(SerialNumberInfo); }
        }

        #endregion

        #region IUpdatable Members

        /// <summary>
        /// Creates the filter for the firmware file names supported by the device.
        /// </summary>
        /// <returns>The firmware file name filter.</returns>
        public abstract FileFilterCollection CreateFirmwareFileNameFilter();

        /// <summary>
        /// Determines whether the name of the specified firmware file is correct.
        /// </summary>
        /// <param name="fileName">Name of the firmware file.</param>
        /// <returns><c>true</c> if the file name is correct; otherwise, <c>false</c>.</returns>
        public abstract bool IsFirmwareFileNameCorrect(string fileName);

        /// <summary>
        /// Determines whether the specified firmware file can be handled by the device.
        /// </summary>
        /// <param name="fileName">Name of the firmware file.</param>
        /// <returns><c>true</c> if the file can be handled; otherwise, <c>false</c>.</returns>
        public abstract bool CanHandleFirmwareFile(string fileName);

        /// <summary>
        /// Collects the firmware updates in a specific directory.
        /// </summary>
        /// <param name="directoryName">Name of the directory to check for firmware update.</param>
        /// <param name="searchOption">The directory search option.</param>
        /// <returns>The collected firmware updates.</returns>
        public abstract Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, SearchOption searchOption);

        /// <summary>
        /// Checks the firmware update in a specific directory.
        /// </summary>
        /// <param name="directory">The directory to check for firmware update.</param>
        /// <param name="searchOption">The directory search option.</param>
        /// <param name="useDirectoryVersion">if the versions in the directory are used regardless of the installed version.</param>
        /// <returns>The collected firmware updates.</returns>
        public abstract Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption, bool useDirectoryVersion);

        #region Firmware Update Helpers

        /// <summary>
        /// Checks the firmware update in a specific directory with default search option (all sub directories).
        /// </summary>
        /// <param name="directory">The directory to check for firmware update.</param>
        /// <returns>
        /// Returns the collected firmware update.
        /// </returns>
        /// <remarks>
        /// Selects the files with the highest firmware version, but only if this version is higher 
        /// than the version flashed in the device.
        /// </remarks>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory)
        {
            // By default all subdirectories are searched, and only versions newer than the
            // installed ones are considered.
            return CheckFirmwareUpdate(directory, SearchOption.AllDirectories, false);
        }

        /// <summary>
        /// Checks the firmware update in a specific directory with given search option (top only or all sub directories).
        /// </summary>
        /// <param name="directory">The directory to check for firmware update.</param>
        /// <param name="searchOption">The search option.</param>
        /// <returns>
        /// Returns the collected firmware update.
        /// </returns>
        /// <remarks>
        /// Selects the files with the highest firmware version, but only if this version is higher 
        /// than the version flashed in the device.
        /// </remarks>
        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption)
        {
            return CheckFirmwareUpdate(directory, searchOption, false);
        }

        /// <summary>
        /// Updates the firmware of the device with a specific file.
        /// </summary>
        /// <param name="firmwareUpdate">The firmware update to be used for firmware update.</param>
        public void UpdateFirmware(FirmwareUpdate firmwareUpdate)
        {
            if (firmwareUpdate == null)
            {
                throw new ArgumentNullException("firmwareUpdate");
            }

            UpdateFirmwareImpl(firmwareUpdate.FullFileName);
        }

        /// <summary>
        /// Updates the firmware of the device with a specific file.
        /// </summary>
        /// <param name="fileName">Name of the firmware file to be used for firmware update.</param>
        /// <param name="subDeviceId">Not in use!.</param>
        /// <seealso cref="TorvoZo.Devices.IUpdatable.UpdateFirmware"/>
        public void UpdateFirmware(String fileName, int subDeviceId)
        {
            // subDeviceId is ignored.
            UpdateFirmwareImpl(fileName);
        }

        /// <summary>
        /// Updates the firmware of the device with a specific file.
        /// </summary>
        /// <param name="fileName">Name of the firmware file to be used for firmware update.</param>
        /// <seealso cref="TorvoZo.Devices.IUpdatable.UpdateFirmware"/>
        public void UpdateFirmware(String fileName)
        {
            UpdateFirmwareImpl(fileName);
        }

        private void UpdateFirmwareImpl(String fileName)
        {
            // A null or empty name both raise ArgumentNullException. A file that is missing, badly
            // named or not for this device is rejected before the device is touched.
            if (String.IsNullOrEmpty(fileName))
            {
                throw new ArgumentNullException("fileName");
            }

            if (!File.Exists(fileName))
            {
                throw new FileNotFoundException("firmware file not found", fileName);
            }

            // check name of specific firmware file
            if (!IsFirmwareFileNameCorrect(fileName))
            {
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
            }

            // check name of firmware file can be updated with the actual device
            if (!CanHandleFirmwareFile(fileName))
            {
                throw new DeviceException(DeviceErrorCode.FirmwareDownloadInvalidFileName);
            }

            Trace.Write("TicketReaderFamilyDeviceSO.UpdateFirmwareImpl() entered", TraceLevel.Info, "TicketReader", "CDL");

            DeviceHelper.TraceDeviceVersionInfo(_theDevice, TraceLevel.Active, "TicketReader", "CDL");

            Trace.Write("Applying firmware file " + Path.GetFileName(fileName), TraceLevel.Active, "TicketReader", "CDL");

            // The whole update runs under the device's synchronizer. Any other caller that locks
            // the same object waits until flashing, reconnect and config re-apply have finished.
            lock (_theDevice.Synchronizer)
            {
                try
                {
                    // Notifications always come in this order: Enter 0/100, Download 0..100,
                    // Reconnect 0/100, Exit 0/100. The Exit pair is sent from the outer finally,
                    // so listeners see it even when the update fails.
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 0));
                    Thread.Sleep(100);
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Enter, 100));

                    FirmwareHexFile firmwareHexFile = null;
                    try
                    {
                        // The hex file is parsed before the device is asked to enter boot mode. An
                        // unreadable file therefore fails the update while the device is still in
                        // application mode.
                        firmwareHexFile = new FirmwareHexFile(fileName);
                    }
                    catch (Exception ex)
                    {
                        Trace.WriteException(String.Format("Error interpreting firmware file: '{0}'", fileName), ex, "TicketReader", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }

                    // This first EnterBoot may fail and its error is deliberately ignored. Only
                    // the second EnterBoot, after the reconnect, has to succeed.
                    try
                    {
                        _theDevice.EnterBoot();
                    }
                    catch (Exception)
                    {
                        // ignore first maybe disturbed command
                    }

                    try
                    {
                        // Fixed pauses around disconnect and reconnect give the device time to
                        // restart in boot mode. Shortening them changes the timing the boot
                        // sequence relies on.
                        Thread.Sleep(1000);

                        _theDevice.Disconnect();

                        Thread.Sleep(1000);

                        ReconnectForDownload();

                        // errors can still happen, esp. on MoboKey device, during flashing of SDC2 ASICs of the device...
                        Thread.Sleep(2000);
                    }
                    catch (Exception ex)
                    {
                        Trace.WriteException("Reconnect error during firmware update!", ex, "TicketReader", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }

                    try
                    {
                        _theDevice.EnterBoot();
                    }
                    catch (Exception ex)
                    {
                        Trace.WriteException("Error during second 'EnterBoot' of firmware update!", ex, "TicketReader", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }

                    try
                    {
                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 0));

                        int lastPercent = -1;

                        const int nBytes = 128;  // max. GHS tool chain packet size
                        int offset = firmwareHexFile.StartAddress;
                        while (offset < firmwareHexFile.EndAddress)
                        {
                            // The packet length is worked out from offset and EndAddress, so the
                            // last packet holds only the bytes left. Example: StartAddress 0 and
                            // EndAddress 1000 give 128 bytes per pass and 104 bytes on the last. A
                            // range shorter than 128 bytes, such as 0 to 100, gives 100 bytes.
                            int nDataBytes = (offset + nBytes) > firmwareHexFile.EndAddress ? firmwareHexFile.EndAddress - offset : nBytes;

                            bool ok = false;
                            // There are three attempts per packet, because retries is decremented
                            // before each one. The first two failures are swallowed and the packet
                            // is sent again at the same offset. The third failure is rethrown and
                            // ends the download with FirmwareDownloadFailed.
                            int retries = 3;
                            do
                            {
                                try
                                {
                                    retries--;

                                    _theDevice.LoadBootData(offset, firmwareHexFile.Buffer, nDataBytes);

                                    ok = true;

                                    // loading data can take quite a while, so update progress every packet...
                                    int percent = Convert.ToInt32(Math.Round(Convert.ToDecimal(offset - firmwareHexFile.StartAddress) / Convert.ToDecimal(firmwareHexFile.EndAddress - firmwareHexFile.StartAddress) * 100, 0));
                                    if (percent != lastPercent)
                                    {
                                        lastPercent = percent;
                                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, lastPercent));
                                    }
                                }
                                catch 
                                {
                                    if (retries <= 0)
                                    {
                                        throw;
                                    }
                                }
                            }
                            while (!ok);

                            // The offset always advances by the full 128-byte step. The loop ends
                            // once offset reaches EndAddress or passes it. Example: start 0 and
                            // end 1000 send packets at 0, 128 and so on up to 896.
                            offset += nBytes;
                        }
                    }
                    catch (Exception ex)
                    {
                        Trace.WriteException("Error during firmware update!", ex, "TicketReader", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }
                    finally
                    {
                        // The closing Download 100 is sent even when flashing failed, so a
                        // progress display always completes this stage before the error is thrown.
                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Download, 100));
                    }

                    try
                    {
                        _theDevice.ExitBoot();

                        Thread.Sleep(1000);
                    }
                    catch (Exception ex)
                    {
                        Trace.WriteException("Error during 'ExitBoot' of firmware update!", ex, "TicketReader", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }

                    try
                    {
                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 0));

                        _theDevice.Disconnect();

                        Thread.Sleep(1000);

                        ReconnectForDownload();

                        Thread.Sleep(2000);

                        // After ExitBoot and reconnect the device runs new firmware.
                        // OnDeviceConnected initialises Bll4 again, unless the device still
                        // reports Download. The active config is then re-applied, which writes the
                        // permission table, chip IDs and config records back to the device.
                        OnDeviceConnected();

                        DeviceConfig activeConfig = ActiveConfig;
                        if (activeConfig != null)
                        {
                            ApplyConfig(activeConfig);
                        }
                    }
                    catch (Exception ex)
                    {
                        Trace.WriteException("Error during reconnect after firmware update!", ex, "TicketReader", "CDL");
                        throw new DeviceException(DeviceErrorCode.FirmwareDownloadFailed, ex);
                    }
                    finally
                    {
                        OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Reconnect, 100));
                    }
                }
                finally
                {
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 0));
                    Thread.Sleep(100);
                    OnNotifySent(new DownloadNotifyEventArgs(this, DownloadNotifyEventArgs.State.Exit, 100));
                }

                // sync state specific properties...
                SetDeviceState(_theDevice.DeviceState);
                SetDeviceBusyState(DeviceBusyState.Idle);
                SetPowerState(PowerState.Online);

                // An optional Offline then Online pulse, 100 ms apart, lets listeners that react
                // only to power-state changes notice that the device restarted.
                if (ActiveConfig != null && ActiveConfig.RaisePowerStateChangedEventAfterFirmwareUpdate)
                {
                    SetPowerState(PowerState.Offline);
                    Thread.Sleep(100);
                    SetPowerState(PowerState.Online);
                }
            }
            
            Trace.Write("Firmware update OK!", TraceLevel.Active, "TicketReader", "CDL");

            DeviceHelper.TraceDeviceVersionInfo(_theDevice, TraceLevel.Active, "TicketReader", "CDL");

            Trace.Write("TicketReaderFamilyDeviceSO.UpdateFirmwareImpl() finished", TraceLevel.Info, "TicketReader", "CDL");
        }

        /// <summary>
        /// Reconnect first time.
        /// </summary>
        protected virtual void ReconnectForDownload()
        {
            // This makes up to 20 connect attempts with a 1 s pause after each failed one, so it
            // gives up after about 20 s plus the connect times. Only DeviceException is retried,
            // and the last one is rethrown. Any other exception propagates at once.
            for (Int32 retryCount = 20; retryCount > 0; retryCount--)
            {
                try
                {
                    _theDevice.Connect();
                }
                catch (DeviceException)
                {
                    Thread.Sleep(1000);
                    if (retryCount <= 1)
                    {
                        throw;
                    }
                    continue;
                }
                break;
            }
        }

        #endregion

        /// <summary>
        /// Occurs when a status, error or warning update should be funneled off to anothe subsystem and/or displayed to a user's console.
        /// </summary>
        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        /// <summary>
        /// Collects firmware update for a specific 80x device.
        /// </summary>
        /// <param name="deviceType">Specific type of the device like SD80X or MoboTicket.</param>
        /// <param name="filePrefix">The file prefix of the device (origin) in the firmware file name.</param>
        /// <param name="minimumBootLoaderVersion">The minimum boot-loader version required for update of apllication and script package.</param>
        /// <param name="correctedBootVersionInstalled">The corrected boot version installed (according the boot-loader version bug, which doesn't report proper version...</param>
        /// <param name="directoryName">Name of the directory to check for firmware update.</param>
        /// <param name="searchOption">The directory search option (only top or all sub dirs).</param>
        /// <returns>The collected firmware update.</returns>
        /// <remarks>Please note, that even in old 499 firmware version actual boot version is not available, so you may needs to specify something like corrected_boot_version (for 499 it must be > 2.0.2!!!)</remarks>
        protected Collection<FirmwareUpdate> CollectFirmwareUpdateSd80x(String deviceType, String filePrefix, Version minimumBootLoaderVersion, Version correctedBootVersionInstalled, String directoryName, SearchOption searchOption)
        {
            if (deviceType == null)
            {
                throw new ArgumentNullException("directoryName");
            }
            if (String.IsNullOrEmpty(filePrefix))
            {
                throw new ArgumentNullException("filePrefix");
            }
            if (minimumBootLoaderVersion == null)
            {
                throw new ArgumentNullException("minimumBootVersion");
            }
            if (correctedBootVersionInstalled == null)
            {
                throw new ArgumentNullException("correctedBootVersionInstalled");
            }
            if (String.IsNullOrEmpty(directoryName))
            {
                throw new ArgumentNullException("directoryName");
            }
            if (!Directory.Exists(directoryName))
            {
                throw new ArgumentException("directoryName");
            }

            Collection<FirmwareUpdate> ret = new Collection<FirmwareUpdate>();

            //// collect possible boot-loader versions in folder
            Collection<FirmwareUpdate> fuBoot = new Collection<FirmwareUpdate>();
            // Boot files are compared against correctedBootVersionInstalled rather than a version
            // read from the device. The caller supplies the boot version that counts as installed.
            if (_theDevice.BootloaderVersionInfo != null)
            {
                // NOTE: no need to specify '*' in front of origin, because of search pattern already includes wild-cards in DeviceHelper!
                fuBoot = DeviceHelper.CollectFirmwareUpdate(deviceType + " Boot", filePrefix, "??????", ".b70", directoryName, searchOption, correctedBootVersionInstalled);
            }

            //// collect possible application versions in folder
            Collection<FirmwareUpdate> fuAppl = new Collection<FirmwareUpdate>();
            // Application files are compared against the application firmware version the device
            // reports.
            if (_theDevice.ApplicationVersionInfo != null)
            {
                // NOTE: BUGFIX - TORVOZO.GFD_ASSOZ_53612 - updated installed firmware version from application version info instead of boot version the right way...
                Version appl_fw_version_installed = _theDevice.ApplicationVersionInfo.FwVersion;
                // NOTE: no need to specify '*' in front of origin, because of search pattern already includes wild-cards in DeviceHelper!
                fuAppl = DeviceHelper.CollectFirmwareUpdate(deviceType + " Appl", filePrefix, "??????", ".o70", directoryName, searchOption, appl_fw_version_installed);
            }

            //// collect possible script-packages in folder
            Collection<FirmwareUpdate> fuScriptPackages = new Collection<FirmwareUpdate>();
            // [BUGID TorvoZoCLDevice.8494] - ScriptUpdate should only be collected/handled if boot-loader version at least 1.7
            if (_theDevice.BootloaderVersionInfo != null && _theDevice.BootloaderVersionInfo.FwVersion >= minimumBootLoaderVersion)
            {
                // Without script-package info the installed version counts as 0.0.0. Any script
                // package found then counts as newer.
                Version current_script_version = new Version(0, 0, 0);
                if (_theDevice.ScriptPackageVersionInfo != null)
                {
                    // NOTE: BUGFIX - TORVOZO.GFD_ASSOZ_40144 - current script version set from collection if exists!
                    current_script_version = _theDevice.ScriptPackageVersionInfo.FwVersion;
                }
                // The script search uses a wildcard origin instead of filePrefix, so it matches
                // script packages whatever their origin prefix.
                fuScriptPackages = DeviceHelper.CollectFirmwareUpdate(deviceType + " Script", "??????", "??????", ".p70", directoryName, searchOption, current_script_version);
            }

            //// merge all to a single collection
            foreach (FirmwareUpdate fu in fuBoot)
            {
                ret.Add(fu);
            }
            foreach (FirmwareUpdate fu in fuAppl)
            {
                ret.Add(fu);
            }
            foreach (FirmwareUpdate fu in fuScriptPackages)
            {
                ret.Add(fu);
            }

            return ret;
        }

        /// <summary>
        /// Checks the firmware update.
        /// </summary>
        /// <param name="directoryName">Name of the directory to check for firmware update.</param>
        /// <param name="searchOption">The directory search option (only top or all sub dirs).</param>
        /// <param name="useDirectoryVersion">if the versions in the directory are used regardless of the installed version.</param>
        /// <returns>
        /// Returns the collected firmware update.
        /// </returns>
        /// <remarks>
        /// Selects the files with the highest firmware version, but only if this version is higher 
        /// than the version flashed in the device.
        /// </remarks>
        protected Collection<FirmwareUpdate> CheckFirmwareUpdateSD80x(String directoryName, SearchOption searchOption, Boolean useDirectoryVersion)
        {
            Collection<FirmwareUpdate> fws = new Collection<FirmwareUpdate>();

            //// collect all possible firwmare versions in folder
            Collection<FirmwareUpdate> fus = CollectFirmwareUpdate(directoryName, searchOption);

            //// filter every boot-loader/application/script-package version in list with the highest ones to avoid not neccessary update steps
            FirmwareUpdate fu_boot = FilterFirmwareUpdateBll4(fus, "b70", useDirectoryVersion);
            FirmwareUpdate fu_appl = FilterFirmwareUpdateBll4(fus, "o70", useDirectoryVersion);
            FirmwareUpdate fu_package = FilterFirmwareUpdateBll4(fus, _theDevice.ScriptPackageVersionInfo, useDirectoryVersion);

            ApplicationVersionInfo avi = _theDevice.ApplicationVersionInfo;
            ScriptPackageVersionInfo spvi = _theDevice.ScriptPackageVersionInfo;

            fws = this._theDevice.Bll4Device.FilterFirmwareUpdatesSd80x(avi, spvi, fu_boot, fu_appl, fu_package, fus);

            return fws;
        }

        private FirmwareUpdate FilterFirmwareUpdateBll4(Collection<FirmwareUpdate> fus, String fileExtension, Boolean useDirectoryVersion)
        {
            FirmwareUpdate ret = null;
            FirmwareUpdate near_ret = null;
            foreach (FirmwareUpdate up in fus)
            {
                // only handle specific file extension
                if (up.FileNameOnly.EndsWith(fileExtension, StringComparison.OrdinalIgnoreCase))
                {
                    // In normal mode only files newer than the installed version are candidates,
                    // and the highest of them wins. Ties keep the first file found, because the
                    // comparison is strict.
                    if (!useDirectoryVersion && up.FileVersion > up.InstalledFirmwareVersion)
                    {
                        if (near_ret == null)
                        {
                            near_ret = up;
                        }
                        else if (up.FileVersion > near_ret.FileVersion)
                        {
                            near_ret = up;
                        }
                    }
                    else if (useDirectoryVersion)
                    {
                        if (near_ret == null)
                        {
                            near_ret = up;
                        }
                        else
                        {
                            if (up.FileVersion > near_ret.FileVersion)
                            {
                                near_ret = up;
                            }
                        }
                    }
                }
            }

            // NOTE: BUGFIX - BugID TorvoZoCLDevice.5295 - we have to ensure that next firmware update is not equal to installed version
            if (near_ret != null && near_ret.FileVersion != near_ret.InstalledFirmwareVersion)
            {
                ret = near_ret;
            }

            return ret;
        }

        private FirmwareUpdate FilterFirmwareUpdateBll4(Collection<FirmwareUpdate> fus, ScriptPackageVersionInfo srcriptVersionInfo, Boolean useDirectoryVersion)
        {
            FirmwareUpdate ret = null;
            // If the device reports no script-package info, no script update is selected, even if
            // collection found script files.
            if (srcriptVersionInfo != null)
            {
                ret = FilterFirmwareUpdateBll4(fus, srcriptVersionInfo.PackagePrefix, "p70", useDirectoryVersion);
            }
            return ret;
        }

        /// <summary>
        /// This works like the extension-only filter, but the file name must also start with the
        /// package prefix the device reports. Updates for other script packages are therefore never
        /// picked.
        /// </summary>
        private FirmwareUpdate FilterFirmwareUpdateBll4(Collection<FirmwareUpdate> fus, String filePrefix, String fileExtension, Boolean useDirectoryVersion)
        {
            FirmwareUpdate ret = null;
            FirmwareUpdate near_ret = null;
            foreach (FirmwareUpdate up in fus)
            {
                // only handle specific file prefix and file extension
                if (up.FileNameOnly.StartsWith(filePrefix, StringComparison.OrdinalIgnoreCase) && up.FileNameOnly.EndsWith(fileExtension, StringComparison.OrdinalIgnoreCase))
                {
                    if (!useDirectoryVersion && up.FileVersion > up.InstalledFirmwareVersion)
                    {
                        if (near_ret == null)
                        {
                            near_ret = up;
                        }
                        else if (up.FileVersion > near_ret.FileVersion)
                        {
                            near_ret = up;
                        }
                    }
                    else if (useDirectoryVersion)
                    {
                        if (near_ret == null)
                        {
                            near_ret = up;
                        }
                        else
                        {
                            if (up.FileVersion > near_ret.FileVersion)
                            {
                                near_ret = up;
                            }
                        }
                    }
                }
            }

            // NOTE: BUGFIX - BugID TorvoZoCLDevice.5295 - we have to ensure that next firmware update is not equal to installed version
            if (near_ret != null && near_ret.FileVersion != near_ret.InstalledFirmwareVersion)
            {
                ret = near_ret;
            }

            return ret;
        }

        #endregion

        #endregion
    }
}
