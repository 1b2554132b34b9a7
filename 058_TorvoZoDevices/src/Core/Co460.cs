using System;
using System.Collections.Generic;
using System.Drawing;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Low-level Co460 device (Coder Unlimited / Coder Basic): ticket transport, printing, magnetic
    /// and barcode coding; its chip unit is a BLL4 module on the same link.
    /// </summary>
    public partial class Co460 : BaseDevice
    {
        private Co460Bll4Device _bll4Device;

        private Co460()
        {
        }

        public Co460(Communication comm)
            : base(comm)
        {
            // The chip unit shares this device's Synchronizer, so its traffic and the coder
            // commands never interleave.
            _bll4Device = new Co460Bll4Device(new Cox70TxIO(comm), Synchronizer);
        }

        /// <summary>Gets the BLL4 chip unit of the coder.</summary>
        public Co460Bll4Device Bll4Device
        {
            get { return _bll4Device; }
        }

        protected override DeviceTypeInformation CreateTypeInformation()
        {
            return new DeviceTypeInformation("Co460", "Main", "Co460");
        }

        protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
        {
            List<SerialNumberInfo> serialNumberInfoCollection = new List<SerialNumberInfo>();
            if (!string.IsNullOrEmpty(SerialNumber))
                serialNumberInfoCollection.Add(new SerialNumberInfo("Co460", "Main", SerialNumber));
            return serialNumberInfoCollection;
        }

        protected override IList<VersionInfo> CreateVersionInfoCollection()
        {
            List<VersionInfo> versionInfoCollection = new List<VersionInfo>();
            if (Version != null && Version != new Version(0, 0, 0))
                versionInfoCollection.Add(new VersionInfo("Co460", "Main", BoardId, "Appl", Version));
            return versionInfoCollection;
        }

        /// <summary>Which card is at each ticket position of the coder (NoCard: none).</summary>
        public class CardPositions
        {
            public CardType Slot { get; set; }
            public CardType ReadPos { get; set; }
            public CardType Leporello1 { get; set; }
            public CardType Leporello2 { get; set; }
            public CardType ParkPosition1 { get; set; }
            public CardType ParkPosition2 { get; set; }

            /// <summary>True when a ticket lies in the read position.</summary>
            public static bool IsTicketInReadPosition(CardPositions positions)
            {
                return positions != null && positions.ReadPos != CardType.NoCard;
            }

            /// <summary>True when a ticket lies in the slot.</summary>
            public static bool IsTicketInSlotPosition(CardPositions positions)
            {
                return positions != null && positions.Slot != CardType.NoCard;
            }

            /// <summary>True when a ticket lies in the fanfold position 1.</summary>
            public static bool IsTicketInLeporello1Position(CardPositions positions)
            {
                return positions != null && positions.Leporello1 != CardType.NoCard;
            }

            /// <summary>True when a ticket lies in the fanfold position 2.</summary>
            public static bool IsTicketInLeporello2Position(CardPositions positions)
            {
                return positions != null && positions.Leporello2 != CardType.NoCard;
            }
        }

        /// <summary>The units the coder is fitted with and its print resolution in dpi.</summary>
        public class Utilisation
        {
            public UtilisationBits Bits { get; set; }
            public int PrinterResolutionX { get; set; }
            public int PrinterResolutionY { get; set; }
        }

        /// <summary>Heating and fresh-air status: the ten values in the order the coder reports them.</summary>
        public class HeatingStatus
        {
            private readonly int[] _values;

            public HeatingStatus(params int[] values)
            {
                _values = values;
            }

            public int[] Values
            {
                get { return _values; }
            }
        }

        /// <summary>Settings of the last magnetic read.</summary>
        public class MagneticDataSettings
        {
            public int Samples { get; set; }
            public byte TimeFilter { get; set; }
            public byte Noise { get; set; }
            public byte SignalFilter { get; set; }
            public int ADTrigger { get; set; }
            public byte Speed { get; set; }
            public byte Acceleration { get; set; }
            public int Tracks { get; set; }
            public byte Track05 { get; set; }
            public byte Track16 { get; set; }
            public byte Track27 { get; set; }
            public byte Track38 { get; set; }
            public byte Track49 { get; set; }
        }

        /// <summary>Raw samples of the last magnetic read, from an offset.</summary>
        public class MagneticDataSample
        {
            public MagneticDataSample(int offset, byte[] sampleBytes)
            {
                Offset = offset;
                SampleBytes = sampleBytes;
            }

            public int Offset { get; private set; }
            public byte[] SampleBytes { get; private set; }
        }

        /// <summary>Kind of installation the coder is configured for.</summary>
        public enum Co460ConfigType
        {
            OEMCoder,
            SkiCoder,
            ParkCoder
        }

        /// <summary>The coder's configuration block.</summary>
        public class Configuration
        {
            public Co460ConfigType Co460ConfigType { get; set; }
            public byte TransportOptions { get; set; }
            public BarcodeFilter BarcodeFilter { get; set; }
            public byte EjectionDirection { get; set; }
            public byte BlockingFlags { get; set; }
            public byte StackerCleanInterval { get; set; }
        }

        /// <summary>Event data of an unsolicited message of the coder.</summary>
        public class AsyncMessageEventArgs : EventArgs
        {
        }

        public class ErrorMessageEventArgs : AsyncMessageEventArgs
        {
            public ErrorMessageEventArgs(Exception exception)
            {
                Exception = exception;
            }

            public Exception Exception { get; private set; }
        }

        public class CardInsertedEventArgs : AsyncMessageEventArgs
        {
            public CardInsertedEventArgs(TransportPosition position)
            {
                Position = position;
            }

            public TransportPosition Position { get; private set; }
        }

        public class CardRemovedEventArgs : AsyncMessageEventArgs
        {
            public CardRemovedEventArgs(TransportPosition position)
            {
                Position = position;
            }

            public TransportPosition Position { get; private set; }
        }

        public class CardReadEventArgs : AsyncMessageEventArgs
        {
        }

        public class CardCodedEventArgs : AsyncMessageEventArgs
        {
        }

        public class InputChangedEventArgs : AsyncMessageEventArgs
        {
        }

        /// <summary>Commands of the Co460 protocol, named in mechanic errors.</summary>
        public enum DeviceCommand
        {
            Unknown
        }

        /// <summary>Step width of a manual ticket move.</summary>
        public enum TicketMovementStep
        {
            Small,
            Large
        }

        /// <summary>LED of the barcode scanner.</summary>
        public enum ScannerLedPosition
        {
            Top,
            Bottom
        }

        /// <summary>BarcodeDirection of the Co460 protocol.</summary>
        [Flags]
        public enum BarcodeDirection
        {
            BottomToTop = 0x1,
            Horizontal = 0x2,
            LeftToRight = 0x4,
            RightToLeft = 0x8,
            TopToBottom = 0x10,
            Vertical = 0x20
        }

        /// <summary>BarcodeFilter of the Co460 protocol.</summary>
        [Flags]
        public enum BarcodeFilter
        {
            IgnoreFixedBarcodeLength = 0x1,
            UseInfrared = 0x2
        }

        /// <summary>BitmapAttributes of the Co460 protocol.</summary>
        [Flags]
        public enum BitmapAttributes
        {
            None = 0
        }

        /// <summary>CardServiceCommands of the Co460 protocol.</summary>
        [Flags]
        public enum CardServiceCommands
        {
            Mifare = 0x1,
            TorvoZo = 0x2
        }

        /// <summary>CardType of the Co460 protocol.</summary>
        [Flags]
        public enum CardType
        {
            NoCard = 0,
            Unknown = 0x1
        }

        /// <summary>CleanOutOptions of the Co460 protocol.</summary>
        [Flags]
        public enum CleanOutOptions
        {
            None = 0,
            AllTickets = 0x1,
            MainTicketPathOnly = 0x2
        }

        /// <summary>CodingErrorOption of the Co460 protocol.</summary>
        [Flags]
        public enum CodingErrorOption
        {
            NoCheck = 0,
            Normal = NoCheck,
            StayInPosition = 0x1
        }

        /// <summary>CodingOptions of the Co460 protocol.</summary>
        [Flags]
        public enum CodingOptions
        {
            None = 0,
            Normal = None,
            CutOneCard = 0x1,
            CutTwoCards = 0x2,
            KeepBuffer = 0x4,
            PrepareNextCard = 0x8,
            TrwClear = 0x10,
            TrwMetamorphose = 0x20,
            Metamorphose = TrwMetamorphose,
            OneSided = 0x40,
            CutNoIssue = 0x80
        }

        /// <summary>Error of the Co460 protocol.</summary>
        [Flags]
        public enum Error
        {
            NO_ERROR = 0,
            KEY_EXTERNAL_ERROR = 0x1,
            KEY_INTERNAL_ERROR = 0x2
        }

        /// <summary>HeatingOption of the Co460 protocol.</summary>
        [Flags]
        public enum HeatingOption
        {
            FreshAirAutomatic = 0x1,
            FreshAirFan = 0x2,
            Heating = 0x4,
            HeatingAutomatic = 0x8
        }

        /// <summary>InputStatus of the Co460 protocol.</summary>
        [Flags]
        public enum InputStatus
        {
            Input1 = 0x1
        }

        /// <summary>OutputMode of the Co460 protocol.</summary>
        [Flags]
        public enum OutputMode
        {
            Closed = 0x1
        }

        /// <summary>OutputPort of the Co460 protocol.</summary>
        [Flags]
        public enum OutputPort
        {
            Output1 = 0x1
        }

        /// <summary>PrintOptions of the Co460 protocol.</summary>
        [Flags]
        public enum PrintOptions
        {
            None = 0,
            ClearBuffer = 0x1,
            KeepBuffer = 0x2,
            OverwriteBuffer = 0x4
        }

        /// <summary>RecordingType of the Co460 protocol.</summary>
        [Flags]
        public enum RecordingType
        {
            Unknown = 0,
            BarcodeCODE128 = 0x1,
            BarcodeCODE39 = 0x2,
            BarcodeEAN = 0x4,
            BarcodeI2of5 = 0x8,
            BarcodeI2of5L = 0x10,
            MagneticIso = 0x20,
            MagneticSD440 = 0x40,
            MagneticSD450 = 0x80,
            MagneticSchlumberger = 0x100
        }

        /// <summary>SensorFlags of the Co460 protocol.</summary>
        [Flags]
        public enum SensorFlags
        {
            None = 0,
            CrossWiseBarcodeReader = 0x1,
            ExternalBllAntenna = 0x2,
            InternalBllAntenna = 0x4,
            LengthWiseBarcodeReader = 0x8,
            MagneticHICO = 0x10,
            MagneticReader = 0x20,
            MagneticStandard = 0x40,
            AllBarcodeReaders = CrossWiseBarcodeReader | LengthWiseBarcodeReader,
            AllBllAntenna = InternalBllAntenna | ExternalBllAntenna,
            BarcodeReader = AllBarcodeReaders
        }

        /// <summary>TicketSide of the Co460 protocol.</summary>
        [Flags]
        public enum TicketSide
        {
            Back = 0x1,
            Front = 0x2
        }

        /// <summary>TransportOptions of the Co460 protocol.</summary>
        [Flags]
        public enum TransportOptions
        {
            None = 0,
            CutOneCard = 0x1,
            FastRetract = 0x2,
            PrepareNextCard = 0x4,
            Leporello = 0x8,
            Normal = None,
            AsLeporello = Leporello
        }

        /// <summary>TransportPosition of the Co460 protocol.</summary>
        [Flags]
        public enum TransportPosition
        {
            Unknown = 0,
            CardTower1 = 0x1,
            CardTower2 = 0x2,
            CardTower3 = 0x4,
            External = 0x8,
            Internal = 0x10,
            Leporello1 = 0x20,
            Leporello2 = 0x40,
            ParkPosition1 = 0x80,
            ParkPosition2 = 0x100,
            Retract = 0x200,
            Slot = 0x400,
            SlotEject = 0x800,
            RecycleUp = 0x1000,
            Invalid = 0x2000,
            // The names of the driver (031): stackers, fanfold pages, front, inside and out.
            None = Unknown,
            In = Internal,
            Out = SlotEject,
            FromFront = External,
            Stack1 = CardTower1,
            Stack2 = CardTower2,
            Stack3 = CardTower3,
            ToStackerA = CardTower1,
            ToStackerB = CardTower2,
            ToStackerC = CardTower3,
            Paper1 = Leporello1,
            Paper2 = Leporello2,
            ToLeporello1 = Leporello1,
            ToLeporello2 = Leporello2
        }

        /// <summary>UtilisationBits of the Co460 protocol.</summary>
        [Flags]
        public enum UtilisationBits
        {
            BarcodeDiode1 = 0x1,
            BarcodeDiode2 = 0x2,
            BarcodeReader1 = 0x4,
            BarcodeReader2 = 0x8,
            BllAntennaExtern = 0x10,
            BllAntennaIntern = 0x20,
            Cutter = 0x40,
            Diverter = 0x80,
            Leporello1 = 0x100,
            Leporello2 = 0x200,
            MagnetHead1 = 0x400,
            MagnetHead2 = 0x800,
            ParkPosition1 = 0x1000,
            ParkPosition2 = 0x2000,
            PrintHead = 0x4000,
            TicketTower1 = 0x8000,
            // Three towers include the bit of the first: masked with TicketTower3, one tower
            // gives TicketTower1 and three give TicketTower3.
            TicketTower3 = 0x18000,
            ValidationHoleDetector = 0x20000,
            AllKnownComponents = 0x3FFFF,
            RecycleUpper = 0x40000,
            Coder = BllAntennaIntern,
            Printer1 = Leporello1,
            Printer2 = Leporello2,
            Stack1 = TicketTower1,
            Stack3 = TicketTower3
        }
    }
}

