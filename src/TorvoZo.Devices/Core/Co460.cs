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
        private TicketReaderFamilyIO _io;

        private Co460()
        {
        }

        public Co460(Communication comm)
            : base(comm)
        {
            // The chip unit shares this device's Synchronizer, so its traffic and the coder
            // commands never interleave.
            _io = new TicketReaderFamilyIO(comm);
            _bll4Device = new Co460Bll4Device(_io, Synchronizer);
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
    // Connecting opens the link and reads the version record; a boot kernel puts the device in
    // download state.
    public partial class Co460
    {
        public override bool IsAlive()
        {
            try
            {
                GetCardPositions();
                return true;
            }
            catch (DeviceException)
            {
                return false;
            }
        }

        public override void Connect()
        {
            lock (Synchronizer)
            {
                if (ConnectionState == ConnectionState.Connected)
                    return;
                try
                {
                    Communication.Connect();
                    Communication.Purge();
                    RefreshVersionInformation();
                    SetConnectionState(ConnectionState.Connected);
                }
                catch (Exception ex)
                {
                    Communication.Disconnect();
                    SetConnectionState(ConnectionState.Failed);
                    throw new DeviceException(DeviceErrorCode.DeviceConnectError, ex);
                }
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
    // Commands of the Co460 protocol. A message is the command code followed by its arguments
    // (numbers big endian, positions as 16 bit, flags as 8 bit unless wider); the reply echoes the
    // code, followed by its data. An error reply is 'F' and the error code (0x80: no error). The
    // messages go through the USB device protocol, which frames each one; the BLL4 chip unit
    // shares the link with its own command letters.
    public partial class Co460
    {
        public event EventHandler<AsyncMessageEventArgs> AsyncMessage;
        public event EventHandler<FirmwareUpdateChangedEventArgs> FirmwareUpdateChanged;

        private const int CommandTimeout = 5000;
        private Utilisation _utilisation;

        /// <summary>Command codes of the coder.</summary>
        private static class Code
        {
            public const byte GetVersion = 0x01, GetSubDeviceVersion = 0x02, InitPrinter = 0x03, InitBll4 = 0x04,
                EnableExtendedCommands = 0x05, GetConfiguration = 0x06, SetConfiguration = 0x07, SetDateTime = 0x08,
                SetInputMode = 0x09, GetInputStatus = 0x0A, SetOutput = 0x0B, GetUtilisation = 0x0C, RescanUtilisation = 0x0D,
                GetCardPositions = 0x0E, Transport = 0x0F, CleanOut = 0x10, StartCleaningCycle = 0x11, MoveTicket = 0x12,
                MoveTicketExt = 0x13, MoveTicketStep = 0x14, Shutter = 0x15, ReadCardData = 0x16, StartTicketDataDownload = 0x17,
                WriteCard = 0x18, SetBitmapData = 0x19, RestrictGraphicsArea = 0x1A, DrawLine = 0x1B, DrawTestPattern = 0x1C,
                SetBarcodeData = 0x1D, SetKeycardData = 0x1E, SetMagneticData = 0x20, EraseAllMagnetTracks = 0x21,
                GetMagneticDataSettings = 0x22, GetMagneticDataSample = 0x23, GetHeatingStatus = 0x24, SwitchHeating = 0x25,
                SetHeatingLevel = 0x26, SetFreshAirLevel = 0x27, SwitchLed = 0x28, SetLedIntensity = 0x29, UpdateFirmware = 0x2A;
            public const byte Error = (byte)'F', NoError = 0x80;
        }

        private Bll4Reader Execute(Bll4Writer message)
        {
            return Execute(message, CommandTimeout);
        }

        /// <summary>Sends the message and returns the checked reply (after the echoed code).</summary>
        private Bll4Reader Execute(Bll4Writer message, int timeout)
        {
            byte[] msg = message.ToArray();
            byte[] response;
            lock (Synchronizer)
            {
                response = _io.SendMessage(msg, msg.Length, timeout);
            }
            if (response == null || response.Length == 0)
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            if (response[0] == Code.Error && response.Length >= 2 && response[1] != Code.NoError)
                throw new DeviceException(DeviceErrorCode.DeviceError, String.Format(System.Globalization.CultureInfo.InvariantCulture, "Co460 error 0x{0:X2}", response[1]));
            if (response[0] != msg[0])
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            return new Bll4Reader(response, 1);
        }

        private static Bll4Writer Command(byte code)
        {
            return new Bll4Writer(code);
        }

        /// <summary>The units of the coder, as last read.</summary>
        public Utilisation Utilization
        {
            get { return _utilisation ?? GetUtilisation(); }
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

        /// <summary>
        /// Reads the version record "version;date;serial number;board id;firmware type" (type B:
        /// boot kernel, the device is then in download state).
        /// </summary>
        public void RefreshVersionInformation()
        {
            string[] fields = Execute(Command(Code.GetVersion)).Ascii().Split(';');
            if (fields.Length < 5)
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            bool bootKernel = fields[4].Equals("B", StringComparison.OrdinalIgnoreCase);
            Version version = new Version(fields[0]);
            DateTime date = DateTime.ParseExact(fields[1], "yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture);
            ApplyVersionInformation("Co460", fields[3], fields[2], version, date,
                "Co460 " + fields[0] + " / " + fields[1] + (bootKernel ? " / Bootkernel" : String.Empty), CreateTypeInformation(), bootKernel);
            SetDeviceState(bootKernel);
        }

        public string GetSubDeviceVersionString(int subDeviceId)
        {
            return Execute(Command(Code.GetSubDeviceVersion).U8(subDeviceId)).Ascii();
        }

        public void InitPrinter() { Execute(Command(Code.InitPrinter)); }
        public void InitBll4() { Execute(Command(Code.InitBll4)); }

        public void EnableExtendedCommands(string activationKey)
        {
            if (activationKey == null)
                throw new ArgumentNullException("activationKey");
            Execute(Command(Code.EnableExtendedCommands).Bytes(System.Text.Encoding.ASCII.GetBytes(activationKey)));
        }

        public Configuration GetConfiguration()
        {
            Bll4Reader reply = Execute(Command(Code.GetConfiguration));
            Configuration configuration = new Configuration();
            configuration.Co460ConfigType = (Co460ConfigType)reply.U8();
            configuration.TransportOptions = (byte)reply.U8();
            configuration.BarcodeFilter = (BarcodeFilter)reply.U8();
            configuration.EjectionDirection = (byte)reply.U8();
            configuration.BlockingFlags = (byte)reply.U8();
            configuration.StackerCleanInterval = (byte)reply.U8();
            return configuration;
        }

        public void SetConfiguration(Configuration configuration)
        {
            if (configuration == null)
                throw new ArgumentNullException("configuration");
            Execute(Command(Code.SetConfiguration).U8((int)configuration.Co460ConfigType).U8(configuration.TransportOptions)
                .U8((int)configuration.BarcodeFilter).U8(configuration.EjectionDirection).U8(configuration.BlockingFlags)
                .U8(configuration.StackerCleanInterval));
        }

        public void SetDateTime(DateTime dateTime)
        {
            Execute(Command(Code.SetDateTime).U8(dateTime.Year - 2000).U8(dateTime.Month).U8(dateTime.Day)
                .U8(dateTime.Hour).U8(dateTime.Minute).U8(dateTime.Second));
        }

        public void SetInputMode(byte[] timings)
        {
            if (timings == null)
                throw new ArgumentNullException("timings");
            Execute(Command(Code.SetInputMode).Bytes(timings));
        }

        public InputStatus GetInputStatus() { return (InputStatus)Execute(Command(Code.GetInputStatus)).U8(); }

        public void SetOutput(OutputPort port, OutputMode mode, int duration, bool inverted)
        {
            Execute(Command(Code.SetOutput).U8((int)port).U8((int)mode).U16(duration).U8(inverted ? 1 : 0));
        }

        /// <summary>Reads the units of the coder: the unit bits and the print resolution.</summary>
        public Utilisation GetUtilisation()
        {
            Bll4Reader reply = Execute(Command(Code.GetUtilisation));
            Utilisation utilisation = new Utilisation();
            utilisation.Bits = (UtilisationBits)reply.U32();
            utilisation.PrinterResolutionX = reply.U16();
            utilisation.PrinterResolutionY = reply.U16();
            _utilisation = utilisation;
            return utilisation;
        }

        /// <summary>Lets the coder detect its units again and reads them.</summary>
        public void RescanUtilisation()
        {
            Execute(Command(Code.RescanUtilisation), 20000);
            GetUtilisation();
        }

        public CardPositions GetCardPositions()
        {
            Bll4Reader reply = Execute(Command(Code.GetCardPositions));
            CardPositions positions = new CardPositions();
            positions.Slot = (CardType)reply.U8();
            positions.ReadPos = (CardType)reply.U8();
            positions.Leporello1 = (CardType)reply.U8();
            positions.Leporello2 = (CardType)reply.U8();
            positions.ParkPosition1 = (CardType)reply.U8();
            positions.ParkPosition2 = (CardType)reply.U8();
            return positions;
        }

        public void Transport(TransportPosition source, TransportPosition target, TransportOptions options)
        {
            Execute(Command(Code.Transport).U16((int)source).U16((int)target).U8((int)options), 20000);
        }

        public void Transport(TransportPosition source, TransportPosition target) { Transport(source, target, TransportOptions.None); }
        public void CleanOut(TransportPosition target) { CleanOut(target, CleanOutOptions.None); }

        public void CleanOut(TransportPosition target, CleanOutOptions options)
        {
            Execute(Command(Code.CleanOut).U16((int)target).U8((int)options), 30000);
        }

        public void StartCleaningCycle() { Execute(Command(Code.StartCleaningCycle), 60000); }

        /// <summary>Moves the ticket by distance (mm) at velocity (mm/s); the values are sent in hundredths.</summary>
        public void MoveTicket(float velocity, float distance)
        {
            Execute(Command(Code.MoveTicket).U16((int)(velocity * 100)).U16((int)(distance * 100)), 20000);
        }

        public void MoveTicketExt(float velocity, float distance)
        {
            Execute(Command(Code.MoveTicketExt).U16((int)(velocity * 100)).U16((int)(distance * 100)), 20000);
        }

        public void MoveTicketForward(TicketMovementStep step) { Execute(Command(Code.MoveTicketStep).U8(1).U8((int)step)); }
        public void MoveTicketBackward(TicketMovementStep step) { Execute(Command(Code.MoveTicketStep).U8(0).U8((int)step)); }
        public void OpenShutter() { Execute(Command(Code.Shutter).U8(1)); }
        public void CloseShutter() { Execute(Command(Code.Shutter).U8(0)); }

        /// <summary>
        /// Reads the ticket at the source with the given sensors: the barcode and magnetic data the
        /// coder reports, then the chip through the BLL4 unit when an antenna is named.
        /// </summary>
        public PhysicalCardDataCollection ReadCardData(TransportPosition source, SensorFlags sensors, Bll4.ReadFlags readFlags)
        {
            Bll4Reader reply = Execute(Command(Code.ReadCardData).U16((int)source).U8((int)sensors), 20000);
            PhysicalCardDataCollection cardDatas = new PhysicalCardDataCollection();
            for (int count = reply.U8(); count > 0; count--)
            {
                Co460BarcodeBlock barcode = new Co460BarcodeBlock();
                barcode.RecordingType = (RecordingType)reply.U16();
                barcode.ReadSide = (TicketSide)reply.U8();
                barcode.PositionX = reply.U16();
                barcode.PositionY = reply.U16();
                barcode.BlockData = reply.Bytes(reply.U8());
                cardDatas.Add(barcode);
            }
            for (int count = reply.U8(); count > 0; count--)
            {
                Co460MagneticTrack track = new Co460MagneticTrack();
                track.RecordingType = (RecordingType)reply.U16();
                track.TrackNumber = (byte)reply.U8();
                track.TrackData = reply.Bytes(reply.U8());
                cardDatas.Add(track);
            }
            Bll4.ReadUnit readUnit = Bll4.ReadUnit.None;
            if ((sensors & SensorFlags.InternalBllAntenna) != 0)
                readUnit |= Bll4.ReadUnit.InternalAntenna;
            if ((sensors & SensorFlags.ExternalBllAntenna) != 0)
                readUnit |= Bll4.ReadUnit.ExternalAntenna;
            if (readUnit != Bll4.ReadUnit.None)
            {
                foreach (PhysicalCardData chipData in _bll4Device.ReadTorvoZo(readUnit, readFlags))
                    cardDatas.Add(chipData);
            }
            return cardDatas;
        }

        /// <summary>
        /// The TorvoZo chip data (directory and layers) of the given card data. The chip unit has
        /// read on-card compatible layers in the first read already (ReadFlags.OnCardCompatibility),
        /// so nothing is left to read again.
        /// </summary>
        public PhysicalCardDataCollection ReadCardData(PhysicalCardDataCollection cardDatas)
        {
            if (cardDatas == null)
                throw new ArgumentNullException("cardDatas");
            PhysicalCardDataCollection result = new PhysicalCardDataCollection();
            foreach (PhysicalCardData cardData in cardDatas)
                if (cardData is Bll4.Directory || cardData is Bll4.Layer)
                    result.Add(cardData);
            return result;
        }

        public void StartTicketDataDownload(TransportPosition source, TransportPosition target, SensorFlags sensors, PrintOptions options)
        {
            Execute(Command(Code.StartTicketDataDownload).U16((int)source).U16((int)target).U8((int)sensors).U8((int)options));
        }

        public void WriteCard(SensorFlags sensors, CodingOptions options, CodingErrorOption errorOption, int printIntensity, int printPressure, int eraseIntensity)
        {
            Execute(Command(Code.WriteCard).U8((int)sensors).U8((int)options).U8((int)errorOption)
                .U8(printIntensity).U8(printPressure).U8(eraseIntensity), 30000);
        }

        public void WriteCard(SensorFlags sensors, CodingOptions options, CodingErrorOption errorOption, int printSpeed, int printHeadPressure)
        {
            WriteCard(sensors, options, errorOption, printSpeed, printHeadPressure, 0);
        }

        public void SetBitmapData(int x, int y, int width, int height, int color, BitmapAttributes attributes, byte[] data)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            Execute(Command(Code.SetBitmapData).U16(x).U16(y).U16(width).U16(height).U8(color).U8((int)attributes).Bytes(data));
        }

        public void RestrictGraphicsArea(int fromRow, int toRow) { Execute(Command(Code.RestrictGraphicsArea).U16(fromRow).U16(toRow)); }
        public void DrawLine(Point from, Point to) { Execute(Command(Code.DrawLine).U16(from.X).U16(from.Y).U16(to.X).U16(to.Y)); }
        public void DrawTestPattern(byte cardNumber) { Execute(Command(Code.DrawTestPattern).U8(cardNumber)); }

        public void SetBarcodeData(Co460BarcodeBlock barcode)
        {
            if (barcode == null)
                throw new ArgumentNullException("barcode");
            Execute(Command(Code.SetBarcodeData).U16((int)barcode.RecordingType).U8((int)barcode.Direction).U16(barcode.PositionX)
                .U16(barcode.PositionY).U16(barcode.Height).U8(barcode.Thickness).U8(barcode.Border ? 1 : 0)
                .U8(barcode.BlockData.Length).Bytes(barcode.BlockData));
        }

        public void SetKeycardData(byte[] data)
        {
            if (data == null)
                throw new ArgumentNullException("data");
            Execute(Command(Code.SetKeycardData).U16(data.Length).Bytes(data));
        }

        public void SetMagneticData(Co460MagneticTrack track)
        {
            if (track == null)
                throw new ArgumentNullException("track");
            Execute(Command(Code.SetMagneticData).U16((int)track.RecordingType).U8(track.TrackNumber).U8(track.BitDensity)
                .U8(track.TrackData.Length).Bytes(track.TrackData));
        }

        public void SetMagneticStripeData(List<Co460MagneticTrack> tracks)
        {
            if (tracks == null)
                throw new ArgumentNullException("tracks");
            foreach (Co460MagneticTrack track in tracks)
                SetMagneticData(track);
        }

        public void EraseAllMagnetTracks() { Execute(Command(Code.EraseAllMagnetTracks)); }
        public MagneticDataSettings GetMagneticDataSettings() { return ReadMagneticDataSettings(0); }
        public MagneticDataSettings GetMagneticDataSettingsExt() { return ReadMagneticDataSettings(1); }

        private MagneticDataSettings ReadMagneticDataSettings(int extended)
        {
            Bll4Reader reply = Execute(Command(Code.GetMagneticDataSettings).U8(extended));
            MagneticDataSettings settings = new MagneticDataSettings();
            settings.Samples = reply.U16();
            settings.TimeFilter = (byte)reply.U8();
            settings.Noise = (byte)reply.U8();
            settings.SignalFilter = (byte)reply.U8();
            settings.ADTrigger = reply.U16();
            settings.Speed = (byte)reply.U8();
            settings.Acceleration = (byte)reply.U8();
            settings.Tracks = reply.U8();
            settings.Track05 = (byte)reply.U8();
            settings.Track16 = (byte)reply.U8();
            settings.Track27 = (byte)reply.U8();
            settings.Track38 = (byte)reply.U8();
            settings.Track49 = (byte)reply.U8();
            return settings;
        }

        public MagneticDataSample GetMagneticDataSample(int offset, int size) { return ReadMagneticDataSample(0, offset, size); }
        public MagneticDataSample GetMagneticDataSampleExt(int offset, int size) { return ReadMagneticDataSample(1, offset, size); }

        private MagneticDataSample ReadMagneticDataSample(int extended, int offset, int size)
        {
            Bll4Reader reply = Execute(Command(Code.GetMagneticDataSample).U8(extended).U16(offset).U16(size));
            return new MagneticDataSample(offset, reply.Rest());
        }

        /// <summary>The ten heating and fresh-air values, one byte each.</summary>
        public HeatingStatus GetHeatingStatus()
        {
            Bll4Reader reply = Execute(Command(Code.GetHeatingStatus));
            int[] values = new int[10];
            for (int i = 0; i < values.Length; i++)
                values[i] = reply.U8();
            return new HeatingStatus(values);
        }

        public void SwitchHeating(HeatingOption option, bool on) { Execute(Command(Code.SwitchHeating).U8((int)option).U8(on ? 1 : 0)); }
        public void SetHeatingLevel(int onTemperature, int offTemperature) { Execute(Command(Code.SetHeatingLevel).U8(onTemperature).U8(offTemperature)); }
        public void SetFreshAirLevel(int offTemperature, int onTemperature) { Execute(Command(Code.SetFreshAirLevel).U8(offTemperature).U8(onTemperature)); }
        public void SwitchInfraredLed(bool on) { Execute(Command(Code.SwitchLed).U8(0).U8(on ? 1 : 0)); }
        public void SwitchBarcodeScannerIRLed(bool on) { Execute(Command(Code.SwitchLed).U8(1).U8(on ? 1 : 0)); }

        public void SetScannerLedLightIntensity(ScannerLedPosition position, int visibleIntensity, int infraredIntensity)
        {
            Execute(Command(Code.SetLedIntensity).U32((uint)UtilisationBits.BarcodeReader1).U8((int)position).U8(visibleIntensity).U8(infraredIntensity));
        }

        public void SetLedIntensity(UtilisationBits reader, int visibleIntensity, int infraredIntensity)
        {
            Execute(Command(Code.SetLedIntensity).U32((uint)reader).U8(0).U8(visibleIntensity).U8(infraredIntensity));
        }

        /// <summary>Sends the lines of a firmware file to the coder (0) or its BLL4 unit (1).</summary>
        private void UpdateFirmware(int subDevice, string fileName)
        {
            if (String.IsNullOrEmpty(fileName))
                throw new ArgumentNullException("fileName");
            string[] lines = System.IO.File.ReadAllLines(fileName);
            for (int i = 0; i < lines.Length; i++)
            {
                Execute(Command(Code.UpdateFirmware).U8(subDevice).Bytes(System.Text.Encoding.ASCII.GetBytes(lines[i])), 10000);
                FirmwareUpdateChangedEventArgs args = new FirmwareUpdateChangedEventArgs();
                args.UpdateProgress = (i + 1) * 100 / lines.Length;
                EventHandler<FirmwareUpdateChangedEventArgs> handler = FirmwareUpdateChanged;
                if (handler != null)
                    handler(this, args);
            }
        }

        public void UpdateFirmwareMain(string fileName) { UpdateFirmware(0, fileName); }
        public void UpdateFirmwareBll4(string fileName) { UpdateFirmware(1, fileName); }
    }
}
