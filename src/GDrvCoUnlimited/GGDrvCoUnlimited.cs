using System;
using System.IO;
using System.Linq;
using GBasic;

using GDevice;
using GKDLibCS;
using GSDControl;
using GSDKeyD;
using SelraLia;
using TorvoZo.Communications;
using TorvoZo.Devices;
using static TorvoZo.Devices.Co460;
using static GDevice.GDeclaration;
using TransportOptions = TorvoZo.Devices.Co460.TransportOptions;

namespace GDrvCoUnlimited
{
    /// <summary>
    /// Driver of the Coder Unlimited (Co460): each request takes a ticket from its paper source,
    /// codes the keycard through the access control (GSDKeyD) and ejects it. The coder is the USB
    /// device that Printer.Param names ("USB,<serial number>", or "USB," for the first one).
    /// </summary>
    public class GGDrvCoUnlimited : GPrinterDriver, IFirmwareUpdatable
    {
        internal Co460 co460;
        internal GConfig _config = new GConfig();
        private GParam _param = new GParam();
        private Utilisation _utilisation;
        private PaperSourceMgr _paperSourceMgr;
        private bool _bBatch;
        private int _firmwareProgress;

        public GGDrvCoUnlimited(GPrinter printer) : base(printer)
        {
        }

        public override bool Init(bool bBatch, ref string errorMsg)
        {
            bool notFound = false;
            string message = "";
            _bBatch = bBatch;
            if (!GGlobal.GB.Init() || !GGlobal.GDev.Init() || !GGlobal.GGSDC.Init() || !GGlobal.GU.Init())
                return false;

            _config.Init(GGlobal.GB.GLocalPath + "\\LocalIni\\GDrvCoUnlimited.ini");
            if (!_config.ReadString("Database", "Message", "Message\\GMGDrvCoUnlimited.mdb", ref message, ref notFound))
            {
                errorMsg = GGBasic.MessageForInit(GGBasic.EInitMessages.EIMConfigError) + " GDrvCoUnlimited.ini";
                return false;
            }
            if (!GGlobal.MMessage.Init(GGlobal.GB.G7Path + "\\" + message))
            {
                errorMsg = GGBasic.MessageForInit(GGBasic.EInitMessages.EIMMessageError) + " GDrvCoUnlimited";
                return false;
            }
            _param = new GParam(_config);

            // "USB,<serial number>" names the coder; "USB," takes the first one present.
            string[] param = Printer.Param.Split(',');
            string device = param.Length > 1 ? param[1].Trim() : "";
            if (device == "")
            {
                USBDevInfo[] present = USBDevInfo.FindUSBDevices(Printer.PrinterType.DriverGuid, Printer.PrinterType.VendorId, Printer.PrinterType.ProductId);
                if (present.Length > 0)
                    device = present[0].DeviceId;
            }
            CoderUnlimitedConfig coder = new CoderUnlimitedConfig();
            coder.DeviceSerialNumber = device;
            co460 = new Co460(CommunicationFactory.CreateCommunicationStack(coder.CommConfigs));
            co460.FirmwareUpdateChanged += (sender, e) => _firmwareProgress = e.UpdateProgress;
            // The cut of the printer cuts the fanfold tickets of a batch.
            _paperSourceMgr = new PaperSourceMgr(this, Printer.cut != 0);
            return true;
        }

        /// <summary>
        /// Connects the coder (up to retries tries) unless it is connected, then reads its units
        /// and sends it the settings. Throws the error of the last try.
        /// </summary>
        private void Connect(int retries)
        {
            if (co460.ConnectionState == ConnectionState.Connected)
                return;
            for (int i = 1; ; i++)
            {
                try
                {
                    co460.Connect();
                    break;
                }
                catch (Exception ex)
                {
                    GGlobal.Trace(TraceLevel.Error, "Connect Co460 " + Printer.Param + ": " + ex.Message);
                    if (i >= retries) throw;
                }
            }
            _utilisation = co460.GetUtilisation();
            SendConfiguration(_param);
        }

        /// <summary>The status of the connection (up to retries tries), ERSSuccess when connected.</summary>
        public DevStatusAndInfo ConnectCo460(int retries)
        {
            try
            {
                Connect(retries);
            }
            catch (Exception ex)
            {
                return new DevStatusAndInfo(ex);
            }
            return new DevStatusAndInfo(ERequestStatus.ERSSuccess);
        }

        /// <summary>Connects the coder and readies its chip unit; throws when either fails.</summary>
        public void ConnectCoder(int retries)
        {
            Connect(retries);
            co460.InitBll4();
        }

        public override ERequestStatus GetStatus()
        {
            return ConnectCo460(1).Code;
        }

        /// <summary>
        /// Codes one keycard per call: NumberOfPrinted grows by one and the status stays
        /// Processing. Specimens touch no card and count the whole quantity at once.
        /// </summary>
        public override ERequestStatus Edit(GRequest Request, ref string StringToPrint)
        {
            StringToPrint = "";
            Request.Status = ERequestStatus.EWriting;
            Request.UpdateInProcess();
            if (Request.IsSpecimen)
            {
                Request.NumberOfPrinted = Request.Quantity;
                Request.Status = ERequestStatus.ERSSuccess;
            }
            else
            {
                try
                {
                    ConnectCoder(1);
                    _paperSourceMgr.GetTicket(Request.PaperSource, Request.BatchNumOrder, Request.BatchQuantity, false);
                    using (BLLCo460 bll = new BLLCo460(co460))
                    {
                        EncodeKeycardResponseView response = GKDEncode.ACEncodeKeycard(bll, Request, _param.AutoRecycle, _param.DeleteExpiredLevels, false, _bBatch);
                        if (response != null && response.Value)
                        {
                            Request.NumberOfPrinted += 1;
                            Request.Status = ERequestStatus.Processing;
                        }
                    }
                    Eject();
                }
                catch (Exception ex)
                {
                    DevStatusAndInfo.UpdateRequestWithException(Request, ex);
                }
            }
            Request.UpdateInProcess();
            return Request.Status;
        }

