#region Using directives

// from Microsoft
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.IO;
using System.Globalization;
using System.Windows.Forms;
using TorvoZo.Common;
using TorvoZo.Common.Time;
using TorvoZo.Common.Ticketing;
using TorvoZo.Common.Identifications;
// from TorvoZo
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;
using System.Collections;

#endregion

namespace TorvoZo.Devices {
    /// <summary>
    /// Opos specific implementation of a <see cref="DeviceSO"/>
    /// </summary>
    [SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")]
    public abstract class OposDeviceSO // NOSONAR - justification: Opos is base class for Milan and Cesar which need to disable clas compather ...
        : DeviceSO,
            #region IThermoPrinter, ITicketPrinter, IThermoEraser, ITicketEraser, IThermoHead, ITicketPositioner ...

          IThermoPrinter,
          ITicketPrinter,
          IThermoEraser,
          ITicketEraser,
          IThermoHead,
          ITicketPositioner,
          ITicketProducer,
          ITicketPrinterDevice,
          IDataCarrierReader,
          IDataCarrierWriter,
          ITicketPrinter2

            #endregion

            #region IUpdatable, IBll4PermissionTableManipulator, IRFIDReader, IBll4Configurator

          , IUpdatable,
          IBll4PermissionTableManipulator,
          IRFIDReader,
          IBll4Configurator

            #endregion
    {
        #region Table of Contents

        // OposDeviceSO
        //   F o r w a r d   d e c l a r a t i o n s
        //   Properties
        //   Construction and Destruction
        //     Construction
        //     Destructor and Dispose methods
        //       Dispose -> Shutdown()
        //   DeviceSO overridables
        //   Impoverished Interface
        //     IUpdatable - Interface
        //     D A T A C A R R I E R
        //     Functions related to reading and writing data carriers
        //       S T R E A M - R E A D I N G
        //     > IThermoPrinter
        //       Implementation of interface IThermoPrinter
        //     IDataCarrierWriter
        //       Functions related to writing data carriers
        //     Implementation of interface ITicketPrinter
        //     Helpers and misc
        //     > IThermoEraser
        //       Implementation of interface IThermoEraser
        //     > ITicketProducer
        //       I T i c k e t P r o d u c e r
        //     Implementation of interface ITicketEraser
        //     Implementation of interface ITicketPositioner
        //     Implementation of interface IThermoHead
        //   B L L 4   D A T A - C A R R I E R   F U N C T I O N S
        //     I n t e r f a c e   I B l l 4 D e v i c e
        //     I n t e r f a c e   I B l l 4 D a t a C a r r i e r A c c e s s

        #endregion

        #region F O R W A R D   D E C L A R A T I O N S

        [SuppressMessage("Microsoft.Design", "CA1051:DoNotDeclareVisibleInstanceFields")]
        protected Opos _theDevice;
        [SuppressMessage("Microsoft.Design", "CA1051:DoNotDeclareVisibleInstanceFields")]
        protected Bll4DataCarrierAccess _bll4DataCarrierAccess;

        private Synchronizer _productionContextSynchronizer = new Synchronizer();
        private OposProductionContext _productionContext;

        private TicketPosition[] _availableTicketPositions = new[]
        {
            TicketPosition.Manual,
            
                TicketPosition.Internal
        };

        private readonly TicketPosition[] _supportedTicketPositions = new[]
                                                          {
                                                              TicketPosition.Internal
                                                          };


        public abstract bool IsWirelessConnection();

        public abstract FileFilterCollection CreateFirmwareFileNameFilter();

        public abstract bool IsFirmwareFileNameCorrect(string fileName);

        public abstract bool CanHandleFirmwareFile(string fileName);

 
        public abstract System.Collections.ObjectModel.Collection<FirmwareUpdate> CollectFirmwareUpdate(string directoryName, System.IO.SearchOption searchOption);

        public abstract Collection<FirmwareUpdate>  CheckFirmwareUpdate(string directory, SearchOption searchOption, bool useDirectoryVersion);

        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory)
        {
            // Defaults to searching all subdirectories without using the directory version.
            return CheckFirmwareUpdate(directory, SearchOption.AllDirectories, false);
        }

        public Collection<FirmwareUpdate> CheckFirmwareUpdate(string directory, SearchOption searchOption)
        {
            // Same search as the three-argument overload, without using the directory version.
            return CheckFirmwareUpdate(directory, searchOption, false);
        }

        public abstract void UpdateFirmware(FirmwareUpdate firmwareUpdate);

        public abstract void UpdateFirmware(string fileName);

        public abstract void UpdateFirmware(string fileName, int  subDeviceId);

        [Obsolete("use event 'IDevice.NotifySent' with 'DownloadNotifyEventArgs' instead!")]
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        protected abstract Bll4.ReadUnit AutoScan3(Bll4.ReadUnit readUnit, int scanTimeout);
        public abstract System.Collections.Generic.List<TorvoZo.Devices.Bll4ConfigRecord> GetConfigRecords();

        public abstract void SetConfigRecords(System.Collections.Generic.List<TorvoZo.Devices.Bll4ConfigRecord> configRecords);
        public abstract void  ClearConfigRecords();
        #endregion

        #region Properties

        /// <summary>
        /// Device serial number
        /// </summary>
        public string DeviceSerialNumber
        {
            get { return SerialNumber; }
        }


        /// <summary>
        /// A unique device identifier
        /// i.e. 1109/CDL-1&lt;SerialNumber&gt;:1:s
        /// </summary>
        public string DeviceId
        {
            get
            {
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        /// <summary>
        /// A unique device identifier
        /// i.e. 1109/CDL-1&lt;SerialNumber&gt;:1:s
        /// </summary>
        public string CompleteDeviceSerialNumber
        {
            get
            {
                return DeviceHelper.CreateCompleteDeviceSerialNumber(this.SerialNumberInfo);
            }
        }

        #endregion

        #region Construction and Destruction

        protected OposDeviceSO()
        {
        }


        /// <summary>
        /// Called when [device initialized].
        /// </summary>
        protected override void OnDeviceInitialized()
        {
            base.OnDeviceInitialized();

            // A ticket left in the device from an earlier session is ejected as soon as the device
            // is initialised.
            if (_theDevice.IsTicketInserted())
            {
                _theDevice.EjectTicket();
            }
        }

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="OposDeviceSO"/>.
        /// </summary>
        /// <param name="disposing">Value that indicates the calling context.
        /// <list type="table">
        /// <item><term>true</term><description>releases both managed and unmanaged resources</description></item>
        /// <item><term>false</term><description>releases only unmanaged resources</description></item>
        /// </list>
        /// </param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!Disposed)
                {
                    if (disposing)
                    {
                        // Shutdown runs before the device object is disposed and cleared.
                        // base.Dispose in finally runs even if either step throws.
                        Shutdown();

                        if (_theDevice != null)
                        {
                            _theDevice.Dispose();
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
        #endregion

        #region DeviceSO overridables

        /// <summary>
        /// Gets reference to base device object
        /// </summary>
        protected override BaseDevice BaseDevice
        {
            get { return _theDevice; }
        }

        /// <summary>
        /// Gets the my active config.
        /// </summary>
        /// <value>The my active config.</value>
        protected OposConfig MyActiveConfig
        {
            get { return (OposConfig) ActiveConfig; }
        }

        /// <summary>
        /// Determines whether [is valid device comm] [the specified comm].
        /// </summary>
        /// <param name="comm">The comm.</param>
        /// <returns>
        ///   <c>true</c> if [is valid device comm] [the specified comm]; otherwise, <c>false</c>.
        /// </returns>
        public override bool IsValidDeviceComm(Communication comm)
        {
            // Only serial communication is accepted for this device.
            return comm is SerialCommunication;
        }

        /// <summary>
        /// Applies the config.
        /// </summary>
        /// <param name="config">The config.</param>
        protected override void ApplyConfig(DeviceConfig config)
        {
            if (config == null)
            {
                throw new ArgumentNullException("config", "config must not be a null instance");
            }

            OposConfig oposConfig = config as OposConfig;

            if (oposConfig == null)
            {
                throw new ArgumentException("Specified configuration must be of type OposConfig", "config");
            }
            Trace.Write("OposDeviceSO.ApplyConfig() entered", TraceLevel.Call, "Opos", "CDL");

            // In Download state the device is not configured at all. Permission table, chip ids
            // and intensities stay untouched and no exception is thrown.
            if (_theDevice.DeviceState == DeviceState.Download)
            {
                Trace.Write("OposDeviceSO.ApplyConfig() is in boot kernel mode!", TraceLevel.Warning, "Opos", "CDL");
                return;
            }

            try
            {
                // 'base.ApplyConfig(config)' checks, whether the specified device config type matches
                // the expected device config (generic check)
                base.ApplyConfig(config);

                // Permission table and chip ids are synchronised before the intensities. An
                // exception from either skips the intensity updates and is rethrown after tracing.
                DeviceHelper.CheckAndUpdatePermissionTable(oposConfig, _theDevice.Bll4Device, _theDevice.SerialNumber);
                DeviceHelper.CheckAndUpdateChipIdCollection(oposConfig, _theDevice.Bll4Device);

                // Apply Printer Intensity
                int printIntensity = _theDevice.GetPrintIntensity();

                // The intensity is written only when it differs from the configured percent, which
                // avoids a device write on every config apply.
                if (printIntensity != oposConfig.PrintIntensityPercent)
                {
                    _theDevice.SetPrintIntensity(oposConfig.PrintIntensityPercent);
                }

                // Apply Erase Intensity
                int eraseIntensity = _theDevice.GetEraseIntensity();

                if (eraseIntensity != oposConfig.EraseIntensityPercent)
                {
                    _theDevice.SetEraseIntensity(oposConfig.EraseIntensityPercent);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteException("OposDeviceSO.ApplyConfig()", ex, "Opos", "CDL");
                throw;
            }
            Trace.Write("OposDeviceSO.ApplyConfig() finished", TraceLevel.Call, "Opos", "CDL");
        }

        /// <summary>
        /// Called when the device is connected.
        /// </summary>
        protected override void OnDeviceConnected()
        {
            base.OnDeviceConnected();

            // Bll4 and printer initialisation is skipped while the device is in Download state.
            if (_theDevice.DeviceState != DeviceState.Download)
            {
                _theDevice.InitBll4();
                _theDevice.InitPrinter();
            }
        }

        #endregion

        #region Impoverished Interface

        public DataCarrierReadWritePosition[] DetermineSingleReadPosition(TicketMediaType ticketMediaType)
        {
            DataCarrierReadWritePosition[] psoResult = new DataCarrierReadWritePosition[] { };

            // Milan and Cesar media are read at the inner antenna only with a keycard reader. Opos
            // media are read at the outer antenna only with a swatch reader. Any other media type
            // or missing equipment gives an empty array.
            switch (ticketMediaType)
            {
                case TicketMediaType.KeyCard:
                    if ((Capabilities.Equipment & DeviceEquipment.KeycardReader) != 0)
                    {
                        psoResult = new[] { DataCarrierReadWritePosition.InternalAntenna };
                    }
                    break;
                case TicketMediaType.Swatch:
                    if ((Capabilities.Equipment & DeviceEquipment.SwatchReader) != 0)
                    {
                        psoResult = new[] { DataCarrierReadWritePosition.ExternalAntenna };
                    }
                    break;
            }
            return psoResult;
        }
        #region IUpdatable - Interface

        #endregion

        #region IBll4Configurator

        /// <summary>
        /// Gets the enabled chip ids.
        /// </summary>
        /// <value>The chip ids.</value>
        [Obsolete("use property 'DeviceConfig.ChipIds' instead!")]
        public ChipIdCollection EnabledChipIds
        {
            get { return _theDevice.Bll4Device.EnabledChipIds; }
        }
        #endregion

        #region D A T A C A R R I E R

        /// <summary>
        /// Occurs when [data carrier read].
        /// </summary>
        public event EventHandler<DataCarrierReadEventArgs> DataCarrierRead;

        /// <summary>
        /// Called when [data carrier read].
        /// </summary>
        /// <param name="args">The <see cref="DataCarrierReadEventArgs"/> instance containing the event data.</param>
        protected virtual void OnDataCarrierRead(DataCarrierReadEventArgs args)
        {
            // The XML is traced only when a carrier is present, but the event is raised in both
            // cases.
            if (args.DataCarrier != null)
            {
                Trace.Write("OposDeviceSO.OnDataCarrierRead: " + args.DataCarrier.Xml, TraceLevel.Call, "Opos", "CDL");
            }
            // Raised asynchronously, so handlers do not run on the calling thread's stack.
            DataCarrierRead.FireAsync(this, args);
        }
        #endregion

        #region Functions related to reading and writing data carriers

        /// <summary>
        /// Determines whether the antenna at the indicated position is present
        /// and a data carrier present (within its field) or not
        /// </summary>
        /// <param name="antenna"></param>
        /// <returns></returns>
        public bool IsDataCarrierPresent(DataCarrierReadWritePosition antenna)
        {
            bool result = false;

            // construct read unit
            Bll4.ReadUnit readUnit = GetBll4ReadUnit(new[] { antenna });

            //
            // determine if there is a data carrier present
            //
            bool isDataCarrierPresent = _bll4DataCarrierAccess.IsDataCarrierPresent(readUnit);
            //
            // determine if a ticket is inserted
            //
            bool isTicketInserted = _theDevice.IsTicketInserted();


            // Outer counts only when no ticket is inserted, and Inner only when one is. Any other
            // position value, including Inner and Outer combined, gives false.
            if (antenna == DataCarrierReadWritePosition.ExternalAntenna)
            {
                result = isDataCarrierPresent && !isTicketInserted;
            }
            else if (antenna == DataCarrierReadWritePosition.InternalAntenna)
            {
                result = isDataCarrierPresent && isTicketInserted;
            }

            return result;
        }

        #region S T R E A M - R E A D I N G

        /// <summary>
        /// Reads a data carrier according to the specified parameters.
        /// </summary>
        /// <param name="feedParams">Feed params controlling incoming ticket behaviour</param>
        /// <param name="readParams">Descriptions of where to read the data carrier and using which technology.</param>
        /// <param name="timeout">Maximum duration in miliseconds of read operation.</param>
        /// <returns>An instance of <see cref="DataCarrierReadResult"/> representing the result of the read operation.</returns>
        public DataCarrierReadResult ReadDataCarrier(TicketFeedParams feedParams, DataCarrierReadParams readParams, int timeout)
        {
            return ReadDataCarrier(readParams, timeout);
        }

        /// <summary>
        /// Reads a data carrier according to the specified parameters.
        /// </summary>
        /// <param name="readParams">Descriptions of where to read the data carrier and using which technology.</param>
        /// <param name="timeout">Maximum duration in miliseconds of read operation.</param>
        /// <returns>An instance of <see cref="DataCarrierReadResult"/> representing the result of the read operation.</returns>
        public DataCarrierReadResult ReadDataCarrier(DataCarrierReadParams readParams, int timeout)
        {
            if (readParams == null)
            {
                throw new ArgumentNullException("readParams");
            }

            // Technology None is rejected even for SerialNumberOnly reads, which do not otherwise
            // use it.
            if (readParams.Technology == DataCarrierTechnology.None)
            {
                throw new ArgumentException("The read technology in the readParams must not be 0!", "readParams");
            }

            DataCarrierReadResult result = new DataCarrierReadResult();
            Bll4.ReadUnit readUnit = GetBll4ReadUnit(readParams.ReadPositions);

            // A scan that finds nothing throws NoTicket before the try block, so it is not wrapped
            // as DataCarrierReadError.
            Bll4.ReadUnit scannedReadUnit = AutoScan3(readUnit, timeout);
            if (scannedReadUnit == Bll4.ReadUnit.None)
            {
                throw new DeviceException(DeviceErrorCode.NoTicket);
            }

            try
            {
                DataCarrier dataCarrier = null;
                int retriesOnError = readParams.RetriesOnError;

                if (readParams.ReadOption == DataCarrierReadOption.SerialNumberOnly)
                {
                    //
                    // convert read attributes to bll4 secure flags
                    //
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);

                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierSerialNumberOnly(scannedReadUnit, secureFlags, retriesOnError);
                }
                else
                {
                    //
                    // convert read attributes to bll4 technology flags
                    //
                    Bll4.Technology technology = GetBll4Technology(readParams.Technology);

                    //
                    // convert read attributes to flags
                    //
                    Bll4.ReadFlags readFlags = GetBll4ReadFlags(readParams);

                    //
                    // convert read attributes to bll4 secure flags
                    //
                    Bll4.SecureFlags secureFlags = Bll4DataCarrierAccess.CreateBll4SecureFlags(readParams.SecureReadOptions);
                    dataCarrier = _bll4DataCarrierAccess.ReadDataCarrierStandard(technology, scannedReadUnit, readFlags, secureFlags, retriesOnError);
                }

                // This DeviceException is not caught below and reaches the caller unwrapped. Only
                // Opos and Bll4 device exceptions are wrapped.
                if (dataCarrier == null)
                {
                    throw new DeviceException(DeviceErrorCode.NoDataCarrierRead);
                }

                result.AssignDataCarrier(dataCarrier);

                //
                // eject ticket if asked for
                //
                if (readParams.Eject && IsTicketInPosition(TicketPosition.Internal))
                {
                    Eject();
                }
            }
            catch (OposDeviceException ex)
            {
                // following might happen if someone really quick removes the ticket
                // out of the opos device
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
            }
            catch (Bll4DeviceException ex)
            {
                // following might happen if someone really quick removes the ticket
                // out of the opos device
                throw new DeviceException(DeviceErrorCode.DataCarrierReadError, ex);
            }
            return result;
        }

        /// <summary>
        /// Gets the bll4 read flags for the specified read params.
        /// </summary>
        /// <param name="readParams"></param>
        /// <returns></returns>
        private static Bll4.ReadFlags GetBll4ReadFlags(DataCarrierReadParams readParams)
        {
            return Bll4DataCarrierAccess.CreateBll4ReadFlags(readParams);
        }

        /// <summary>
        /// Gets the bll4 technology flags for the specified technology.
        /// </summary>
        /// <param name="technology"></param>
        /// <returns></returns>
        private static Bll4.Technology GetBll4Technology(DataCarrierTechnology technology)
        {
            return Bll4DataCarrierAccess.CreateBll4TechnologyFlags(technology);
        }

        /// <summary>
        /// Gets the bit mask for the bll4 to be used to determine the antenna read order
        /// </summary>
        /// <param name="positions"></param>
        /// <returns>0 if specified list was empty; or a set of Bll4.AsReadUnitXXX flags</returns>
        private static Bll4.ReadUnit GetBll4ReadUnit(DataCarrierReadWritePosition[] positions)
        {
            // Positions are flags. A single entry may select both antennas, and because the bits
            // are OR-ed the order of entries does not matter. Entries that are None add nothing,
            // so the result can still be ReadUnit.None.
            if (positions == null)
            {
                throw new ArgumentNullException("positions", "read/write position instance must not be a null instance!");
            }

            if (positions.Length == 0)
            {
                throw new ArgumentException("list of read/write positions must not be ean empty list!", "positions");
            }

            Bll4.ReadUnit result = Bll4.ReadUnit.None;


            // Zuordnung der Antennen!!!!
            foreach (DataCarrierReadWritePosition position in positions)
            {
                if ((position & DataCarrierReadWritePosition.InternalAntenna) != DataCarrierReadWritePosition.None)
                {
                    result |= Bll4.ReadUnit.InternalAntenna;
                }

                if ((position & DataCarrierReadWritePosition.ExternalAntenna) != DataCarrierReadWritePosition.None)
                {
                    result |= Bll4.ReadUnit.ExternalAntenna;
                }
            }
            return result;
        }


        #endregion
        /// <summary>
        /// Writes the specified data carrier.
        /// </summary>
        /// <param name="dataCarrier">The data carrier to write to a carrier.</param>
        public void WriteDataCarrier(DataCarrier dataCarrier)
        {
            DataCarrierWriteParams dataCarrierWriteParams = new DataCarrierWriteParams();



            // In production the write params given to InitializeTicketProduction are used.
            // Otherwise, or when none were stored, defaults apply.
            if (InProductionMode())
            {
                OposProductionContext ctx = this.ProductionContext;
                if (ctx.WriteParams != null)
                {
                    dataCarrierWriteParams = ctx.WriteParams;
                }
            }

            WriteDataCarrier(dataCarrier, dataCarrierWriteParams);
        }

        /// <summary>
        /// Writes the specified data carrier.
        /// </summary>
        /// <param name="dataCarrier">The data carrier to write to carrier.</param>
        /// <param name="writeParams">The write params.</param>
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
            //
            // determine if we want to perform automatic verification
            // of each layer that is written
            //
            bool verifyLayers = MyActiveConfig.VerifyBll;

            // An explicit Verify in the write params overrides the configured VerifyBll.
            if (writeParams.Verify != null)
            {
                verifyLayers = writeParams.Verify.Value;
            }

            //
            // Write pending updates (RFLayer, FreeSpaceLayer etc.)
            //
            if (dataCarrier.HasPendingLayerUpdates(typeof(RFLayer), typeof(FreeSpaceLayer), typeof(MifareLayer)))
            {
                // Pending RF, free-space or Mifare updates are written only for a carrier
                // identified by a DataCarrierDescriptor. Otherwise they are only traced, no
                // exception is thrown, and the barcode layer is still sent.
                if (
                      dataCarrier.Identification is DataCarrierDescriptor
                   )
                {
                    _bll4DataCarrierAccess.Write(dataCarrier, verifyLayers);
                }
                else
                {
                    Trace.Write("OposDeviceSO.WriteDataCarrier() - pending updates detected that cannot be written to the data carrier!!!", TraceLevel.Warning, "Opos", "CDL");
                }
            }

            //
            // Write barcode layer
            //
            SendBarcodeLayer(dataCarrier);
        }

        /// <summary>
        /// perform barcode layer handling.
        /// </summary>
        /// <param name="dataCarrier">dataCarrier</param>
        private void SendBarcodeLayer(DataCarrier dataCarrier)
        {
            IList<BarcodeLayer> barcodeLayers = dataCarrier.RetrieveLayers<BarcodeLayer>(LayerAction.Create);

            // Barcode layers with empty data are skipped here, because the single-layer overload
            // rejects them with an exception.
            foreach (var barcodeLayer in barcodeLayers)
            {
                if (barcodeLayer.GetData().Length > 0)
                {
                    this.SendBarcodeLayer(barcodeLayer);
                }
            }
        }

        /// <summary>
        /// Sends a barcodeLayer to the Opos device.
        /// </summary>
        /// <param name="barcodeLayer">barcodeLayer</param>
        /// <remarks>
        /// The caller is responsible for passing only authentic opos barcode layer 
        /// instances;
        /// </remarks>
        private void SendBarcodeLayer(BarcodeLayer barcodeLayer)
        {
            if (barcodeLayer == null)
            {
                throw new ArgumentException("no barcode data found", "barcodeBlock");
            }

            // Only I2Of5 barcodes can be drawn by this device.
            if (barcodeLayer.BarcodeSymbology != BarcodeSymbology.Interleaved2Of5)
            {
                throw new ArgumentException("invalid barcode symbology", "barcodeBlock");
            }

            if (barcodeLayer.GetData().Length == 0)
            {
                throw new ArgumentException("invalid barcode length", "barcodeBlock");
            }

            TicketPrinterCapabilities ticketPrinterCapabilities = this.Capabilities.PrintingCaps;
            OposBarcodeBlock barcodeBlock = GetOposBarcodeBlock(barcodeLayer.GetData(), barcodeLayer.WritePosition, ticketPrinterCapabilities);

            if (barcodeBlock != null)
            {
                _theDevice.DrawBarcode(barcodeBlock);

                if (this.InProductionMode())
                {
                    // In production the block is kept so ProduceNowImpl can redraw it if a warm-up
                    // retry has to rebuild the print buffer.
                    lock (_productionContextSynchronizer)
                    {
                        _productionContext.BarcodeBlocks.Add(barcodeBlock);
                    }
                }
            }
        }

        /// <summary>
        /// Gets an opos specific barcode block from a barcode block object.
        /// </summary>
        /// <param name="barcodeData">barcodeData</param>
        /// <param name="barcodePos">barcodePos</param>
        /// <param name="caps">caps</param>
        /// <returns>An opos specific barcode block from a barcode block object.</returns>
        private static OposBarcodeBlock GetOposBarcodeBlock(byte[] barcodeData, BarcodePosition barcodePos, TicketPrinterCapabilities caps)
        {
            // X - left, Y - bottom..
            // Always arrange ourself not in dpi
            if (barcodeData == null)
            {
                throw new ArgumentNullException("barcodeData");
            }


            if (caps == null)
            {
                throw new ArgumentNullException("caps");
            }

            OposBarcodeBlock result = null;

            //
            // barcode "width":
            //
            float blockWidth = DataCarrierHelper.CalculateI2Of5BarcodeWidth(barcodeData.Length, 0.254f, 2.5f);

            if (barcodePos == null)
            {
                // mm to dots: 25.4 mm wide at 300 dpi is 300 dots, which puts posX at 192 - 150 =
                // 42.
                float widthInDots = blockWidth * caps.HorizontalResolution / 25.4f;
                Opos.BarcodeDirection barcodeDirection = Opos.BarcodeDirection.LeftToRight;

                // center ticket on first row (anyway!)...
                float posX = 192 - widthInDots / 2;
                float posY = 68;
                float height = 80;
                result = new OposBarcodeBlock
                {
                    BlockData = barcodeData,
                    PositionX = (int)Math.Round(posX, 0),
                    PositionY = (int)Math.Round(posY, 0),
                    Height = (int)Math.Round(height, 0),
                    PrintDirection = barcodeDirection
                };
            }
            else
            {
                // A position with PrintDirection None yields a null block. The caller then neither
                // draws it nor records it for production.
                if (barcodePos.PrintDirection != BarcodeDirection.Unknown)
                {
                    float posX = barcodePos.X;
                    float posY = barcodePos.Y;

                    // Near leaves the position as given. Center shifts it by half the free width
                    // and Far by the whole free width. The sign follows the print direction:
                    // InsideOut and BottomUp subtract, OutsideIn and TopDown add. For example,
                    // Width 60 mm with a 40 mm barcode moves a centered OutsideIn barcode 10 mm to
                    // the right.
                    if (barcodePos.Alignment != StringAlignment.Near)
                    {
                        if (barcodePos.Alignment == StringAlignment.Center)
                        {
                            if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
                            {
                                posX += (barcodePos.Width - blockWidth) / 2;
                            }
                            else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
                            {
                                posX -= (barcodePos.Width - blockWidth) / 2;
                            }
                            else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
                            {
                                posY += (barcodePos.Width - blockWidth) / 2;
                            }
                            else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
                            {
                                posY -= (barcodePos.Width - blockWidth) / 2;
                            }
                        }
                        else if (barcodePos.Alignment == StringAlignment.Far)
                        {
                            if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
                            {
                                posX += barcodePos.Width - blockWidth;
                            }
                            else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
                            {
                                posX -= barcodePos.Width - blockWidth;
                            }
                            else if (barcodePos.PrintDirection == BarcodeDirection.TopToBottom)
                            {
                                posY += barcodePos.Width - blockWidth;
                            }
                            else if (barcodePos.PrintDirection == BarcodeDirection.BottomToTop)
                            {
                                posY -= barcodePos.Width - blockWidth;
                            }
                        }
                    }

                    float inputHeight = barcodePos.Height;
                    float height = inputHeight  * caps.VerticalResolution / 25.4f;

                    float offsetX = posX * caps.HorizontalResolution / 25.4f;
                    // Y is mirrored against 85.725 mm and converted to dots, then the block height
                    // is subtracted. At 254 dpi (10 dots per mm), posY 20 mm and height 10 mm give
                    // (85.725 - 20) * 10 - 100 = 557.25 dots.
                    float offsetY = (85.725f - posY) * caps.VerticalResolution / 25.4f;
                    offsetY -= height;


                    Opos.BarcodeDirection barcodeDirection = Opos.BarcodeDirection.LeftToRight;

                    // Only OutsideIn and InsideOut recompute the offsets here. InsideOut prints
                    // RightToLeft and adds the height instead of subtracting it, so the example
                    // above becomes 657.25 + 100 = 757.25 dots. TopDown and BottomUp keep
                    // LeftToRight and the offsets computed above.
                    if (barcodePos.PrintDirection == BarcodeDirection.LeftToRight)
                    {
                        barcodeDirection = Opos.BarcodeDirection.LeftToRight;
                        offsetX = posX * caps.HorizontalResolution / 25.4f;
                        offsetY = (85.725f - posY) * caps.VerticalResolution / 25.4f;
                        offsetY -= height;
                    }
                    else if (barcodePos.PrintDirection == BarcodeDirection.RightToLeft)
                    {
                        barcodeDirection = Opos.BarcodeDirection.RightToLeft;
                        offsetX = posX * caps.HorizontalResolution / 25.4f;
                        offsetY = (85.725f - posY) * caps.VerticalResolution / 25.4f;
                        offsetY += height;
                    }

                    // add offsets

                    offsetX += (int)((float)caps.HorizontalOffset * caps.HorizontalResolution / 25.4f);
                    offsetY += (int)(-3.0f * caps.VerticalResolution / 25.4f); // paper down!

                    // The block height uses a fixed 0.125 mm per dot regardless of caps
                    // resolution, so a 10 mm input height gives 80 dots.
                    float heightInDots = inputHeight / 0.125f;

                    result = new OposBarcodeBlock
                    {
                        BlockData = barcodeData,
                        PositionX = (int)Math.Round(offsetX, 0),
                        PositionY = (int)Math.Round(offsetY, 0),
                        Height = (int)Math.Round(heightInDots, 0),
                        PrintDirection = barcodeDirection
                    };
                }
            }
            return result;
        }
        /// <summary>
        /// Prints a ticket
        /// </summary>
        /// <param name="imprint"></param>
        /// <param name="printParams"></param>
        private void PrintTicketUncovered(Bitmap imprint, TicketPrintParams printParams)
        {
            if (imprint == null)
            {
                throw new ArgumentNullException("imprint");
            }

            if (printParams == null)
            {
                throw new ArgumentNullException("printParams");
            }

            // The device intensity is read before any change so that finally can restore it even
            // if dithering or printing throws.
            int currentPrintIntensity = _theDevice.GetPrintIntensity();

            try
            {
                if (printParams.PrintIntensity != null)
                {
                    int printIntensityPercent = (int)printParams.PrintIntensity.Value;
                    _theDevice.SetPrintIntensity(printIntensityPercent);
                }

                // The buffer is cleared before the new bitmap is loaded, so this path prints only
                // the given imprint.
                _theDevice.ClearBWBuffer();

                //
                // Do the dithering...
                //
                DeviceHelper.DitherBitmap(imprint);
                _theDevice.UpdateBWBuffer(imprint);

                _theDevice.PrintBWBuffer();
            }
            finally
            {
                _theDevice.SetPrintIntensity(currentPrintIntensity);
            }
        }

        /// <summary>
        /// Prints the specified bmp.
        /// </summary>
        /// <param name="imprint">The bmp.</param>
        /// <param name="printParams">The print params.</param>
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
            // In production the dithered bitmap is only loaded into the buffer and remembered
            // together with its params. Printing, and applying the print intensity, is deferred to
            // ProduceNow.
            if (InProductionMode())
            {
                //
                // Do the dithering...
                //
                DeviceHelper.DitherBitmap(imprint);
                _theDevice.UpdateBWBuffer(imprint);

                lock (_productionContextSynchronizer)
                {
                    _productionContext.PrintParams = printParams;
                    _productionContext.Imprint = imprint;
                }
            }
            else
            {
                PrintTicketUncovered(imprint, printParams);
            }
        }

        /// <summary>
        /// Prints a ticket with the specified (custom) test pattern.
        /// </summary>
        /// <param name="printParams"></param>
        public void PrintTestCard(TicketTestCardParams printParams)
        {
        }

        /// <summary>
        /// Clears the print buffer of the device.
        /// </summary>
        public void ClearPrintBuffer()
        {
            _theDevice.ClearBWBuffer();
        }

        /// <summary>
        /// Dithers the specified bitmap and updates the print buffer of the device.
        /// </summary>
        /// <param name="imprint"></param>
        public void UpdatePrintBuffer(Bitmap imprint)
        {
            if (imprint == null)
            {
                throw new ArgumentNullException("imprint", "bitmap must not be null");
            }

            //
            // Do the dithering...
            //
            DeviceHelper.DitherBitmap(imprint);
            _theDevice.UpdateBWBuffer(imprint);

            if (InProductionMode())
            {
                lock (_productionContextSynchronizer)
                {
                    _productionContext.Imprint = imprint;
                }
            }
       }
         
        /// <summary>
        /// prints the current ticket
        /// </summary>
        /// <param name="printParams"></param>
        /// <returns></returns>
        public TicketPrintResult PrintTicket(TicketPrintParams printParams)
        {
            TicketPrintResult result = new TicketPrintResult();
            // In production nothing is printed and Ejected stays false. The params are kept for
            // ProduceNow.
            if (InProductionMode())
            {
                // The print params are assigned here outside the synchronizer lock that the other
                // production-context writes use.
                _productionContext.PrintParams = printParams;
            }
            else
            {
                // Prints whatever is currently in the buffer at the device's current intensity.
                // printParams takes effect only through ProduceNow in production.
                _theDevice.PrintBWBuffer();
                result.Ejected = true;
            }

            return result;
        }

        /// <summary>
        /// Gets the ticket printer capabilities.
        /// </summary>
        public TicketPrinterCapabilities TicketPrinterCapabilities
        {
            get { return this.Capabilities.PrintingCaps; }
        }

        /// <summary>
        /// Creates the ticket printer capabilities.
        /// </summary>
        /// <returns></returns>
        protected TicketPrinterCapabilities CreateTicketPrinterCapabilities()
        {
            // HorizontalOffset feeds the barcode position calculation in GetOposBarcodeBlock.
            // Print and erase intensities are valid from 50 to 150 percent.
            return new TicketPrinterCapabilities
            {
                BitsPerPixel = _theDevice.BitsPerPixel,
                Width = _theDevice.Width,
                Height = _theDevice.Height,
                HorizontalResolution = _theDevice.HorizontalResolution,
                VerticalResolution = _theDevice.VerticalResolution,
                HorizontalOffset = -3.0f,
                VerticalOffset = -35.0f,
                ValidPrintIntensities = new Range<float>(50, 150),
                ValidEraseIntensities = new Range<float>(50, 150)
            };
        }

        public TicketEraseResult EraseTicketImpl(TicketEraseParams eraseParams)
        {
            if (eraseParams == null)
            {
                throw new ArgumentNullException("eraseParams", "The specified erase params must not be a null reference!");
            }

            TicketEraseResult result = new TicketEraseResult();

            try
            {
                // Both branches perform the same erase and report the ticket as ejected.
                if (_productionContext != null)
                {
                    this.EraseTicketUncovered(eraseParams);
                    result.Ejected = true;
                }
                else
                {
                    this.EraseTicketUncovered(eraseParams);
                    result.Ejected = true;
                }
            }
            catch (OposDeviceException exc)
            {
                if (exc.OposErrorCode == OposErrorCode.PrintingModuleError)
                {
                    int curTemp = _theDevice.GetCurrentPreheatTemp();
                    if (curTemp > 60)
                    {
                        throw new OposDeviceException(OposErrorCode.ThermoHeadOverheated);
                    }
                    throw;
                }
                else
                {
                    // Error codes other than PrintingModuleError propagate unchanged.
                    throw;
                }
            }

            return result;
        }

        /// <summary>
        /// The device's erase intensity is saved first and restored in finally. A per-call
        /// intensity therefore never outlives this erase, even when it throws.
        /// </summary>
        private void EraseTicketUncovered(TicketEraseParams eraseParams)
        {
            int currentEraseIntensity = _theDevice.GetEraseIntensity();

            try
            {
                if (eraseParams.EraseIntensity != null)
                {
                    int eraseIntensityPercent = (int)eraseParams.EraseIntensity.Value;
                    _theDevice.SetEraseIntensity(eraseIntensityPercent);
                }
                _theDevice.EraseTicketImpl();
            }
            finally
            {
                _theDevice.SetEraseIntensity(currentEraseIntensity);
            }
        }

        /// <summary>
        /// Erases with a warm-up retry loop around EraseTicketImpl. Only ThermoHeadWarmingUp
        /// triggers the dialog; every other OposDeviceException propagates.
        /// </summary>
        public TicketEraseResult EraseTicket(TicketEraseParams eraseParams)
        {
            TicketEraseResult result = new TicketEraseResult();

            bool preheatingEnabled = _theDevice.IsPreheatingEnabled();
            try
            {
                bool retry = false;
                do
                {
                    try
                    {
                        retry = false;
                        result = this.EraseTicketImpl(eraseParams);
                    }
                    catch (OposDeviceException ex)
                    {
                        if (ex.OposErrorCode == OposErrorCode.ThermoHeadWarmingUp)
                        {
                            // Warm-up is forced on while waiting. The finally block below puts
                            // back the preheating state read at entry, whether the erase succeeds
                            // or not.
                            _theDevice.EnablePrinterWarmUp(true);
                            DeviceException devEx = new DeviceException(DeviceErrorCode.DeviceWarmingUp, ex);
                            ErrorDetectedEventArgs args = new ErrorDetectedEventArgs(this, devEx, MessageBoxButtons.RetryCancel);

                            OnErrorDetected(args);

                            // Cancel and Retry both wait for the temperature (3500 is passed) and
                            // then erase again. Any other answer rethrows.
                            if (args.DialogResult == DialogResult.Cancel || args.DialogResult == DialogResult.Retry)
                            {
                                _theDevice.WaitUntilTemperatureStabilized(3500);
                                retry = true;
                                continue;
                            }
                            else
                            {
                                throw;
                            }
                        }
                        else
                        {
                            throw;
                        }
                    }
                }
                while (retry);
            }
            finally
            {
                _theDevice.EnablePrinterWarmUp(preheatingEnabled);
            }
            return result;
        }

        /// <summary>
        /// Gets the ticket positions available on this device.
        /// </summary>
        /// <returns></returns>
        public TicketPosition[] AvailablePositions
        {
            get { return _availableTicketPositions; }
        }

        /// <summary>
        /// Gets the position a ticket is ejected to by default.
        /// </summary>
        /// <returns></returns>
        public TicketPosition DefaultEjectPosition
        {
            // Eject() itself uses Front. Both positions lead to the same device eject.
            get { return TicketPosition.Manual; }
        }

        /// <summary>
        /// Feeds a ticket into the specified ticket position using the (configured) default timeout.
        /// </summary>
        /// <param name="source"></param>
        public void Feed(TicketPosition source)
        {
            int timeout = MyActiveConfig.ManualFeedTimeout;

            Feed(source, timeout);
        }

        public void Feed(TicketPosition source, int timeout)
        {
            bool isTicketPresent = false;
            // The loop checks before its first sleep, so a ticket already inside returns at once.
            // A timeout of zero still gets exactly one check.
            DateTime now = DateTime.Now;

            do
            {
                // Check If Ticket-Position is Internal
                if (this.IsTicketInPosition(TicketPosition.Internal))
                {
                    isTicketPresent = true;
                    break;
                }
                else
                {
                    // The device is polled every 44 ms until a ticket reaches the internal
                    // position or the timeout expires, in which case NoTicket is thrown.
                    System.Threading.Thread.Sleep(44);
                }
            }
            while (!TimeHelper.IsTimeExpired(now, timeout));

            if (!isTicketPresent)
            {
                throw new DeviceException(DeviceErrorCode.NoTicket);
            }
        }

        public void Feed(TicketFeedParams feedParams)
        {
            int timeout = MyActiveConfig.ManualFeedTimeout;

            // A FeedTimeout in the feed params overrides the configured ManualFeedTimeout.
            if (feedParams.FeedTimeout != null)
            {
                timeout = feedParams.FeedTimeout.Value;
            }

            Feed(feedParams.FeedPosition, timeout);
        }

        public void Eject()
        {
            Eject(TicketPosition.Front);
        }

        /// <summary>
        /// Ejects a ticket to a specified position
        /// </summary>
        /// <param name="ejectParams">
        /// Params
        /// Ticket manual print position only
        /// </param>
        public void Eject(TicketEjectParams ejectParams)
        {
            if (ejectParams == null)
            {
                throw new ArgumentNullException("ejectParams");
            }

            if (ejectParams.EjectPosition != null)
            {
                Eject(ejectParams.EjectPosition.Value);
            }
            else
            {
                Eject(TicketPosition.Front);
            }
        }

        /// <summary>
        /// Front and Manual both perform the same device eject. Any other destination throws
        /// MessageInvalidParameter, which the DeviceException catch below wraps as TicketEjectError
        /// with the original as inner exception.
        /// </summary>
        public void Eject(TicketPosition destination)
        {
            try
            {
                // Opos can eject ticket manual or front only
                switch (destination)
                {
                    case TicketPosition.Front:
                    case TicketPosition.Manual:
                        _theDevice.EjectTicket();
                        break;
                    default:
                        throw new DeviceException(
                            DeviceErrorCode.MessageInvalidParameter,
                            String.Format(CultureInfo.InvariantCulture, "Eject ticket: invalid destination ({0})", destination)
                            );
                }
            }
            catch (OposDeviceException ex)
            {
                throw new DeviceException(DeviceErrorCode.TicketEjectError, ex);
            }
            catch (DeviceException ex)
            {
                throw new DeviceException(DeviceErrorCode.TicketEjectError, ex);
            }
        }

        /// <summary>
        /// Determines whether the media is a ticket and is fed to the
        /// specified position
        /// </summary>
        /// <param name="position"></param>
        /// <returns></returns>
        public bool IsTicketInPosition(TicketPosition position)
        {
            bool isTicketInPosition = false;

            try
            {
                // Only the internal position can be sensed; every other position reports false.
                if (position == TicketPosition.Internal)
                {
                    isTicketInPosition = _theDevice.IsTicketInserted();
                }
            }
            catch (DeviceException)
            {
                throw;
            }

            return isTicketInPosition;
        }


        #endregion

        #region Helpers and misc

        public bool IsTicketInPosition(TicketPosition position, bool suppressException)
        {
            bool result = false;

            try
            {
                result = this.IsTicketInPosition(position);
            }
            catch (DeviceException)
            {
                // With suppressException set, a failed check simply counts as "no ticket there".
                if (!suppressException)
                {
                    throw;
                }
            }

            return result;
        }

        /// <summary>
        /// The first position found occupied ends the search. An empty list gives false.
        /// </summary>
        public bool IsTicketInPosition(IList<TicketPosition> positionList, bool suppressException)
        {
            bool result = false;

            foreach (TicketPosition position in positionList)
            {
                result = this.IsTicketInPosition(position, suppressException);

                if (result)
                {
                    break;
                }
            }

            return result;
        }

        /// <summary>
        /// Converts a hex string (two characters per byte) into a byte array.
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        protected static byte[] ConvertHexStringToByteArray(string str)
        {
            // An empty string is rejected with ArgumentNullException as well as null.
            if (string.IsNullOrEmpty(str))
            {
                throw new ArgumentNullException("str");
            }

            if (str.Length % 2 != 0)
            {
                throw new ArgumentOutOfRangeException("str", "String length must be a multiple of 2!");
            }

            // Two hex digits per byte, so "0AFF" gives { 0x0A, 0xFF }. Characters that are not hex
            // make Convert.ToByte throw a FormatException.
            byte[] result = new byte[str.Length / 2];

            for (int index = 0; index < str.Length / 2; index++)
            {
                result[index] = Convert.ToByte(str.Substring(index * 2, 2), 16);
            }

            return result;
        }

        #endregion

        #region IThermoEraser

        /// <summary>
        /// Gets the ticket positions where ticket/media the device can handle
        /// </summary>
        public TicketPosition[] SupportedTicketPositions
        {
            get { return _supportedTicketPositions; }
        }

        /// <summary>
        /// Gets the warm up state in percent [0..100]
        /// (100% = maxState, 0% minState)
        /// </summary>
        public int WarmUpState
        {
            get
            {
                // The device value is integer-divided by 10, so 1000 gives 100 and 995 gives 99.
                int state = _theDevice.GetPreheatState();
                return state / 10;
            }
        }


        /// <summary>
        /// Determines whether warm up is enabled or not
        /// </summary>
        /// <returns></returns>
        public bool IsWarmUpEnabled()
        {
            return _theDevice.IsPreheatingEnabled();
        }

        /// <summary>
        /// Changes the device warm-up setting directly. EraseTicket and ProduceNowImpl restore
        /// their own entry state afterwards.
        /// </summary>
        public void SetWarmUpEnabled(bool enable)
        {
            _theDevice.EnablePrinterWarmUp(enable);
        }
        #endregion

        #region I T i c k e t P r o d u c e r

        private void AssignNewProductionContext(OposProductionContext productionContext)
        {
            lock (_productionContextSynchronizer)
            {
                _productionContext = productionContext;
            }
        }

        private void ClearProductionContext()
        {
            lock (_productionContextSynchronizer)
            {
                _productionContext.Imprint = null;
                _productionContext.BarcodeBlocks.Clear();
                _productionContext = null;
            }
        }

        /// <summary>
        /// Determines whether a ticket production is running.
        /// </summary>
        /// <returns></returns>
        public bool InProductionMode()
        {
            bool result;

            lock (_productionContextSynchronizer)
            {
                // A non-null context is the sole marker of production mode. All access goes
                // through _productionContextSynchronizer.
                result = _productionContext != null;
            }

            return result;
        }

        private OposProductionContext ProductionContext
        {
            get
            {
                lock (_productionContextSynchronizer)
                {
                    return _productionContext;
                }
            }
        }

        /// <summary>
        /// Starts a ticket production using the specified params.
        /// </summary>
        /// <param name="prodParamsList"></param>
        public void InitializeTicketProduction(params ProductionParamsBase[] prodParamsList)
        {
            // Params are sorted by runtime type. For each type the last one in the list wins, null
            // entries and unknown types are ignored, and any type not supplied gets a default
            // instance.
            if (prodParamsList == null)
            {
                throw new ArgumentNullException("prodParamsList", "production params must not be a null reference!");
            }

            // Only one production may run at a time. FinalizeTicketProduction must be called
            // before a new one is started.
            if (InProductionMode())
            {
                throw new InvalidOperationException("a ticket production is still running!");
            }

            ProductionParams productionParams = new ProductionParams();
            DataCarrierWriteParams writeParams = new DataCarrierWriteParams();
            TicketPrintParams printParams = new TicketPrintParams();
            TicketEraseParams eraseParams = new TicketEraseParams();

            foreach (ProductionParamsBase prodParams in prodParamsList)
            {
                if (prodParams is ProductionParams)
                {
                    productionParams = (ProductionParams)prodParams;
                }
                else if (prodParams is DataCarrierWriteParams)
                {
                    writeParams = (DataCarrierWriteParams)prodParams;
                }
                else if (prodParams is TicketPrintParams)
                {
                    printParams = (TicketPrintParams)prodParams;
                }
                else if (prodParams is TicketEraseParams)
                {
                    eraseParams = (TicketEraseParams)prodParams;
                }
            }

            // From here on InProductionMode is true. Printing and barcode calls then buffer their
            // data into this context instead of printing immediately.
            OposProductionContext ctx = new OposProductionContext(productionParams, writeParams, printParams, eraseParams);
            AssignNewProductionContext(ctx);
        }

        /// <summary>
        /// Produces the ticket of the running production.
        /// </summary>
        public void ProduceNow()
        {
            // Nothing happens, and nothing is thrown, when no production is running or no ticket
            // is at the internal position.
            if (InProductionMode())
            {
                OposProductionContext ctx = this.ProductionContext;

                if (IsTicketInPosition(TicketPosition.Internal))
                {
                    // The intensity from the production's print params applies to this print only.
                    // The previous device intensity is restored in finally.
                    int currentPrintIntensity = _theDevice.GetPrintIntensity();

                    try
                    {
                        TicketPrintParams printParams = ctx.PrintParams;

                        if (printParams != null && printParams.PrintIntensity != null)
                        {
                            int printIntensityPercent = (int)printParams.PrintIntensity.Value;
                            _theDevice.SetPrintIntensity(printIntensityPercent);
                        }

                        ProduceNowImpl(ctx);
                    }
                    finally
                    {
                        _theDevice.SetPrintIntensity(currentPrintIntensity);
                    }
                }
            }
        }

        /// <summary>
        /// Prints the prepared buffer, retrying for as long as the head reports ThermoHeadWarmingUp
        /// and the user answers Retry or Cancel. Any other error code propagates unchanged.
        /// </summary>
        private void ProduceNowImpl(OposProductionContext context)
        {
            bool preheatingEnabled = _theDevice.IsPreheatingEnabled();

            try
            {
                bool retry = false;
                do
                {
                    try
                    {
                        retry = false;
                        _theDevice.PrintBWBufferImpl();
                    }
                    catch (OposDeviceException ex)
                    {
                        if (ex.OposErrorCode != OposErrorCode.ThermoHeadWarmingUp)
                        {
                            throw;
                        }

                        DeviceException devEx = new DeviceException(DeviceErrorCode.DeviceWarmingUp, ex);
                        ErrorDetectedEventArgs args = new ErrorDetectedEventArgs(this, devEx, MessageBoxButtons.RetryCancel);

                        OnErrorDetected(args);

                        // Both Retry and Cancel lead to another attempt. Any other dialog answer
                        // rethrows the original warming-up exception.
                        if (args.DialogResult != DialogResult.Retry && args.DialogResult != DialogResult.Cancel)
                        {
                            throw;
                        }

                        //
                        // restore the print buffer
                        //
                        if (_productionContext.Imprint != null)
                        {
                            _theDevice.UpdateBWBuffer(_productionContext.Imprint);
                        }

                        // Barcodes are redrawn after the imprint, in the order they were recorded
                        // by SendBarcodeLayer during the production.
                        foreach (OposBarcodeBlock barcodeBlock in _productionContext.BarcodeBlocks)
                        {
                            _theDevice.DrawBarcode(barcodeBlock);
                        }

                        // Warm-up is switched off before the next attempt. The finally block
                        // restores the setting that was in effect when this method was entered.
                        _theDevice.EnablePrinterWarmUp(false);
                        retry = true;
                    }
                }
                while (retry);
            }
            finally
            {
                _theDevice.EnablePrinterWarmUp(preheatingEnabled);
            }
        }

        /// <summary>
        /// Finishes the running ticket production.
        /// </summary>
        public void FinalizeTicketProduction()
        {
            // Drops the stored imprint and barcode blocks, so a failed print can no longer be
            // rebuilt after this call. It also ends production mode.
            ClearProductionContext();
        }

        #endregion

        #endregion

        #region B L L 4   D A T A - C A R R I E R   F U N C T I O N S
        #region I n t e r f a c e   I B l l 4 D e v i c e

        /// <summary>
        /// Clears the permission table
        /// </summary>
        public void ClearPermissionTable()
        {
            _theDevice.Bll4Device.ClearPermissionTable();
        }

        /// <summary>
        /// Replaces the permission table of the underlying device using the
        /// specified new table
        /// </summary>
        /// <param name="table"></param>
        public void SetPermissionTable(Bll4PermissionTable table)
        {
            // Unlike ApplyPermissionTable, the device table is cleared first, so only the given
            // entries remain.
            _theDevice.Bll4Device.ClearPermissionTable();
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        /// <summary>
        /// Adds the specified new permission table entries to the 
        /// permission table of the underlying device.
        /// </summary>
        /// <param name="table"></param>
        public void ApplyPermissionTable(Bll4PermissionTable table)
        {
            // Entries are added on top of the existing device table without clearing it.
            _theDevice.Bll4Device.SetPermissionTable(table);
        }

        #endregion

        #region I n t e r f a c e   I B l l 4 B l l ChipId's

        /// <summary>
        /// Clears the Chip Id collection.
        /// </summary>
        public void ClearChipIds()
        {
            _theDevice.Bll4Device.ClearChipIds();
        }

        /// <summary>
        /// Sets the Chip Ids using the specified new array.
        /// </summary>
        /// <param name="chipIds"></param>
        public void SetChipIds(params int[] chipIds)
        {
            // Passes the ids straight to SpecifyChipIds, as ApplyChipIds does.
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }

        /// <summary>
        /// Adds the specified new Chip Ids to the collection of supported BLL4 Ids.
        /// </summary>
        public void ApplyChipIds(params int[] chipIds)
        {
            _theDevice.Bll4Device.SpecifyChipIds(chipIds);
        }

        #endregion

        #region I n t e r f a c e   I B l l 4 D a t a C a r r i e r A c c e s s

        public uint GetId()
        {
            return _bll4DataCarrierAccess.GetId();
        }

        public byte[] SendIsoCommand(byte[] isoCommand)
        {
            return _bll4DataCarrierAccess.SendIsoCommand(isoCommand);
        }

        public Bll4.TransactionCounter ReadTransactionCounter(Bll4.ReadUnit antenna)
        {
            return _bll4DataCarrierAccess.ReadTransactionCounter(antenna);
        }

        public Bll4.OnlineId ReadOnlineId(Bll4.ReadUnit antenna, Bll4.OnlineIdReadFlags options)
        {
            return _bll4DataCarrierAccess.ReadOnlineId(antenna, options);
        }

        public PhysicalCardDataCollection ReadCardData(Bll4.ReadUnit antenna, Bll4.ReadFlags options)
        {
            return _bll4DataCarrierAccess.ReadCardData(antenna, options);
        }

        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
        {
            return _bll4DataCarrierAccess.ReadCardData(cardDatas);
        }

        public Bll4.FreeSpaceDirectory ReadFreeSpaceDirectory(uint chipId, ulong serialNumber, Bll4.ReadUnit readUnit)
        {
            return _bll4DataCarrierAccess.ReadFreeSpaceDirectory(chipId, serialNumber, readUnit);
        }

        public Bll4.FreeSpaceLayer ReadFreeSpaceLayer(Bll4.FreeSpaceDirectory directory, Bll4.FreeSpaceDirectoryEntry directoryEntry)
        {
            return _bll4DataCarrierAccess.ReadFreeSpaceLayer(directory, directoryEntry);
        }

        public void WriteLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, int layerNumber, DateTime? expirationDate, byte[] layerData)
        {
            _bll4DataCarrierAccess.WriteFreeSpaceLayer(directory, directoryFlags, layerNumber, expirationDate, layerData);
        }

        [SuppressMessage("Microsoft.Naming", "CA1726:UsePreferredTerms", MessageId = "Flags")]
        public int CreateLayer(Bll4.FreeSpaceDirectory directory, byte directoryFlags, DateTime? expirationDate, byte[] layerData)
        {
            return _bll4DataCarrierAccess.CreateFreeSpaceLayer(directory, directoryFlags, expirationDate, layerData);
        }

        public void DeleteLayer(Bll4.FreeSpaceDirectory directory, int layerNumber)
        {
            _bll4DataCarrierAccess.DeleteFreeSpaceLayer(directory, layerNumber);
        }

        public Bll4.Directory ReadDirectory(Bll4.ReadUnit antenna)
        {
            return _bll4DataCarrierAccess.ReadDirectory(antenna);
        }

        public Bll4.Layer ReadLayer(Bll4.Directory directory, int layerNumber)
        {
            return _bll4DataCarrierAccess.ReadLayer(directory, layerNumber);
        }

        public void WriteLayer(Bll4.Directory directory, int layerNumber, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            _bll4DataCarrierAccess.WriteTorvoZoLayer(directory, layerNumber, applicationNumber, companyNumber, layerData, writeFlags);
        }

        public int CreateLayer(Bll4.Directory directory, int applicationNumber, int companyNumber, Bll4.LayerData layerData, Bll4.WriteFlags writeFlags)
        {
            return _bll4DataCarrierAccess.CreateTorvoZoLayer(directory, applicationNumber, companyNumber, layerData, writeFlags);
        }

        public void DeleteLayer(Bll4.Directory directory, int layerNumber)
        {
            _bll4DataCarrierAccess.DeleteTorvoZoLayer(directory, layerNumber);
        }

        #endregion

        #endregion
      }
}