namespace TorvoZo.Devices
{
    // The Co460 command set (message codes and layouts) is not part of this build: connecting
    // opens the link and then fails, so no command is ever sent.
    public partial class Co460
    {
        public override bool IsAlive()
        {
            return false;
        }

        public override void Connect()
        {
            lock (Synchronizer)
            {
                if (ConnectionState == ConnectionState.Connected)
                    return;
                Communication.Connect();
                Communication.Disconnect();
                SetConnectionState(ConnectionState.Failed);
                throw new DeviceException(DeviceErrorCode.DeviceConnectError,
                    new NotSupportedException("Co460 command set is not available in this build"));
            }
        }

        public override void Disconnect()
        {
            lock (Synchronizer)
            {
                try
                {
                    Communication.Disconnect();
                }
                finally
                {
                    SetDeviceState(DeviceState.Unknown);
                    SetConnectionState(ConnectionState.Disconnected);
                    ResetVersionInformation();
                }
            }
        }
    }
}

namespace TorvoZo.Devices
{
    // Commands of the Co460 protocol: their message codes and layouts are not part of this
    // build, so each says so after its argument checks.
    public partial class Co460
    {
        public event EventHandler<AsyncMessageEventArgs> AsyncMessage;
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        private static NotSupportedException CommandNotAvailable(string command)
        {
            return new NotSupportedException("Co460 command '" + command + "' is not available in this build");
        }