        /// <summary>On success the whole quantity counts as done.</summary>
        public override ERequestStatus Cancel(GRequest Request)
        {
            try
            {
                ConnectCoder(1);
                _paperSourceMgr.GetTicket(Request.PaperSource, 1, 1, false);
                using (BLLCo460 bll = new BLLCo460(co460))
                {
                    if (GKDEncode.ACCancelKeycard(bll, Request, false))
                    {
                        Request.Status = ERequestStatus.CanceledTicket;
                        Request.NumberOfPrinted = Request.Quantity;
                    }
                }
                Eject();
            }
            catch (Exception ex)
            {
                DevStatusAndInfo.UpdateRequestWithException(Request, ex);
            }
            Request.UpdateInProcess();
            return Request.Status;
        }

        private void Eject()
        {
            co460.Transport(TransportPosition.In, TransportPosition.Out, _param.HiSpeedEject ? TransportOptions.FastRetract : TransportOptions.None);
        }

        public override bool ConfigureAndTest(bool allowConfig)
        {
            using (frmConfigAndTest dlg = new frmConfigAndTest(this, allowConfig))
                dlg.ShowDialog();
            _param = new GParam(_config);
            return true;
        }

        public override void Dispose()
        {
            if (co460 != null)
                co460.Disconnect();
        }

        /// <summary>
        /// True when the coder's units masked with mask are exactly bits; with one argument, when
        /// all of bits are there. Nothing is present before the coder is connected.
        /// </summary>
        public bool IsPresent(UtilisationBits bits, UtilisationBits mask)
        {
            return _utilisation != null && (_utilisation.Bits & mask) == bits;
        }

        public bool IsPresent(UtilisationBits bits)
        {
            return IsPresent(bits, bits);
        }

        public bool IsBarCodeReaderPresent
        {
            get { return IsPresent(UtilisationBits.BarcodeReader1) || IsPresent(UtilisationBits.BarcodeReader2); }
        }

        public bool IsCoderUnlimited1Sor3S
        {
            get { return Printer.PrinterTypeCode == EPrinterType.EPTCoUnlimited1S || Printer.PrinterTypeCode == EPrinterType.EPTCoUnlimited3S; }
        }

        /// <summary>Firmware version, serial number and units of the connected coder.</summary>
        public string GetVersionString()
        {
            co460.RefreshVersionInformation();
            return string.Format("Co460 {0} - {1} - {2}", co460.Version, co460.SerialNumber, _utilisation == null ? "" : _utilisation.Bits.ToString());
        }

        public void RescanUtilisation()
        {
            co460.RescanUtilisation();
            _utilisation = co460.GetUtilisation();
        }

        /// <summary>Sends the reading and ejection settings to the coder.</summary>
        public void SendConfiguration(GParam param)
        {
            Configuration configuration = co460.GetConfiguration();
            if (param.ReadInfraredBarCode)
                configuration.BarcodeFilter |= BarcodeFilter.UseInfrared;
            else
                configuration.BarcodeFilter &= ~BarcodeFilter.UseInfrared;
            if (param.HiSpeedEject)
                configuration.TransportOptions |= (byte)TransportOptions.FastRetract;
            else
                configuration.TransportOptions &= unchecked((byte)~TransportOptions.FastRetract);
            co460.SetConfiguration(configuration);
        }

        /// <summary>Erases the thermo-rewrite ticket at In and moves it to target.</summary>
        public void EraseTicketThermoRewrite(GData.PrintParameters pp, TransportPosition target)
        {
            co460.StartTicketDataDownload(TransportPosition.In, target, SensorFlags.None, PrintOptions.ClearBuffer);
            co460.WriteCard(SensorFlags.None, CodingOptions.TrwClear, CodingErrorOption.Normal, pp.HeatingTime, pp.Pressure, pp.EraseTime);
        }

        public string GetFirmwareFilenameFilter()
        {
            return "(*.hex)|*.hex";
        }

        #region IFirmwareUpdatable

        /// <summary>The firmware files of the coder's update directory; Nothing when there is none.</summary>
        public GFirmwareUpdate[] QueryFirmwareUpdates()
        {
            _firmwareProgress = 0;
            string directory = Printer.PrinterType.GetFirmwareUpdateDirectory();
            if (string.IsNullOrEmpty(directory) || !System.IO.Directory.Exists(directory))
                return null;
            GFirmwareUpdate[] updates = System.IO.Directory.GetFiles(directory, "*.hex").Select(f => new GFirmwareUpdate(f)).ToArray();
            return updates.Length == 0 ? null : updates;
        }

        public bool ApplyFirmwareUpdate(GFirmwareUpdate firmwareUpdate)
        {
            _firmwareProgress = 0;
            try
            {
                Connect(1);
                co460.UpdateFirmwareMain(firmwareUpdate.Filename);
            }
            catch (Exception ex)
            {
                GGlobal.Trace(TraceLevel.Error, "ApplyFirmwareUpdate Error: " + ex.Message);
                return false;
            }
            return true;
        }

        public FirmwareUpdateProgress GetFirmwareUpdateProgress()
        {
            return new FirmwareUpdateProgress(_firmwareProgress, FirmwareDownloadStateEnum.Start);
        }

        #endregion
    }
}
