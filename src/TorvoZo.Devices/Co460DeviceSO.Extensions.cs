#define CODE_ANALYSIS

#region Using Directives
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using TorvoZo.Common;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;
using TorvoZo.DataCarriers;
using TorvoZo.Common.Identifications;
using System.Diagnostics.CodeAnalysis;
#endregion

namespace TorvoZo.Devices
{
    /// <summary>Device object to communicate with a Co460, Co461 or Co469 device.</summary>
    /// <strong>HINT</strong>: Use the class <strong>Co460Device.Category</strong> to find Co460 objects, to connect to a Co460 and to instantiate a Co460Device object or a SOFA-Object for a Co460Device.<br />
    public partial class Co460DeviceSO : DeviceSO,
        ICo460Extension, ITicketPrinter, ITicketEraser, ITicketPositioner, ITicketProducer, ITicketPrinterDevice, IDataCarrierReader, IDataCarrierWriter,
        ITicketPrinter2, ITicketProducer2, ITicketTransporter, ITicketDetector, ICleanable, IUpdatable, IDrawer, IBll4PermissionTableManipulator,
        IRFIDReader, IBll4Configurator
    {
        #region Events
        /// <summary>
        /// Event: fires after ticket has been removed from drawer
        /// </summary>
        public event EventHandler<TicketRemovedEventArgs> TicketRemoved
        {
            add { _ticketRemoved += value; }
            remove { _ticketRemoved -= value; }
        }

        /// <summary>
        /// Method is called to fire a Removed event. The protected method makes it possible
        /// for derived classes to subclass and overwrite the event method.
        /// </summary>
        /// <param name="args">Arguments of the Removed event</param>
        protected virtual void OnTicketRemoved(TicketRemovedEventArgs args)
        {
            EventsHelper.FireAsync<TicketRemovedEventArgs>(_ticketRemoved, this, args);
        }

        /// <summary>
        /// Event: fires after ticket has been inserted into drawer
        /// </summary>
        public event EventHandler<TicketInsertedEventArgs> TicketInserted
        {
            add { _ticketInserted += value; }
            remove { _ticketInserted -= value; }
        }

        /// <summary>
        /// Method is called to fire an Inserted event. The protected method makes it possible
        /// for derived classes to subclass and overwrite the event method.
        /// </summary>
        /// <param name="args">Arguments of the Inserted event</param>
        protected virtual void OnTicketInserted(TicketInsertedEventArgs args)
        {
            EventsHelper.FireAsync<TicketInsertedEventArgs>(_ticketInserted, this, args);
        }

        #endregion

        #region ICleanable implementation
        /// <summary>Updates device specific information like version information, capabilities, equipment, etc.
        /// as well as the configuration in the scope of the <see cref="IUpdatable"/> interface.</summary>
        public void Reconfigure()
        {
            // The cache clear, the equipment rescan and the version refresh all run under the
            // device's synchronizer. Other users of that lock therefore never see a cleared cache
            // paired with stale equipment data.
            lock (_theDevice.Synchronizer)
            {
                // The cache is cleared first, so capability reads after this method are rebuilt
                // from the rescanned utilisation.
                ClearCapabilitiesCache();
                _theDevice.RescanUtilisation();
                _theDevice.RefreshVersionInformation();
            }
        }
        #endregion

        #region IDrawer Members
        /// <summary>
        /// Opens the ticket shutter.
        /// </summary>
        /// Note: The .NET-Interface method name is incorrect,
        /// but we must be backwards compatible to the older versions of CO460.
        /// Therefore write the new code inside non-interface methods!!!!
        /// (Any other method calling device object methods must also call corresponding methods of the device object.)
        public void OpenShutter()
        {
            // Delegates to the device's CloseShutter. This crossing between interface name and
            // device call is kept on purpose for compatibility with older CO460 behaviour, so do
            // not "align" the names.
            _theDevice.CloseShutter();
        }

        /// <summary>
        /// Closes the ticket shutter.
        /// </summary>
        /// Note: The .NET-Interface method name is incorrect,
        /// but we must be backwards compatible to the older versions of CO460.
        /// Therefore write the new code inside non-interface methods!!!!
        /// (Any other method calling device object methods must also call corresponding methods of the device object.)
        public void CloseShutter()
        {
            // Delegates to the device's OpenShutter. This is the mirror of the crossing in
            // OpenShutter above.
            _theDevice.OpenShutter();
        }
        #endregion

        /// <summary>
        /// Method performing the erase ticket action of a device, only if there is
        /// no production order active.
        /// </summary>
        /// <param name="eject">true - the magnetic ticket must be ejected</param>
        public void EraseMagneticTicket(bool eject)
        {
            // Erasing is refused while a production order is active, because it would send its own
            // start and write commands into that production's ticket path.
            if (InProductionMode())
            {
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }

            // Without eject the ticket stays inside the device. Only with eject does it go to the
            // eject position from the active configuration.
            TicketPosition ejectPosition = TicketPosition.Internal;
            if (eject)
            {
                ejectPosition = MyActiveConfig.EjectPosition;
            }
            // The sequence must stay start, then erase all tracks, then write card. The erase is
            // carried out by the final write-card command on the magnetic ISO/bank position.
            SendStartCommand(ejectPosition, DataCarrierReadWritePosition.MagnetReader);
            _theDevice.EraseAllMagnetTracks();
            SendWriteCard(DataCarrierReadWritePosition.MagnetReader);
        }

        /// <summary>
        /// Asks if the device is equipped with the specified hardware element.
        /// </summary>
        /// <param name="hardware">must be one of the values of <see cref="Co460.UtilisationBits"/></param>
        /// <returns>true - the hardware element is present in the device.</returns>
        public bool IsEquippedWith(Co460.UtilisationBits hardware)
        {
            bool hardwarePresent = false;
            Co460.Utilisation utilisation = _theDevice.GetUtilisation();
            // If more than one bit is passed, the result is true when any of them is present, not
            // all of them. For example, asking for A|B on a device with only A returns true.
            hardwarePresent = ((utilisation.Bits & hardware) != 0);
            return hardwarePresent;
        }

        /// <summary>
        /// Retrieves the .NET Co460 utilisation structure of the attached device.
        /// </summary>
        public Co460.Utilisation RetrieveDeviceEquipment()
        {
            return _theDevice.GetUtilisation();
        }

        /// <summary>Get information about device utilisation.</summary>
        /// <returns> an <see cref="Co460.Utilisation"/>structure containing device utilisation information.</returns>
        public Co460.Utilisation GetDeviceEquipment()
        {
            return _theDevice.GetUtilisation();
        }

        /// <summary>
        /// Retrieves data of card positions.
        /// </summary>
        /// <returns>the number and position info of the card data.</returns>
        /// <remarks>
        /// The type <see cref="Co460.CardPositions"/> is more or less identical with the struct <see cref="PhysicalCardDataCollection"/>.
        /// </remarks>
        public Co460.CardPositions RetrieveCardPositions()
        {
            return _theDevice.GetCardPositions();
        }

        #region ITicketEraser Members
        /// <summary>
        /// Discard facility for error stream.
        /// Discards the ticket at default discard position retract (feeder-reader-bezel),
        /// if retraction is possible - otherwise discards at front tray (9-hole-drawer-bezel).
        /// </summary>
        /// <remarks>This method is intended to be a countermeasure for N507: Co460: DiscardTicket(...) semantic is not consistent!</remarks>.
        public void DiscardTicket()
        {
            // Retract is preferred whenever the capabilities list it as an eject position.
            // Otherwise the front tray is always used.
            TicketPosition position = TicketPosition.FrontTray;
            if (this.Capabilities.TicketEjectPositions.Contains(TicketPosition.Retract))
            {
                position = TicketPosition.Retract;
            }
            Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(position);
            // MainTicketPathOnly clears only the main ticket path. The DiscardAllTickets variants
            // use AllTickets instead.
            _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.MainTicketPathOnly);
        }