        /// <summary>The units of the coder, as last read.</summary>
        public Utilisation Utilization
        {
            get { throw CommandNotAvailable("GetUtilisation"); }
        }

        /// <summary>
        /// The imprint as 1 bit per pixel rows, most significant bit first; a set bit prints
        /// (a pixel darker than half brightness).
        /// </summary>
        public static byte[] GetLayoutBits(Image imprint, out int bytesPerLine)
        {
            if (imprint == null)
                throw new ArgumentNullException("imprint");
            Bitmap bitmap = imprint as Bitmap ?? new Bitmap(imprint);
            bytesPerLine = (bitmap.Width + 7) / 8;
            byte[] bits = new byte[bytesPerLine * bitmap.Height];
            for (int y = 0; y < bitmap.Height; y++)
                for (int x = 0; x < bitmap.Width; x++)
                {
                    if (bitmap.GetPixel(x, y).GetBrightness() < 0.5f)
                        bits[y * bytesPerLine + x / 8] |= (byte)(0x80 >> (x % 8));
                }
            return bits;
        }

        public void RefreshVersionInformation() { throw CommandNotAvailable("GetVersion"); }
        public string GetSubDeviceVersionString(int subDeviceId) { throw CommandNotAvailable("GetSubDeviceVersion"); }
        public void InitPrinter() { throw CommandNotAvailable("InitPrinter"); }
        public void InitBll4() { throw CommandNotAvailable("InitBll4"); }
        public void EnableExtendedCommands(string activationKey) { throw CommandNotAvailable("EnableExtendedCommands"); }
        public Configuration GetConfiguration() { throw CommandNotAvailable("GetConfiguration"); }
        public void SetConfiguration(Configuration configuration) { throw CommandNotAvailable("SetConfiguration"); }
        public void SetDateTime(DateTime dateTime) { throw CommandNotAvailable("SetDateTime"); }
        public void SetInputMode(byte[] timings) { throw CommandNotAvailable("SetInputMode"); }
        public InputStatus GetInputStatus() { throw CommandNotAvailable("GetInputStatus"); }
        public void SetOutput(OutputPort port, OutputMode mode, int duration, bool inverted) { throw CommandNotAvailable("SetOutput"); }
        public Utilisation GetUtilisation() { throw CommandNotAvailable("GetUtilisation"); }
        public void RescanUtilisation() { throw CommandNotAvailable("RescanUtilisation"); }
        public CardPositions GetCardPositions() { throw CommandNotAvailable("GetCardPositions"); }
        public void Transport(TransportPosition source, TransportPosition target, TransportOptions options) { throw CommandNotAvailable("Transport"); }
        public void Transport(TransportPosition source, TransportPosition target) { Transport(source, target, TransportOptions.None); }
        public void CleanOut(TransportPosition target) { throw CommandNotAvailable("CleanOut"); }
        public void CleanOut(TransportPosition target, CleanOutOptions options) { throw CommandNotAvailable("CleanOut"); }
        public void StartCleaningCycle() { throw CommandNotAvailable("StartCleaningCycle"); }
        public void MoveTicket(float velocity, float distance) { throw CommandNotAvailable("MoveTicket"); }
        public void MoveTicketExt(float velocity, float distance) { throw CommandNotAvailable("MoveTicketExt"); }
        public void MoveTicketForward(TicketMovementStep step) { throw CommandNotAvailable("MoveTicketForward"); }
        public void MoveTicketBackward(TicketMovementStep step) { throw CommandNotAvailable("MoveTicketBackward"); }
        public void OpenShutter() { throw CommandNotAvailable("OpenShutter"); }
        public void CloseShutter() { throw CommandNotAvailable("CloseShutter"); }
        public PhysicalCardDataCollection ReadCardData(TransportPosition source, SensorFlags sensors, Bll4.ReadFlags readFlags) { throw CommandNotAvailable("ReadCardData"); }
        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas) { throw CommandNotAvailable("ReadCardData"); }
        public void StartTicketDataDownload(TransportPosition source, TransportPosition target, SensorFlags sensors, PrintOptions options) { throw CommandNotAvailable("StartTicketDataDownload"); }
        public void WriteCard(SensorFlags sensors, CodingOptions options, CodingErrorOption errorOption, int printIntensity, int printPressure, int eraseIntensity) { throw CommandNotAvailable("WriteCard"); }
        public void WriteCard(SensorFlags sensors, CodingOptions options, CodingErrorOption errorOption, int printSpeed, int printHeadPressure) { throw CommandNotAvailable("WriteCard"); }
        public void SetBitmapData(int x, int y, int width, int height, int color, BitmapAttributes attributes, byte[] data) { throw CommandNotAvailable("SetBitmapData"); }
        public void RestrictGraphicsArea(int fromRow, int toRow) { throw CommandNotAvailable("RestrictGraphicsArea"); }
        public void DrawLine(Point from, Point to) { throw CommandNotAvailable("DrawLine"); }
        public void DrawTestPattern(byte cardNumber) { throw CommandNotAvailable("DrawTestPattern"); }
        public void SetBarcodeData(Co460BarcodeBlock barcode) { throw CommandNotAvailable("SetBarcodeData"); }
        public void SetKeycardData(byte[] data) { throw CommandNotAvailable("SetKeycardData"); }
        public void SetMagneticData(Co460MagneticTrack track) { throw CommandNotAvailable("SetMagneticData"); }
        public void SetMagneticStripeData(List<Co460MagneticTrack> tracks) { throw CommandNotAvailable("SetMagneticStripeData"); }
        public void EraseAllMagnetTracks() { throw CommandNotAvailable("EraseAllMagnetTracks"); }
        public MagneticDataSettings GetMagneticDataSettings() { throw CommandNotAvailable("GetMagneticDataSettings"); }
        public MagneticDataSettings GetMagneticDataSettingsExt() { throw CommandNotAvailable("GetMagneticDataSettingsExt"); }
        public MagneticDataSample GetMagneticDataSample(int offset, int size) { throw CommandNotAvailable("GetMagneticDataSample"); }
        public MagneticDataSample GetMagneticDataSampleExt(int offset, int size) { throw CommandNotAvailable("GetMagneticDataSampleExt"); }
        public HeatingStatus GetHeatingStatus() { throw CommandNotAvailable("GetHeatingStatus"); }
        public void SwitchHeating(HeatingOption option, bool on) { throw CommandNotAvailable("SwitchHeating"); }
        public void SetHeatingLevel(int onTemperature, int offTemperature) { throw CommandNotAvailable("SetHeatingLevel"); }
        public void SetFreshAirLevel(int offTemperature, int onTemperature) { throw CommandNotAvailable("SetFreshAirLevel"); }
        public void SwitchInfraredLed(bool on) { throw CommandNotAvailable("SwitchInfraredLed"); }
        public void SwitchBarcodeScannerIRLed(bool on) { throw CommandNotAvailable("SwitchBarcodeScannerIRLed"); }
        public void SetScannerLedLightIntensity(ScannerLedPosition position, int visibleIntensity, int infraredIntensity) { throw CommandNotAvailable("SetScannerLedLightIntensity"); }
        public void SetLedIntensity(UtilisationBits reader, int visibleIntensity, int infraredIntensity) { throw CommandNotAvailable("SetLedIntensity"); }
        public void UpdateFirmwareMain(string fileName) { throw CommandNotAvailable("UpdateFirmware"); }
        public void UpdateFirmwareBll4(string fileName) { throw CommandNotAvailable("UpdateFirmwareBll4"); }
    }
}