        /// <summary>
        /// Discard facility for error stream.
        /// Discards the ticket at default discard position retract (feeder-reader-bezel),
        /// if retraction is possible - otherwise discards at front tray (9-hole-drawer-bezel).
        /// </summary>
        /// <param name="suppressExc">If discarding goes wrong, then this CO460 exception is suppressed.</param>.
        /// <remarks>This method is intended to be a countermeasure for N507: Co460: DiscardTicket(...) semantic is not consistent!</remarks>.
        public void DiscardTicket(bool suppressExc)
        {
            // Only DeviceException is suppressed. Argument errors or any other exception type
            // always propagate, whatever suppressExc says.
            try
            {
                TicketPosition position = TicketPosition.FrontTray;
                if (this.Capabilities.TicketEjectPositions.Contains(TicketPosition.Retract))
                {
                    position = TicketPosition.Retract;
                }
                Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(position);
                _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.MainTicketPathOnly);
            }
            catch (DeviceException)
            {
                if (!suppressExc)
                {
                    throw;
                }
            }
        }
        #endregion

        #region ITicketDiscarder Members

        /// <summary>
        /// Discards the ticket at given position.
        /// </summary>
        /// <param name="destination">cannot be null</param>
        /// <exception cref="DeviceException">if communication was interrupted</exception>
        public void DiscardTicket(TicketPosition destination)
        {
            // The destination is mapped to a Co460 transport position first. Any failure in that
            // mapping surfaces before the device is touched.
            Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(destination);
            _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.MainTicketPathOnly);
        }

        /// <summary>
        /// Discards the ticket at given position.
        /// </summary>
        /// <param name="destination">cannot be null</param>
        /// <param name="suppressExc"> true if exception should be suppressed, otherwise false</param>
        /// <exception cref="DeviceException">if communication was interrupted</exception>
        public void DiscardTicket(TicketPosition destination, bool suppressExc)
        {
            // The position mapping is inside the try block, so a DeviceException from the mapping
            // is suppressed as well when suppressExc is true.
            try
            {
                Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(destination);
                _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.MainTicketPathOnly);
            }
            catch (DeviceException)
            {
                if (!suppressExc)
                {
                    throw;
                }
            }
        }
        #endregion

        #region ITicketRetractor Members
        /// <summary>
        /// Discards all tickets to the default return position - like <see cref="DiscardTicket()"/> .
        /// </summary>
        public void DiscardAllTickets()
        {
            // This uses the same Retract-or-FrontTray choice as DiscardTicket(), but with
            // AllTickets, which clears more than the main path.
            TicketPosition position = TicketPosition.FrontTray;
            if (this.Capabilities.TicketEjectPositions.Contains(TicketPosition.Retract))
            {
                position = TicketPosition.Retract;
            }
            Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(position);
            _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.AllTickets);
        }

        /// <summary>
        /// Discards all tickets to the default return position - like <see cref="DiscardTicket(bool)"/>.
        /// </summary>
        /// <param name="suppressExc">true if exception should be suppressed, otherwise false</param>
        public void DiscardAllTickets(bool suppressExc)
        {
            // Only DeviceException is subject to suppressExc. Any other exception is always
            // rethrown.
            try
            {
                TicketPosition position = TicketPosition.FrontTray;
                if (this.Capabilities.TicketEjectPositions.Contains(TicketPosition.Retract))
                {
                    position = TicketPosition.Retract;
                }
                Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(position);
                _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.AllTickets);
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
        /// Discards all tickets to the given destination.
        /// </summary>
        /// <param name="destination">cannot be null</param>
        /// <exception cref="DeviceException">if communication was interrupted</exception>
        public void DiscardAllTickets(TicketPosition destination)
        {
            Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(destination);
            _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.AllTickets);
        }

        /// <summary>
        /// Discards all tickets to the given destination.
        /// </summary>
        /// <param name="destination">cannot be null</param>
        /// <param name="suppressExc">true to suppress exceptions, otherwise false</param>
        /// <exception cref="DeviceException">if communication was interrupted</exception>
        public void DiscardAllTickets(TicketPosition destination, bool suppressExc)
        {
            // Both the position mapping and the clean-out sit inside the try block, so a
            // DeviceException from either one is suppressed when requested.
            try
            {
                Co460.TransportPosition co460TargetPosition = GetCo460TargetPosition(destination);
                _theDevice.CleanOut(co460TargetPosition, Co460.CleanOutOptions.AllTickets);
            }
            catch (DeviceException)
            {
                if (!suppressExc)
                {
                    throw;
                }
            }
        }
        #endregion

        #region ICo460Extension members
        /// <summary>
        /// Calls 01 A7 for the passed boolean value.
        /// </summary>
        /// <param name="onOff">if true => switch light on, onOff = false => switch off.</param>
        public void SwitchBarcodeScannerIRLed(bool onOff)
        {
            _theDevice.SwitchBarcodeScannerIRLed(onOff);
        }

        /// <summary>
        /// This function sets the light intensity of all scanner LEDs (infrared and visible) mounted in a CO460 device.
        /// </summary>
        /// <param name="ledPosition">LED position: LED 1, LED 2 or LED 1,2</param>
        /// <param name="visibleIntensity">light intensity for the visible LEDs: 0 - 255</param>
        /// <param name="infraredIntensity">light intensity for the infrared LEDs: 0 - 255</param>
        public void SetScannerLedLightIntensity(Co460.ScannerLedPosition ledPosition, int visibleIntensity, int infraredIntensity)
        {
            _theDevice.SetScannerLedLightIntensity(ledPosition, visibleIntensity, infraredIntensity);
        }

        /// <summary>
        /// This function moves the ticket, which must be located in the ticket path inside the device.
        /// <strong>Hint:</strong> If possible, use <see cref="MoveTicket(float,float)"/>, as of now, there are some
        /// restrictions concerning crash prevention of the ticket. If this method is called and only one manual print head exists and
        /// the direction is negative, the crash prevention is done. If the negative distance is beyond the manual head back position, a
        /// DeviceException() this Error: "HLTC 57 (NEGATIVE_DISTANCE_NOT_ALLOWED) Reverse move; stay behind threshold" is thrown.
        /// </summary>
        /// <param name="velocity">ticket velocity in mm / sec</param>
        /// <param name="distance">distance to move;
        /// if distance is positive, the ticket moves toward the card drawer. If distance is negative, the ticket moves away from the drawer(i.e., toward the feeder tray).
        /// If distance = 0, the ticket remains at its current position.
        /// </param>
        public void MoveTicket(float velocity, float distance)
        {
            _theDevice.MoveTicket(velocity, distance);
        }

        /// <summary>
        /// Retrieves parameters that control magnetic data sampling.
        /// </summary>
        /// <returns>MagneticDataSettings. Structure with magnetic track parameters as they are.</returns>
        public Co460.MagneticDataSettings GetMagneticDataSettings()
        {
            return _theDevice.GetMagneticDataSettings();
        }

        /// <summary>
        /// Retrieves magnetic raw data from a CO460 device.
        /// <strong>Requirement:</strong> The raw data must have been retrieved before through
        /// calling the <see cref="GetMagneticDataSettings"/> method which fills the settings struct
        /// where sample size and bit per sample are saved.
        /// Calling <see cref="GetMagneticDataSettings"/> was necessary to get an idea about how many samples there
        /// are to retrieve from the device.
        /// <see cref="GetMagneticDataSettings"/>
        /// </summary>
        /// <param name="offset">offset in bytes from the start of the samples.</param>
        /// <param name="size">number of (byte-) samples to retrieve.</param>
        /// <returns> magnetic sample data structure</returns>
        /// <see cref="MagneticDataSample"/>
        /// <seealso cref="GetMagneticDataSettings"/>.
        public Co460.MagneticDataSample GetMagneticDataSample(int offset, int size)
        {
            return _theDevice.GetMagneticDataSample(offset, size);
        }

        /// <summary>
        /// Retrieves the raw sample data and raw settings causing them and completes the information with decoded settings (speed, acceleration and available tracks).
        /// </summary>
        /// <returns>a flat structure of type <see cref="MagneticTrackInfo"/>,
        /// containing settings and sample information, where you don't need another <see cref="MagneticDataSample"/>-object
        /// to access sample information.
        /// </returns>
        public MagneticTrackInfo RetrieveMagneticTrackInfo()
        {
            MagneticTrackInfo trackInfo = new MagneticTrackInfo();
            TorvoZo.Devices.Co460.MagneticDataSettings settings = _theDevice.GetMagneticDataSettings();
            trackInfo.SamplesSize = settings.Samples;
            trackInfo.TimeFilter = settings.TimeFilter;
            trackInfo.Noise = settings.Noise;
            trackInfo.SignalFilter = settings.SignalFilter;
            trackInfo.ADTrigger = settings.ADTrigger;
            trackInfo.Speed = settings.Speed;
            trackInfo.Acceleration = settings.Acceleration;
            trackInfo.Tracks = settings.Tracks;
            trackInfo.Track05 = settings.Track05;
            trackInfo.Track16 = settings.Track16;
            trackInfo.Track27 = settings.Track27;
            trackInfo.Track38 = settings.Track38;
            trackInfo.Track49 = settings.Track49;
            // The array is sized from the settings' sample count. Every chunk below is copied into
            // it at its own offset, so the chunks must not exceed that count.
            trackInfo.SamplesArray = new byte[trackInfo.SamplesSize];

            int sampleByteExchangeSize = 128;
            int k = 0;
            // The loop runs from 0 through SamplesSize / 128 inclusive, which covers a partial
            // last chunk. For example, 300 samples give chunks at offsets 0, 128 and 256 with
            // sizes 128, 128 and 44. With 256 samples the third pass has size 0 and is skipped by
            // the curSize check below. With 0 samples, nothing is fetched and the array stays
            // empty.
            for (k = 0; k <= (trackInfo.SamplesSize / sampleByteExchangeSize); k++)
            {
                int curOffset = k * sampleByteExchangeSize;
                int curSize = sampleByteExchangeSize;
                // The last chunk is trimmed to the bytes that remain, so Array.Copy never writes
                // past the end of SamplesArray.
                if (trackInfo.SamplesSize - curOffset < sampleByteExchangeSize)
                    curSize = trackInfo.SamplesSize - curOffset;
                if (curSize > 0)
                {
                    Trace.Write("Co460DeviceSO.RetrieveMagneticTrackInfoExt() - getting data chunk " + (k + 1).ToString() + " / " + curOffset.ToString() + " / " + curSize.ToString(), TraceLevel.Debug, "Co460", "CDL");
                    Co460.MagneticDataSample sample = _theDevice.GetMagneticDataSample(curOffset, curSize);
                    Array.Copy(sample.SampleBytes, 0, trackInfo.SamplesArray, curOffset, curSize);
                }
            }
            return trackInfo;
        }

        /// <summary>Sets the content of the barcode stripe and the magnetic stripe of ticket or card.</summary>
        /// <param name="dataCarrier">cannot be null</param>
        /// <param name="writeParams">cannot be null</param>
        /// <exception cref="ArgumentNullException">some arguments were null</exception>
        /// <exception cref="DeviceException">if device error occurred executing that method</exception>
        public void WriteMagneticStripeData(DataCarrier dataCarrier, DataCarrierWriteParams writeParams)
        {
            if (dataCarrier == null)
            {
                throw new ArgumentNullException("dataCarrier");
            }
            if (writeParams == null)
            {
                throw new ArgumentNullException("writeParams");
            }
            // The null checks come before the production check, so invalid arguments are reported
            // even while a production is running.
            if (InProductionMode())
            {
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }
            TicketPosition ejectPosition = TicketPosition.Internal;
            if (writeParams.Eject)
            {
                ejectPosition = MyActiveConfig.EjectPosition;
            }
            // Verification starts from the configured flags. Only the Magnetic bit is overridden,
            // and only when writeParams.Verify has a value. All other verify bits stay as
            // configured.
            VerifyFlags verification = MyActiveConfig.Verify;
            if (writeParams.Verify != null)
            {
                if (writeParams.Verify.Value)
                {
                    verification |= VerifyFlags.Magnetic;
                }
                else
                {
                    verification &= ~(VerifyFlags.Magnetic);
                }
            }
            // Without an explicit option the write uses Standard. The same option is passed to
            // both the start command and the write command below, so they always agree.
            MagneticOption magneticOption = MagneticOption.Standard;
            if (writeParams.MagneticWriteOption != null)
            {
                magneticOption = writeParams.MagneticWriteOption.Value;
            }
            List<Co460MagneticTrack> tracks = new List<Co460MagneticTrack>();
            IList<MagnetLayer> magnetLayers = dataCarrier.RetrieveLayers<MagnetLayer>();
            foreach (MagnetLayer layer in magnetLayers)
            {
                // Only layers marked Write or WriteMandatory become tracks. If no layer qualifies,
                // an empty track list is still sent, followed by the write command.
                if (layer.LayerAction == LayerAction.Create || layer.LayerAction == LayerAction.Update)
                {
                    Co460MagneticTrack track = new Co460MagneticTrack();
                    // Track number and bit density are narrowed to byte. The recording type is
                    // always left as Unknown here.
                    track.TrackNumber = (byte)layer.TrackNumber;
                    track.TrackData = layer.GetData();
                    track.BitDensity = (byte)layer.BitDensity;
                    track.RecordingType = Co460.RecordingType.Unknown;

                    tracks.Add(track);
                }
            }
            // The order must stay start, then set stripe data, then write card. The data is
            // buffered between the two commands and written by the final one.
            SendStartCommand(ejectPosition, DataCarrierReadWritePosition.MagnetReader, magneticOption);
            _theDevice.SetMagneticStripeData(tracks);
            SendWriteCard(DataCarrierReadWritePosition.MagnetReader, verification, magneticOption);
        }

        #endregion

        #region ICo460Extension2 members

        /// <summary>
        /// Enables extended commands with the given activation key.
        /// </summary>
        /// <param name="activationKey">the activation key</param>
        public void EnableExtendedCommands(string activationKey)
        {
            _theDevice.EnableExtendedCommands(activationKey);
        }

        /// <summary>
        /// Switches the ticket infrared LED.
        /// <strong>Hint:</strong> The ticket LED can be switched on, if at least one infrared LED or one HeadOut module exists.
        /// </summary>
        /// <param name="newVal">true switches the LED on, false switches it off</param>
        public void SwitchInfraredLed(bool newVal)
        {
            _theDevice.SwitchInfraredLed(newVal);
        }

        /// <summary>
        /// Sets fresh air level (temperature levels in Celsius at which the LED lamp should turn the fresh air on and off).
        /// </summary>
        /// <param name="freshAirOffTemp">temperature treshold in degrees Celsius at which the fresh air shall turn off.</param>
        /// <param name="freshAirOnTemp">temperature treshold in degrees Celsius at which the fresh air shall turn on.</param>
        public void SetFreshAirLevel(int freshAirOffTemp, int freshAirOnTemp)
        {
            // Each value is cast to byte first, and then out-of-range inputs replace that cast
            // result. For example, -5 becomes 0x00 and 300 becomes 0xFF, while 25 stays 25.
            byte offTemp = (byte)freshAirOffTemp;
            if (freshAirOffTemp < 0)
            {
                offTemp = 0x00;
            }
            if (freshAirOffTemp > 255)
            {
                offTemp = 0xFF;
            }

            byte onTemp = (byte)freshAirOnTemp;
            if (freshAirOnTemp < 0)
            {
                onTemp = 0x00;
            }
            if (freshAirOnTemp > 255)
            {
                onTemp = 0xFF;
            }
            // The order here is off temperature first, then on temperature. SetHeatingLevel takes
            // its pair the other way round.
            _theDevice.SetFreshAirLevel(offTemp, onTemp);

            //switch off freshair fan before enabling automatic mode because there is no status after switching to automatic
            _theDevice.SwitchHeating(Co460.HeatingOption.FreshAirFan, false);                   //Switches Fan on/off 
            // Automatic mode must be set after the thresholds and after the fan is switched off,
            // so the controlled mode starts from a known fan state.
            _theDevice.SwitchHeating(Co460.HeatingOption.FreshAirAutomatic, true);              //Sets Fan level to controlled mode.

        }

        /// <summary>
        /// Sets heating level characteristic for pilz-cabinet.
        /// </summary>
        /// <param name="heatingOnTemp">temperature treshold in degrees Celsius at which the cabinet heating shall switch on.</param>
        /// <param name="heatingOffTemp">temperature treshold in degrees Celsius at which the cabinet heating shall switch off.</param>
        public void SetHeatingLevel(int heatingOnTemp, int heatingOffTemp)
        {
            // Clamped the same way as the fresh-air levels: below 0 gives 0x00, above 255 gives
            // 0xFF, and values in between pass through.
            byte onTemp = (byte)heatingOnTemp;
            if (heatingOnTemp < 0)
            {
                onTemp = 0x00;
            }
            if (heatingOnTemp > 255)
            {
                onTemp = 0xFF;
            }

            byte offTemp = (byte)heatingOffTemp;
            if (heatingOffTemp < 0)
            {
                offTemp = 0x00;
            }
            if (heatingOffTemp > 255)
            {
                offTemp = 0xFF;
            }
            // The order here is on temperature first, then off temperature, which is the reverse
            // of SetFreshAirLevel.
            _theDevice.SetHeatingLevel(onTemp, offTemp);

            //switch heating off before enabling automatic because there is no status on the device for automatic
            _theDevice.SwitchHeating(Co460.HeatingOption.Heating, false);		//Switches on/off
            // Automatic heating is enabled only after the thresholds are written and heating has
            // been forced off.
            _theDevice.SwitchHeating(Co460.HeatingOption.HeatingAutomatic, true);			//Sets heating level to a defined value

        }

        /// <summary>
        /// Gets ON/OFF state of heating and the cabinet temperature.
        /// </summary>
        /// <returns>HeatingStatus.Contains temperature and ON/OFF state of heating option</returns>
        public Co460.HeatingStatus GetHeatingStatus()
        {
            return _theDevice.GetHeatingStatus();
        }

        /// <summary>
        /// Sets the light intensities of the subsystems out of the Co460 subsystem LED group.
        /// For all other LED types please use the <see cref="SetScannerLedLightIntensity(Co460.ScannerLedPosition, int, int)">SetScannerLedLightIntensity</see> operation directly.
        /// This operation changes the light intensities of the LEDs configured in 7/58_Config_Addr_of_Clusters.
        /// With the DIP switches set to open configuration (all DIP switches open) this operation does nothing.
        /// </summary>
        /// <param name="barcodeReader">Specifies the subsystem which will be connected to the LED group.Please consult the CO460 subsycsten User Manual (chapter DIP switches) for possible values.</param>
        /// <param name="visibleIntensity">light intensity for the visible LEDs: 0 - 255</param>
        /// <param name="infraredIntensity">light intensity for the infrared LEDs: 0 - 255</param>
        public void SetLedIntensity(Co460.UtilisationBits barcodeReader, int visibleIntensity, int infraredIntensity)
        {
            _theDevice.SetLedIntensity(barcodeReader, visibleIntensity, infraredIntensity);
        }

        /// <summary>
        /// This function steps the ticket path forward.
        /// This function might be used for sync / error handling if a step is hanging out for some reason.
        /// </summary>
        /// <param name="movementStep">option how to move</param>
        public void MoveTicketForward(Co460.TicketMovementStep movementStep)
        {
            _theDevice.MoveTicketForward(movementStep);
        }

        /// <summary>
        /// This function steps the ticket path backward.
        /// This function might be used for sync / error handling if a step is hanging out for some reason.
        /// </summary>
        /// <param name="movementStep">option how to move</param>
        public void MoveTicketBackward(Co460.TicketMovementStep movementStep)
        {
            _theDevice.MoveTicketBackward(movementStep);
        }

        /// <summary>
        /// This function moves the ticket, which must be located in the ticket path inside the device.
        /// </summary>
        /// <param name="velocity">ticket velocity in mm / sec</param>
        /// <param name="distance">distance to move;
        /// if distance is positive, the ticket moves toward the card drawer. If distance is negative, the ticket moves away from the drawer(i.e., toward the feeder tray).
        /// If distance = 0, the ticket remains at its current position.
        /// </param>
        public void MoveTicketExt(float velocity, float distance)
        {
            _theDevice.MoveTicketExt(velocity, distance);
        }

        /// <summary>
        /// Retrieves parameters that control magnetic data sampling.
        /// </summary>
        /// <returns>MagneticDataSettings. Structure with magnetic track parameters as they are.</returns>
        public Co460.MagneticDataSettings GetMagneticDataSettingsExt()
        {
            return _theDevice.GetMagneticDataSettingsExt();
        }

        /// <summary>
        /// Retrieves magnetic raw data from a CO460 device.
        /// <strong>Requirement:</strong> The raw data must have been retrieved before through
        /// calling the <see cref="GetMagneticDataSettingsExt"/> method which fills the settings struct
        /// where sample size and bit per sample are saved.
        /// Calling <see cref="GetMagneticDataSettingsExt"/> was necessary to get an idea about how many samples there
        /// are to retrieve from the device.
        /// <see cref="GetMagneticDataSettingsExt"/>
        /// </summary>
        /// <param name="offset">offset in bytes from the start of the samples.</param>
        /// <param name="size">number of (byte-) samples to retrieve.</param>
        /// <returns> magnetic sample data structure</returns>
        /// <see cref="MagneticDataSample"/>
        /// <seealso cref="GetMagneticDataSettings"/>.
        public Co460.MagneticDataSample GetMagneticDataSampleExt(int offset, int size)
        {
            return _theDevice.GetMagneticDataSampleExt(offset, size);
        }

        /// <summary>
        /// Retrieves the raw sample data and raw settings causing them and completes the information with decoded settings (speed, acceleration and available tracks).
        /// </summary>
        /// <returns>a flat structure of type <see cref="MagneticTrackInfo"/>,
        /// containing settings and sample information, where you don't need another <see cref="MagneticDataSample"/>-object
        /// to access sample information.
        /// </returns>
        public MagneticTrackInfo RetrieveMagneticTrackInfoExt()
        {
            MagneticTrackInfo trackInfo = new MagneticTrackInfo();
            TorvoZo.Devices.Co460.MagneticDataSettings settings = _theDevice.GetMagneticDataSettingsExt();
            trackInfo.SamplesSize = settings.Samples;
            trackInfo.TimeFilter = settings.TimeFilter;
            trackInfo.Noise = settings.Noise;
            trackInfo.SignalFilter = settings.SignalFilter;
            trackInfo.ADTrigger = settings.ADTrigger;
            trackInfo.Speed = settings.Speed;
            trackInfo.Acceleration = settings.Acceleration;
            trackInfo.Tracks = settings.Tracks;
            trackInfo.Track05 = settings.Track05;
            trackInfo.Track16 = settings.Track16;
            trackInfo.Track27 = settings.Track27;
            trackInfo.Track38 = settings.Track38;
            trackInfo.Track49 = settings.Track49;
            // The buffer size comes from the Ext settings, so the sample reads below must also use
            // the Ext commands to stay consistent.
            trackInfo.SamplesArray = new byte[trackInfo.SamplesSize];

            int sampleByteExchangeSize = 128;
            int k = 0;
            // Same chunking as the non-Ext variant: 128-byte requests, with a trimmed tail and an
            // empty tail skipped. For example, 300 samples are fetched as 128 + 128 + 44.
            for (k = 0; k <= (trackInfo.SamplesSize / sampleByteExchangeSize); k++)
            {
                int curOffset = k * sampleByteExchangeSize;
                int curSize = sampleByteExchangeSize;
                if (trackInfo.SamplesSize - curOffset < sampleByteExchangeSize)
                    curSize = trackInfo.SamplesSize - curOffset;
                if (curSize > 0)
                {
                    Trace.Write("Co460DeviceSO.RetrieveMagneticTrackInfoExt() - getting data chunk " + (k + 1).ToString() + " / " + curOffset.ToString() + " / " + curSize.ToString(), TraceLevel.Debug, "Co460", "CDL");
                    Co460.MagneticDataSample sample = _theDevice.GetMagneticDataSampleExt(curOffset, curSize);
                    Array.Copy(sample.SampleBytes, 0, trackInfo.SamplesArray, curOffset, curSize);
                }
            }
            return trackInfo;
        }
        #endregion

        #region IBll4PermissionTableManipulator Members

        /// <summary>
        /// Clears the BLL4 unit permission table, i.e. the device. This method can be useful
        /// before calling the <see cref="IBll4PermissionTableManipulator.SetPermissionTable(Bll4PermissionTable)"/>
        /// method, especially if some legacy (release 7) device configuration is still effective.
        /// </summary>
        /// <exception cref="DeviceException">If whatever device error has occurred. Most probably
        /// the Device Error<strong>No BLL4 unit detected</strong> or <strong>BLL4 layer error</strong></exception>
        public void ClearPermissionTable()
        {
            _theDevice.Bll4Device.ClearPermissionTable();
        }

        /// <summary>
        /// Sets a BLL4 permission table, i.e. to the BLL4 device.
        /// If the device currently (before calling this method)
        /// contains a permission table, then it is deleted before it is replaced by the new one.
        /// </summary>
        /// <param name="table">the permission table</param>
        /// <exception cref="ArgumentNullException">If the passed <c>table</c> is <c>null</c>.</exception>
        /// <exception cref="ArgumentException">If the table size is too big, i.e. the table contains to may entries.</exception>
        public void SetPermissionTable(Bll4PermissionTable table)
        {
            // The device table is cleared first. If the following set fails, the device is left
            // with an empty table rather than the old one.
            _theDevice.Bll4Device.ClearPermissionTable();
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        /// <summary>
        /// Applies the passed permission table to the BLL4 device overwriting
        /// an active one. In contrast to method <see cref="SetPermissionTable(Bll4PermissionTable)"/>
        /// the device table is not cleared before the new one ist set. This can be more
        /// path-speed-effective but can lead to errors if legacy configurations which
        /// can are in fact older configs are present.
        /// </summary>
        /// <param name="table">the permission table</param>
        /// <exception cref="ArgumentNullException">If the passed <c>table</c> is <c>null</c>.</exception>
        /// <exception cref="ArgumentException">If the table size is too big, i.e. the table contains to may entries.</exception>
        /// <exception cref="DeviceException">If whatever device error has occurred. Might be the device error
        /// <strong>No BLL4 unit detected</strong> or <strong>Formatting failed!</strong></exception>
        /// <seealso cref="SetPermissionTable(Bll4PermissionTable)"/>
        public void ApplyPermissionTable(Bll4PermissionTable table)
        {
            // There is no clear step, so entries from an older configuration on the device may
            // remain alongside the new ones.
            _theDevice.Bll4Device.SetPermissionTable(table);
        }
        #endregion

        #region IBll4ChipIdAccessor Members

        /// <summary>
        /// Clears a possibly contained ISO standard chip ids configuration.
        /// </summary>
        public void ClearChipIds()
        {
            _theDevice.Bll4Device.ClearChipIds();
        }

        /// <summary>
        /// Sets a BLL4 ISO standard chip ids configuration in the BLL4 device.
        /// If the device currently (before calling this method)
        /// contains a chip ids configuration, then it is deleted before the new configuration is set.
        /// </summary>
        /// <param name="chipIds">the chip ids configuration</param>
        /// <remarks>It makes sense to call <see cref="Bll4SpecifyChipIdsAction"/> before this method is called
        /// if an already existing configuration is to be replaced.</remarks>
        public void SetChipIds(params int[] chipIds)
        {
            _theDevice.Bll4Device.ClearChipIds();
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }

        /// <summary>
        /// Applies the given BLL4 ISO standard chip ids to the BLL4 device overwriting
        /// an active configuration. In contrast to method <see cref="SetChipIds"/>
        /// the device configuration is not cleared before the new one is set. This can be more
        /// path-speed-effective but can lead to errors if legacy configurations which
        /// can are in fact older configs are present.
        /// </summary>
        /// <param name="chipIds">the chip ids configuration</param>
        public void ApplyChipIds(params int[] chipIds)
        {
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }
        #endregion

        #region IBll4ConfigRecordAccessor Members

        /// <summary>
        /// Gets generic BLL5 configuration records from the provider.
        /// </summary>
        /// <returns>array of configuration records or empty array, if permission table is empty</returns>
        /// <exception cref="DeviceException">if device error occurred during ISO command communication</exception>
        public List<Bll4ConfigRecord> GetConfigRecords()
        {
            return Bll4.GetConfigRecordsFromBll4Device(_theDevice.Bll4Device);
        }

        /// <summary>
        /// Sets the specified BLL4 configuration records in the BLL4 device.
        /// Overwrites existing records.
        /// </summary>
        /// <param name="configRecords">the configuration records to be set</param>
        /// <exception cref="DeviceException">if device error occurred during ISO command communication</exception>
        /// <exception cref="ArgumentNullException">if configRecords is null</exception>
        public void SetConfigRecords(List<Bll4ConfigRecord> configRecords)
        {
            Bll4.SetConfigRecordsToBll4Device(_theDevice.Bll4Device, configRecords);
        }

        /// <summary>
        /// Clears config records (not directory) from BLL4 device
        /// </summary>
        /// <exception cref="DeviceException">if device error occurred during ISO command communication</exception>
        public void ClearConfigRecords()
        {
            _theDevice.Bll4Device.ClearConfigRecords();
        }

        #endregion

        #region IDataCarrierAccessor Member

        /// <summary>
        /// Retrieves the ID of the card or ticket, lying in the Co460 device.
        /// </summary>
        /// <returns>the 32 bit ID or natural identification number</returns>
        public UInt32 GetId()
        {
            return _bll4DataCarrierAccess.GetId();
        }

        #endregion

        #region IBll4DataCarrierAccessor Members

        /// <summary>
        /// Sends an ISO command apdu to the chip.
        /// </summary>
        /// <param name="isoCommand">Command Apdu + Unique Id</param>
        /// <returns>Result: Data + Status Bytes</returns>
        /// <exception cref="DeviceException">if the device could not execute the command</exception>
        public Byte[] SendIsoCommand(Byte[] isoCommand)
        {
            return _bll4DataCarrierAccess.SendIsoCommand(isoCommand);
        }

        /// <summary>
        /// Reads the transaction counter for the indicated read unit.
        /// </summary>
        /// <param name="antenna">read unit antenna</param>
        /// <returns>the transaction counter</returns>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
        {
            return _bll4DataCarrierAccess.ReadTransactionCounter(antenna);
        }

        /// <summary>
        /// Reads the card's permanent online id which consists of the angular id and the
        /// optically identifiable serial number. Depending on <paramref name="options"/>
        /// pass the attribute flags and the guest issuer introduction are read, too.
        /// </summary>
        /// <param name="antenna">read unit antenna</param>
        /// <param name="options">flags determining additional retrieval of attributes and guest issuer introduction</param>
        /// <returns>the indicated online id</returns>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options)
        {
            return _bll4DataCarrierAccess.ReadOnlineId(antenna, options);
        }

        /// <summary>
        /// Returns an array of <see cref="PhysicalCardDataCollection"/> containing the read data.
        /// The boolean array indicates for each position if a card is detected.
        /// </summary>
        /// <param name="antenna">read unit antenna</param>
        /// <param name="options">flags determining additional retrieval of attributes and guest issuer introduction</param>
        /// <returns>card data</returns>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options)
        {
            return _bll4DataCarrierAccess.ReadCardData(antenna, options);
        }

        /// <summary>
        /// Returns a tuple containing the read ids and a fixed string array
        /// with the known data. The bool array indicates for each position if a card is detected.
        /// </summary>
        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
        {
            return _bll4DataCarrierAccess.ReadCardData(cardDatas);
        }

        /// <summary>
        /// Reads the indicated free space directory page.
        /// </summary>
        /// <param name="chipId">chip id</param>
        /// <param name="serialNumber">serial number</param>
        /// <param name="readUnit">read unit antenna</param>
        /// <returns>the indicated directory</returns>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(UInt32 chipId, UInt64 serialNumber, Bll4.ReadUnit readUnit)
        {
            return _bll4DataCarrierAccess.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
        }

        /// <summary>
        /// Reads the indicated free space layer.
        /// </summary>
        /// <param name="directory">free space directory</param>
        /// <param name="directoryEntry">free space directory entry</param>
        /// <returns>free space layer read from test card</returns>
        public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
        {
            return _bll4DataCarrierAccess.ReadFreeSpaceLayer(directory, directoryEntry);
        }

        /// <summary>
        /// Writes the indicated new layer in the indicated free space directory
        /// </summary>
        /// <param name="directory">layer directory</param>
        /// <param name="directoryFlags">directory flags</param>
        /// <param name="layerNumber">layer number</param>
        /// <param name="expirationDate">if specified, the expiration date (without time), which can overwrite the permission valid to since there is a program available</param>
        /// <param name="layerData">layer data</param>
        public void WriteLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData)
        {
            _bll4DataCarrierAccess.WriteFreeSpaceLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
        }

        /// <summary>
        /// Creates a new layer in the indicated free space directory.
        /// </summary>
        /// <param name="directory">layer directory</param>
        /// <param name="directoryFlags">directory flags</param>
        /// <param name="expirationDate">if specified, the expiration date (without time), which can overwrite the permission valid to since there is a program available</param>
        /// <param name="layerData">layer data</param>
        /// <returns>number of layer which has been created</returns>
        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData)
        {
            return _bll4DataCarrierAccess.CreateFreeSpaceLayer(directory, directoryFlags, expirationDate, layerData);
        }

        /// <summary>
        /// Deletes the indicated existing layer in the indicated free space directory.
        /// </summary>
        /// <param name="directory">free space directory</param>
        /// <param name="layerNumber">layer number</param>
        public void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber)
        {
            _bll4DataCarrierAccess.DeleteFreeSpaceLayer(directory, layerNumber);
        }

        /// <summary>
        /// Reads the desired TorvoZo directory.
        /// </summary>
        /// <param name="antenna">read antenna</param>
        /// <returns>the indicated TorvoZo directory</returns>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
        {
            return _bll4DataCarrierAccess.ReadDirectory(antenna);
        }

        /// <summary>
        /// Reads the indicated TorvoZo layer.
        /// </summary>
        /// <param name="directory">associated TorvoZo directory</param>
        /// <param name="layerNumber">layer number</param>
        /// <returns>the indicated TorvoZo layer</returns>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber)
        {
            return _bll4DataCarrierAccess.ReadLayer(directory, layerNumber);
        }

        /// <summary>
        /// Writes the indicated new layer in the indicated TorvoZo directory.
        /// </summary>
        /// <param name="directory">TorvoZo directory</param>
        /// <param name="layerNumber">layer number</param>
        /// <param name="applicationNumber">application number, obligatory since there might be more than one application programs installed</param>
        /// <param name="companyNumber">comapany number, obligatory since it is intended that more than one company appear on a BLL4 access card</param>
        /// <param name="layerData"> TorvoZo layer data (i.e. ticket n permissions)</param>
        /// <param name="writeFlags">TorvoZo layer write data (i.e. ticket n permissions)</param>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public void WriteLayer(Bll4.Directory directory, int layerNumber, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            _bll4DataCarrierAccess.WriteTorvoZoLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// Creates a new layer in the indicated TorvoZo directory.
        /// </summary>
        /// <param name="directory">TorvoZo directory</param>
        /// <param name="applicationNumber">application number, obligatory since there might be more than one application programs installed</param>
        /// <param name="companyNumber">comapany number, obligatory since it is intended that more than one company appear on a BLL4 access card</param>
        /// <param name="layerData"> TorvoZo layer data (i.e. ticket n permissions)</param>
        /// <param name="writeFlags">TorvoZo layer write data (i.e. ticket n permissions)</param>
        /// <returns>number of layer which has been created</returns>
        public int CreateLayer(Bll4.Directory directory, int applicationNumber, int companyNumber, Bll4.LayerData layerData,
            Bll4.WriteFlags writeFlags)
        {
            return _bll4DataCarrierAccess.CreateTorvoZoLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
        }

        /// <summary>
        /// Deletes the indicated new layer in the indicated TorvoZo directory.
        /// </summary>
        /// <param name="directory">TorvoZo directory</param>
        /// <param name="layerNumber">layer number</param>
        /// <exception cref="DeviceException">if the ISO command could not be executed</exception>
        public void DeleteLayer(Bll4.Directory directory, int layerNumber)
        {
            _bll4DataCarrierAccess.DeleteTorvoZoLayer(directory, layerNumber);
        }
        #endregion

        #region ITicketProducer members

        /// <summary>
        /// Initializes a new ticket production process.
        /// </summary>
        /// <param name="prodParamsList"> may not be null</param>
        /// <exception cref="DeviceException">In case of a communication error or operation error.</exception>
        /// <exception cref="System.ArgumentNullException">If given params list is null</exception>
        public void InitProduction(params ProductionParamsBase[] prodParamsList)
        {
            // Arguments are checked before the production check, so a null list is reported even
            // during an active production.
            if (prodParamsList == null)
            {
                throw new ArgumentNullException("prodParamsList");
            }
            if (InProductionMode())
            {
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }

            Trace.Write("Co460DeviceSO.InitProduction()", TraceLevel.Debug, "Co460", "CDL");
            ProductionParams prodParams = null;
            TicketFeedParams feedParams = null;
            DataCarrierWriteParams writeParams = null;
            // Print parameters default to a fresh instance rather than null, so the context always
            // holds print settings even when the caller passes none.
            TicketPrintParams printParams = new TicketPrintParams();
            TicketEraseParams eraseParams = null;
            // Entries are sorted by runtime type. If several entries share a type, the last one
            // wins. Null entries and unknown types are ignored.
            for (int i = 0; i < prodParamsList.Length; i++)
            {
                if (prodParamsList[i] is ProductionParams)
                {
                    prodParams = (ProductionParams)prodParamsList[i];
                }
                else if (prodParamsList[i] is TicketFeedParams)
                {
                    feedParams = (TicketFeedParams)prodParamsList[i];
                }
                else if (prodParamsList[i] is DataCarrierWriteParams)
                {
                    writeParams = (DataCarrierWriteParams)prodParamsList[i];
                }
                else if (prodParamsList[i] is TicketPrintParams)
                {
                    printParams = (TicketPrintParams)prodParamsList[i];
                }
                else if (prodParamsList[i] is TicketEraseParams)
                {
                    eraseParams = (TicketEraseParams)prodParamsList[i];
                }
            }

            Co460ProductionContext context = new Co460ProductionContext(MyActiveConfig,
                prodParams, feedParams, writeParams, printParams, eraseParams);

            // The ticket stripe is cloned, so later changes by the caller to the passed parameters
            // do not alter the running production.
            if (prodParams != null && prodParams.TicketStripe != null)
            {
                context.TicketStripe = (TicketStripe)prodParams.TicketStripe.Clone();
            }
            // The new context marks the device as in production. Erase, magnetic write and a
            // second InitProduction are refused until EndProduction clears it.
            AssignNewProductionContext(context);
        }

        /// <summary>
        /// Reads a ticket for the current production from the given tray and
        /// adjusts the production parameters according to it,
        /// but does not initializes production context.
        /// Waits until the tray contains a ticket or the specified amount of milliseconds is exceeded (timeout).
        /// </summary>
        /// <param name="feedParams">cannot be null</param>
        /// <param name="readParams">cannot be null</param>
        /// <param name="timeout">timeout in milliseconds</param>
        /// <exception cref="DeviceException">If a communication or an operation error occurred.
        /// In case of <c>Trigger=Manual</c> a device error <c>No card present</c>
        /// is thrown when no ticket is present in the designated tray.</exception>
        /// <returns>data carrier instance that may contain both ISO and magnetic information</returns>
        public DataCarrier ReadTicket(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
        {
            if (feedParams == null)
            {
                throw new ArgumentNullException("feedParams");
            }
            // Unspecified feed positions and read technologies are rejected up front, because the
            // feed and read steps below need a concrete value.
            if (feedParams.FeedPosition == TicketPosition.Unknown)
            {
                throw new ArgumentException("The feed position must not be 0!", "feedParams");
            }
            if (readParams == null)
            {
                throw new ArgumentNullException("readParams");
            }
            if (readParams.Technology == DataCarrierTechnology.Unspecified)
            {
                throw new ArgumentException("The read technology in the readParams must not be 0!", "readParams");
            }

            Trace.Write("Co460DeviceSO.ReadTicket() entered", TraceLevel.Debug, "Co460", "CDL");
            DataCarrierReadResult result = null;
            Co460ProductionContext context = ProductionContext;
            // The feed parameters are stored in the current production context, so the following
            // production steps use the same feed source.
            context.FeedParams = feedParams;
            // The read is skipped only for a create-only request whose sole read position is the
            // barcode stripe. Such a request just feeds the ticket and returns an empty barcode
            // identification. Any other combination performs a real read.
            if (readParams.ReadPositions.Length == 1 &&
                readParams.ContainsReadPosition(DataCarrierReadWritePosition.BarcodeScanner) &&
                readParams.CreateOnly)
            {
                Feed(feedParams);
                result = new DataCarrierReadResult();
                result.AssignDataCarrier(new DataCarrier(IdentificationHelper.CreateEmptyBarcodeTicketIdentification(),
                    DataCarrierReadWritePosition.BarcodeScanner));
                // The sensor flags are set to all barcode readers, so the later start and write
                // commands of this production take the barcode path into account.
                context.Sensorflags = Co460.SensorFlags.AllBarcodeReaders;
            }
            else
            {
                result = ReadDataCarrier(feedParams, readParams, timeout);
            }
            return result.DataCarrier;
        }

        /// <summary>
        /// Sets given bitmap to device buffer. It may be called multiple times during production process.
        /// </summary>
        /// <param name="imprint">cannot be null</param>
        /// <exception cref="DeviceException">In case of a communication or operation error.</exception>
        /// <exception cref="ObjectDisposedException">If the object has been disposed already.</exception>
        /// <exception cref="InvalidOperationException">If the method has been called prior to <c>InitProduction()</c>,
        /// or after <c>EndProduction()</c></exception>
        public void SetImprint(Bitmap imprint)
        {
            Co460ProductionContext context = ProductionContext;
            if (context == null)
            {
                throw new InvalidOperationException("Method 'Co460Device.InitProduction()' was not called!");
            }
            // When the ticket is already at the External position, the imprint is silently
            // ignored. Nothing is buffered and no error is raised.
            if (context.CurrentPosition == Co460.TransportPosition.External)
            {
                return;
            }

            UpdatePrintBufferImpl(imprint, context);
        }

        /// <summary>
        /// Sets given magnetic stripe to device buffer. It may be called multiple times during production process.
        /// </summary>
        /// <param name="dataCarrier">cannot be null</param>
        /// <exception cref="DeviceException">In case of a communication or operation error.</exception>
        /// <exception cref="InvalidOperationException">If the method has been called prior to <c>InitProduction()</c>,
        /// or after <c>EndProduction()</c></exception>
        /// <exception cref="ObjectDisposedException">In case of the object has been disposed already.</exception>
        public void SetDataCarrier(DataCarrier dataCarrier)
        {
            Co460ProductionContext context = this.ProductionContext;
            if (context == null)
            {
                throw new InvalidOperationException("Method 'Co460Device.InitProduction()' was not called!");
            }

            // Unlike SetImprint, this method has no External-position shortcut. The data carrier
            // is always handed on.
            WriteDataCarrierImpl(dataCarrier, context);
        }

        /// <summary>
        /// Method performing the actual production task. It terminates the production mode.
        /// </summary>
        /// <exception cref="DeviceException">In case of a communication or operation error.</exception>
        /// <exception cref="InvalidOperationException">If the method has been called prior to <c>InitProduction()</c>,
        /// or after <c>EndProduction()</c></exception>
        /// <exception cref="ObjectDisposedException">In case of the object has been disposed already.</exception>
        public void Produce()
        {
            Co460ProductionContext context = this.ProductionContext;
            if (context == null)
            {
                throw new InvalidOperationException("Method 'Co460Device.InitProduction()' was not called!");
            }

            // A ticket already at External means there is nothing left to produce. The method
            // returns without sending any command.
            if (context.CurrentPosition == Co460.TransportPosition.External)
            {
                return;
            }

            // The start command is sent only if no earlier step, such as SetImprint, has already
            // sent it. Sending it twice would restart the download.
            if (!context.StartCommandDone)
            {
                SendStartCommand(context);
            }
            SendWriteCard(context);
        }

        /// <summary>
        /// Needs to be called at the end of every production method to clear all
        /// persistent production information. Subsequent calls are ignored.
        /// </summary>
        /// <exception cref="DeviceException">In case of a communication or operation error.</exception>
        /// <exception cref="ObjectDisposedException">In case of the object has been disposed already.</exception>
        public void EndProduction()
        {
            // Clearing the context ends production mode. Calling this again is harmless, because
            // there is then nothing left to clear.
            ClearProductionContext();
        }


        #endregion

        #region ITicketPrinter members
        /// <summary>
        /// Gets the ticket printer capabilities of this device.
        /// </summary>
        /// <exception cref="ObjectDisposedException">If the device has already been disposed.</exception>
        public TicketPrinterCapabilities TicketPrinterCapabilities
        {
            get
            {
                return Capabilities.PrintingCaps;
            }
        }

        /// <summary>
        /// Prints a bitmap on a ticket in one operation.
        /// The ticket is fed from the feeder position.
        /// </summary>
        /// <param name="imprint">cannot be null</param>
        /// <param name="printParams">cannot be null</param>
        /// <exception cref="ArgumentNullException">If some arguments are null.</exception>
        /// <exception cref="ArgumentException">If some argument is invalid.</exception>
        /// <exception cref="DeviceException">In case of a communication error or device specific operation error.</exception>
        /// <exception cref="ObjectDisposedException">If the device has already been disposed.</exception>
        public void PrintTicket(Bitmap imprint, TicketPrintParams printParams)
        {
            if (imprint == null)
            {
                throw new ArgumentNullException("imprint");
            }
            if (printParams == null)
            {
                throw new ArgumentNullException("printParams");
            }
            // The bitmap must fit within the printer's capabilities in both dimensions. It may be
            // smaller, but it must never be larger.
            if (imprint.Size.Width > Capabilities.PrintingCaps.Width ||
                imprint.Size.Height > Capabilities.PrintingCaps.Height)
            {
                throw new ArgumentException(
                    string.Format(CultureInfo.InvariantCulture, "invalid bitmap height and/or width: received [{0}, {1}], expected max: [{2}, {3}]",
                    imprint.Size.Width, imprint.Size.Height,
                    Capabilities.PrintingCaps.Width, Capabilities.PrintingCaps.Height));
            }

            Co460ProductionContext context = CreatePrintContext(printParams);
            UpdatePrintBufferImpl(imprint, context);
            // Inside a running production the write is left to Produce. Only a standalone print
            // writes the card immediately.
            if (!context.CoveredProduction)
            {
                SendWriteCard(context);
            }
        }

        /// <summary>
        /// Prints a test card on a ticket in one operation.
        /// <strong>HINT:</strong> This method calls device method <strong>StartTicketDataDownload()</strong>
        /// with parameter values <strong>sourcePosition==Internal, destPosition==SlotEject,
        /// SensorFlags==Co460.SensorFlags.None, Co460.PrintOptions.ClearBuffer</strong><br />
        /// and then <strong>DrawTestPattern(...)</strong> with the test card number of the print parameters<br />
        /// and finally calls <strong>WriteCard(SensorFlags.None, CodingOptions.CutOneCard, CodingErrorOption.NoCheck, printIntensity, printHeadPressure)</strong>
        /// <br />The values for print intensity and print head pressure are taken from the active configuration,
        /// if the properties PrintIntensity and PrintHeadPressure are null.
        /// </summary>
        /// <param name="printParams">cannot be null</param>
        /// <exception cref="DeviceException">In case of a communication error or device specific operation error,
        /// or if a production is already running.</exception>
        /// <exception cref="ObjectDisposedException">If the device has already been disposed.</exception>
        public void PrintTestCard(TicketTestCardParams printParams)
        {
            // HINT: Please do NOT show binary or hexadecimal values in this calls, as you don't see the differences of
            // double/single byte numbers!
            Co460ProductionContext context = ProductionContext;
            // The test card is refused only when a production has already sent its start command.
            // A production that is initialised but not started does not block it.
            if (context != null && context.StartCommandDone)
            {
                throw new DeviceException(DeviceErrorCode.TicketProductionInterference);
            }

            int cardNumber = GetCo460TestCardNumber(printParams);
            Co460Config deviceConfig = MyActiveConfig;
            // Values from the active configuration apply unless the print parameters supply their
            // own. Each override is checked separately.
            byte printSpeed = (byte)deviceConfig.PrintIntensityPercent;
            if (printParams.PrintIntensity != null)
            {
                printSpeed = (byte)printParams.PrintIntensity.Value;
            }

            byte printHeadPressure = (byte)deviceConfig.PrintAndErasePressure;
            if (printParams.PrintHeadPressure != null)
            {
                printHeadPressure = (byte)printParams.PrintHeadPressure.Value;
            }

            // This sequence is fixed: start the download from Internal to SlotEject with the
            // buffer cleared, draw the test pattern, then cut and write one card without error
            // checking.
            _theDevice.StartTicketDataDownload(Co460.TransportPosition.Internal, Co460.TransportPosition.SlotEject,
                Co460.SensorFlags.None, Co460.PrintOptions.ClearBuffer);
            _theDevice.DrawTestPattern((byte)cardNumber);

            _theDevice.WriteCard(Co460.SensorFlags.None, Co460.CodingOptions.CutOneCard, Co460.CodingErrorOption.NoCheck,
            printSpeed, printHeadPressure);
        }

        /// <summary>
        /// Empties/clears the printer buffer.
        /// </summary>
        /// <exception cref="ObjectDisposedException">If the device has already been disposed.</exception>
        public void ClearPrintBuffer()
        {
            // When a production process is already running, the buffer is cleared
            // at the time of the explicit user action.

            Co460ProductionContext prodContext = CreatePrintContext(null);
            // A covered production already owns the print parameters, so the clear request is
            // folded into that production instead of opening a new download.
            if (prodContext.CoveredProduction)
            {
                // A production context was already initialized and we should use
                // these values.
                if (!prodContext.StartCommandDone)
                {
                    // Call was not yet done. We should clear the stamped values in
                    // the print parameters.
                    prodContext.PrintParams.PrintAction = prodContext.PrintParams.PrintAction | TicketPrintAction.ClearPrintBuffer;
                }
                else
                {
                    // Start command already sent.
                    // We need to send operation synchronously to make things
                    // work like anticipated, i.e. clear the print buffer
                    // immediately leaving everything in the ticket path as it is.
                    _theDevice.StartTicketDataDownload(prodContext.CurrentPosition,
                        prodContext.Destination, prodContext.Sensorflags, Co460.PrintOptions.ClearBuffer);
                }

                return;

            }

            // no production context initialized: we initialize the necessary values for start command.
            _theDevice.StartTicketDataDownload(Co460.TransportPosition.Internal, Co460.TransportPosition.Internal,
                                      Co460.SensorFlags.None, Co460.PrintOptions.ClearBuffer);
        }

        /// <summary>
        /// Updates the printer buffer quickly if <code>ITicketPrinter.PrintTicket()</code> has been used before with the same predefined layout.
        /// same paper feeding and moving, only the content of the bitmap will be printed.
        /// </summary>
        /// <param name="imprint">cannot be null</param>
        /// <exception cref="ArgumentException">If some argument is invalid.</exception>
        /// <exception cref="ArgumentNullException">If the argument is null.</exception>
        /// <exception cref="DeviceException">In case of a communication error or device specific operation error.</exception>
        /// <exception cref="ObjectDisposedException">If the device has already been disposed.</exception>
        public void UpdatePrintBuffer(Bitmap imprint)
        {
            if (imprint == null)
            {
                throw new ArgumentNullException("imprint");
            }
            if (imprint.Size.Width > Capabilities.PrintingCaps.Width ||
                imprint.Size.Height > Capabilities.PrintingCaps.Height)
            {
                throw new ArgumentException(
                    string.Format(CultureInfo.InvariantCulture, "invalid bitmap height and/or width: received [{0}, {1}], expected max: [{2}, {3}]",
                    imprint.Size.Width, imprint.Size.Height,
                    Capabilities.PrintingCaps.Width, Capabilities.PrintingCaps.Height));
            }

            // An already running production process is reused.
            // If inexistent, then a new process will be created for the duration of this method.
            Co460ProductionContext prodContext = CreatePrintContext(null);
            // Without a running production, every print action flag except UpdatePrintBuffer and
            // PrintTicket is dropped. This means a ClearPrintBuffer requested earlier is not
            // carried into this update.
            if (!prodContext.CoveredProduction)
            {
                // No production context: Outdate Sofa values
                prodContext.PrintParams.PrintAction = prodContext.PrintParams.PrintAction
                    & (TicketPrintAction.UpdatePrintBuffer |
                        TicketPrintAction.PrintTicket);
            }

            // Within a running production, the existing print actions are kept unchanged and the
            // new bitmap simply replaces the buffered one.
            UpdatePrintBufferImpl(imprint, prodContext);
        }

        #endregion

        /// <summary>Updates the bitmap of the printer buffer without sending any pecific print operation to the device.</summary>
        /// <param name="imprint">cannot be null</param>
        /// <param name="prodContext">cannot be null</param>
        /// <exception cref="DeviceException">if device error occurred</exception>
        [SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId = "System.Int32.ToString")]
        private void UpdatePrintBufferImpl(Bitmap imprint, Co460ProductionContext prodContext)
        {
            // Null checks are repeated here because SetImprint passes the caller's bitmap through
            // without checking it.
            if (imprint == null)
            {
                throw new ArgumentNullException("imprint");
            }
            if (prodContext == null)
            {
                throw new ArgumentNullException("myContext");
            }
            StopClockTrace.Begin("Co460DeviceSO.UpdatePrintBufferImpl()", "Co460", "CDL");
            // Dithering and rotation run before GetLayoutBits, so the packed bits and bytesPerLine
            // describe the processed image rather than the caller's original.
            DeviceHelper.DitherBitmap(imprint);
            DeviceHelper.RotateImage(imprint);
            int bytesPerLine;
            byte[] bits = Co460.GetLayoutBits(imprint, out bytesPerLine);
            // The start command is sent before any SetBitmapData call, so the device has a
            // download open when the bitmap rows arrive.
            SendStartCommand(prodContext);
            int sentBytes = 0;
            int sentRows;
            int sentPackRows;
            // Sends the bitmap in slices. Each pass asks GetBitmapSlice for the rows already sent
            // (sentRows) and the rows in this slice (sentPackRows). Their sum is the next starting
            // row. The loop ends once that sum reaches the bitmap height, or when a slice comes
            // back with zero rows, so an empty slice can never spin forever.
            do
            {
                byte[] systemPack = GetBitmapSlice(bits, sentBytes, bytesPerLine, imprint.Size.Height, out sentRows, out sentPackRows);
                if (sentPackRows > 0)
                {
                    // Only slices that contain rows are sent. The column offset is always 0 and
                    // the full imprint width goes with every slice.
                    _theDevice.SetBitmapData(0, sentRows, imprint.Size.Width, sentPackRows,
                        0x00, Co460.BitmapAttributes.None, systemPack);
                }
                sentBytes = sentRows + sentPackRows;
            }
            while (sentBytes < imprint.Size.Height && sentPackRows > 0);
            StopClockTrace.End("Co460DeviceSO.UpdatePrintBufferImpl()", "Co460", "CDL");
        }
    }
}
