/*
 * Drives a ticket printer over an ASCII command protocol. Each command is framed as ESC, text, CR,
 * and each answer must end with a zero byte. Drawing methods fill the printer's black-and-white
 * buffer, and the print, erase, feed, eject and tray methods then act on the ticket. After most
 * commands the KE status is read and turned into DeviceException values by CheckErrorAnswer, but
 * only while the error-check flag is on, which bitmap uploads switch off for a while. All I/O runs
 * under the shared Synchronizer lock, which also guards the cached printer settings that Connect
 * fills and Disconnect resets.
 */
#define CODE_ANALYSIS

using System;
using System.Threading;

using System.Globalization;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Drawing.Imaging;
using System.Text;
using System.Windows.Forms;
using TorvoZo.Communications;
using TorvoZo.Diagnostics;
using TorvoZo.Common.Time;

#pragma warning disable 1591
#pragma warning disable SecurityHotspots
#pragma warning disable Potential_Code_Quality_Issues

namespace TorvoZo.Devices
{
    [SuppressMessage("Microsoft.Naming", "CA1706:ShortAcronymsShouldBeUppercase")]
    public class Cox70Tx : BaseDevice
    {
        #region constants

        /// <summary>
        /// Shared numeric settings. The four KC option bits double as the values of
        /// EraseCmdOptions, so Eject | Range combines to 3 and goes out as "KC 3 from to".
        /// PrintableArea bounds every logo, erase and bitmap check, and the DEFAULT_ timeouts are
        /// in milliseconds.
        /// </summary>
        private class Constants
        {
            public const int KC_OPTION_EJECT = 0x01;
            public const int KC_OPTION_ERASE_RANGE = 0x02;
            public const int KC_OPTION_FEEDNEXT = 0x04;
            public const int KC_OPTION_PRINT = 0x08;


            /// <summary>
            /// 640 dots wide and 1024 lines high. At one bit per pixel a full line packs into 640 /
            /// 8 = 80 bytes, the stride SendPrintData uses to walk the bitmap bits.
            /// </summary>
            public static readonly Size PrintableArea = new Size(640, 1024);

            public const int DEFAULT_WRITE_TIMEOUT = 1000;
            public const int DEFAULT_READ_ERROR_TIMEOUT = 2000;
            public const int DEFAULT_READ_TIMEOUT = 1500;
            public const int DEFAULT_EJECT_TIMEOUT = 5000;
            public const int DEFAULT_COMMAND_TIMEOUT = 3000;

            /// <summary>
            /// Each answer must arrive in a single read of at most this many bytes, because
            /// ReadCommunication does not read a second time.
            /// </summary>
            public const int READ_BUFFER_SIZE = 256;

            public const float HorizontalPrinterResolution = 300.0f;
            public const float VerticalPrinterResolution = 300.0f;

            public const int BitsPerPixel = 1;

            /// <summary>
            /// No instance can be created outside this class; the type only carries constants.
            /// </summary>
            private Constants()
            {
            }
        }
        #endregion

        #region objects

        /// <summary>
        /// Start and end line for synchronous erasing. It is a mutable struct held directly in the
        /// eraseRange field, so the EraseFrom and EraseTo setters change its members in place.
        /// </summary>
        struct Range
        {
            public Range(int from, int to)
            {
                this.From = from;
                this.To = to;
            }

            public int From;
            public int To;
        }


        #endregion

        #region public enums
        /// <summary>
        /// The numeric value goes out as the color argument of drawing commands. Erase (2) is the
        /// value ClearArea uses to blank a region.
        /// </summary>
        public enum Color
        {
            White = 0,
            Black = 1,
            Erase = 2
        }

        /// <summary>
        /// Cast to int and sent as the font argument of the T command in DrawText.
        /// </summary>
        public enum Font
        {
            Terminal16 = 0,
            Arial21 = 1,
            Arial21Bold = 2,
            Arial28 = 3,
            Arial28Bold = 4
        }

        /// <summary>
        /// DrawBarcode(Cox70TxBarcodeBlock) casts the block's direction to int and sends it as the
        /// rotation argument. The numeric values matter, not the declaration order.
        /// </summary>
        public enum BarcodeDirection
        {
            LeftToRight = 2,
            TopToBottom = 1,
            RightToLeft = 0,
            BottomToTop = 3
        }

        /// <summary>
        /// The value becomes the third argument after "IB" in PrintAndVerifyBarcode.
        /// </summary>
        public enum BarcodeVerificationErrorOption
        {
            None = 0,
            EjectTicket = 1
        }

        /// <summary>
        /// Sent as "KO n" by SetAsynchronousMode. With Enabled or Extended, the tray and feed
        /// methods skip waiting for a status answer (see IsAsyncModeEnabled).
        /// </summary>
        public enum AsyncMode
        {
            Off = 0,
            Enabled = 1,
            Extended = 3
        }

        public enum TextDirection
        {
            LeftToRight = 0,
            TopToBottom = 1,
            RightToLeft = 2,
            BottomToTop = 3
        }

        /// <summary>
        /// The values match the tray numbers 1 to 3 that PositionateTray accepts, which is why
        /// there is no zero member.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")]
        public enum Tray
        {
            Left = 1,
            Middle = 2,
            Right = 3
        }

        /// <summary>
        /// Sent as the argument of "KV n". Connect queries Application, Hardware and Bootkernel,
        /// then SerialNumber.
        /// </summary>
        public enum VersionInfoOption
        {
            SerialNumber = 0,
            Application = 1,
            Bootkernel = 2,
            Hardware = 3,
            BllDevice = 4
        }

        /// <summary>
        /// Bit values tested against the flag read by GetPrinterProperty. MetamorphosisSupported
        /// checks bit 0x01.
        /// </summary>
        public enum PrinterCapabilities
        {
            Standard = 0,
            Metamorphosis = 1
        }

        /// <summary>
        /// FeedTicket maps Manual to a front feed and Tray to the current tray. Tray1 to Tray3
        /// (values 1 to 3) are passed straight on as the KR tray number.
        /// </summary>
        public enum FeedPosition
        {
            Tray = 0,
            Tray1 = 1,
            Tray2 = 2,
            Tray3 = 3,
            Manual = 4
        }

        /// <summary>
        /// Cast to int and sent as the second argument of "KX 1 ..." in ReadBarcode.
        /// </summary>
        public enum ReadBarcodeErrorAction
        {
            MoveTicketToPrintPosition = 0,
            EjectTicket = 1
        }

        [Flags]
        public enum PhotoElectricBarriers
        {
            None = 0x00,
            Barrier1 = 0x01,
            Barrier2 = 0x02
        }
        #endregion

        #region static structures
        /// <summary>
        /// Immutable pair of barcode text and its layout rectangle, handed to PrintBWBuffer.
        /// default(BarcodeVerificationData) has a null barcode, so IsFilled is false and
        /// verification is turned off.
        /// </summary>
        public struct BarcodeVerificationData
        {
            private string barcode;
            private Rectangle rect;

            public BarcodeVerificationData(Rectangle rect, string barcode)
            {
                this.barcode = barcode;
                this.rect = rect;
            }

            public string Barcode
            {
                get
                {
                    return barcode;
                }
            }

            public Rectangle Rectangle
            {
                get
                {
                    return rect;
                }
            }

            public bool IsFilled()
            {
                return (barcode != null) && (barcode.Length > 0);
            }

            /// <summary>
            /// Compares the text with string equality and the rectangles by value. Equals applies
            /// the same rule to a boxed value of this type.
            /// </summary>
            public static bool operator ==(BarcodeVerificationData a, BarcodeVerificationData b)
            {
                return (a.Barcode == b.Barcode) && (a.Rectangle == b.Rectangle);
            }

            public static bool operator !=(BarcodeVerificationData a, BarcodeVerificationData b)
            {
                return !(a == b);
            }

            public override bool Equals(object obj)
            {
                if (obj == null)
                    return false;

                if (!(obj is BarcodeVerificationData))
                    return false;

                return ((this.Barcode == ((BarcodeVerificationData)obj).Barcode)
                    && (this.Rectangle == ((BarcodeVerificationData)obj).Rectangle));
            }

            public override int GetHashCode()
            {
                return base.GetHashCode();
            }
        }
        #endregion

        #region public functions

        #region static functions

        //================================================================
        //SetPixel
        //
        /// <summary>
        /// sets pixel in specified color
        /// </summary>
        /// <param name="point">the position of bar to set</param>
        [Obsolete("use Draw..() function instead!")]
        public void SetPixel(Point point)
        {
            // Defaults to black (value 1).
            SetPixel(point, Color.Black);
        }

        [Obsolete("use Draw..() function instead!")]
        public void SetPixel(Point point, Color color)
        {
            // Unlike DrawPixel, this sends Y first: point (10, 20) in black becomes "P 20 10 1".
            // PrintBWBuffer sets its erase marker pixels through this overload.
            string command = string.Format(CultureInfo.InvariantCulture, "P {0} {1} {2}", point.Y, point.X, (int)color);

            // Sending and reading the status run under one lock, so no other thread's command can
            // come between them and take this command's KE answer.
            lock (Synchronizer)
            {
                Command(command);
                // With error checking on, the KE status is polled (2 s default window) and any
                // failure code becomes a DeviceException. With it off, no answer is read at all.
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }
        //================================================================
        //DrawPixel
        //
        /// <summary>
        /// draws a pixel in specified color
        /// </summary>
        /// <param name="point">the position</param>
        /// <param name="color">the color</param>
        public void DrawPixel(Point point, Color color)
        {
            // X comes first here: (10, 20) in black gives "P 10 20 1".
            string command = string.Format(CultureInfo.InvariantCulture, "P {0} {1} {2}", point.X, point.Y, (int)color);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// Same command as the Point overload, also with X before Y.
        /// </summary>
        public void DrawPixel(int xPos, int yPos, Color color)
        {
            string command = string.Format(CultureInfo.InvariantCulture, "P {0} {1} {2}", xPos, yPos, (int)color);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        //================================================================
        //DrawLine
        //
        /// <summary>
        /// draws a line
        /// </summary>
        /// <param name="from">from point</param>
        /// <param name="to">to point</param>
        public void DrawLine(Point from, Point to)
        {
            // Color is fixed at 1 (black). From (0, 0) to (100, 50) sends "L1 0 0 100 50 1".
            const int color = 1;
            string command = string.Format(CultureInfo.InvariantCulture, "L1 {0} {1} {2} {3} {4}", from.X, from.Y, to.X, to.Y, color);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }


        //================================================================
        //DrawRectangle
        //
        /// <summary>
        /// draws a rectangle
        /// </summary>
        /// <param name="origin">top/left corner of the rectangle</param>
        /// <param name="width">width of th rectangle</param>
        /// <param name="height">height of the rectangle</param>
        /// <param name="thickness">thickness in pixel</param>
        /// <comment>If you want draw a filled rectangle you have to specify the thickness same as height or width</comment>
        public void DrawRectangle(Point origin, int width, int height, int thickness)
        {
            // C command in X, Y, width, height, thickness order, always black. Origin (0, 0), 100
            // x 20 with thickness 20 sends "C 0 0 100 20 20 1".
            const int color = 1;

            string command = string.Format(CultureInfo.InvariantCulture, "C {0} {1} {2} {3} {4} {5}",
                origin.X, origin.Y, width, height, thickness, color);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }


        //================================================================
        //DrawCircle
        //
        /// <summary>
        /// draws a circle
        /// </summary>
        /// <param name="center">center of the circle</param>
        /// <param name="radius">radius</param>
        public void DrawCircle(Point center, int radius)
        {
            const int color = 1;

            // Circle around center, always black. Center (320, 512) with radius 40 sends "CI 320
            // 512 40 1".
            string command = string.Format(CultureInfo.InvariantCulture, "CI {0} {1} {2} {3}", center.X, center.Y, radius, color);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        //================================================================
        //DrawText
        //
        /// <summary>
        /// draws a text at given position
        /// </summary>
        /// <param name="point">start position of the text</param>
        /// <param name="orientation">orientation of the text</param>
        /// <param name="font">font of the text</param>
        /// <param name="text">text to write</param>
        public void DrawText(Point point, int orientation, Font font, string text)
        {
            // Mode 0, a fixed 1 and black precede the text, which is appended last without
            // quoting. Point (5, 30), orientation 0, Arial21 and "ABC" give "T 5 30 0 1 0 1 1
            // ABC".
            const int mode = 0;
            const int color = 1;

            string command = string.Format(CultureInfo.InvariantCulture, "T {0} {1} {2} {3} {4} {5} {6} {7}",
                point.X, point.Y, orientation, (int)font, mode, 1, color, text);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        public void DrawBarcode(Cox70TxBarcodeBlock barcodeBlock)
        {
            // A null block is rejected before any I/O. BlockData is decoded with ASCIIEncoding, so
            // bytes above 127 arrive as '?'. Position, height and direction (as rotation) all come
            // from the block.
            if (barcodeBlock == null)
                throw new ArgumentNullException("barcodeBlock");

            DrawBarcode(barcodeBlock.PositionX, barcodeBlock.PositionY, barcodeBlock.Height, (int)barcodeBlock.Direction, (new ASCIIEncoding()).GetString(barcodeBlock.BlockData));
        }


        //================================================================
        //DrawBarcode
        //
        /// <summary>
        /// draws a 2/5 interleaved barcode
        /// </summary>
        /// <param name="xPos">x-position of the barcode</param>
        /// <param name="yPos">y-position of the barcode</param>
        /// <param name="height">barcode height in dots</param>
        /// <param name="rotation">rotation of the barcode</param>
        /// <param name="barcode">barcode</param>
        /// <comment>Attention: current printer does not allow higher single-segment barcodes > 350 dots!</comment>
        public void DrawBarcode(int xPos, int yPos, int height, int rotation, string barcode)
        {
            // Ratio 2, option 0, a second height of 0 and mode 1 are fixed, so only position,
            // rotation, height and data vary. For example, (10, 20, 100, 2, "1234") sends "B 10 20
            // 2 1 0 2 100 0 1234".
            const int ratio = 2;
            const int option = 0;
            const int height2 = 0;
            const int mode = 1;
            string command = string.Format(CultureInfo.InvariantCulture, "B {0} {1} {2} {3} {4} {5} {6} {7} {8}",
                xPos, yPos, rotation, mode, option, ratio, height, height2, barcode);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }
        #endregion
        #endregion

        #region class functions
        /// <summary>
        /// The channel is closed only on an explicit dispose of an object not yet disposed.
        /// base.Dispose runs in the finally block whatever happens before it.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (!Disposed)
                {
                    if (disposing)
                    {
                        Disconnect();
                    }
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }
        #endregion

        #region To Review Code

        /// <summary>
        /// Second driver created in the constructor on the same communication channel. Connect asks
        /// it for status text, and CreateSerialNumberInfoCollection asks it for its id.
        /// </summary>
        Bll4 _bll4Device = null;
        public Bll4 Bll4Device
        {
            get
            {
                return _bll4Device;
            }
        }

        /// <summary>
        /// Flag value read with "KU 1" during Connect and reset to 0 by Disconnect. While it is 0,
        /// MetamorphosisSupported is false.
        /// </summary>
        private int _printerCapabilities = 0;

        /// <summary>
        /// Mirror of the last mode sent with KO; the printer itself is never asked. Disconnect
        /// resets it to Off.
        /// </summary>
        private AsyncMode _asyncModeCache = AsyncMode.Off;

        /// <summary>
        /// Last tray number sent with KR, and 0 after Disconnect. In async mode PositionateTray
        /// waits an extra 850 ms only when the requested tray differs from this value, so the first
        /// positioning after a reset always waits.
        /// </summary>
        private int _actualTrayNumberCache = 0;

        /// <summary>
        /// Mirror of the last KH 0/1 sent by SetPreheating. EnablePrinterWarmUp sends a command
        /// only when the requested state differs from it.
        /// </summary>
        private bool _preheatingEnabled = false;

        #region public constants and macros

        public int BitsPerPixel
        {
            get
            {
                return Constants.BitsPerPixel;
            }
        }

        public int Width
        {
            get
            {
                return Constants.PrintableArea.Width;
            }
        }

        public int Height
        {
            get
            {
                return Constants.PrintableArea.Height;
            }
        }

        public float HorizontalResolution
        {
            get
            {
                return Constants.HorizontalPrinterResolution;
            }
        }

        public float VerticalResolution
        {
            get
            {
                return Constants.VerticalPrinterResolution;
            }
        }

        public PointF PhysicalOffset
        {
            get
            {
                return new PointF(0, 2.5f);
            }
        }
        #endregion

        #region private objects

        /// <summary>
        /// Starts as the full height 0..1023. EraseFrom and EraseTo change it, and InitPrinter
        /// restores it. PrintBWBuffer treats From == To as erase everything.
        /// </summary>
        Range eraseRange = new Range(0, Constants.PrintableArea.Height - 1);

        /// <summary>
        /// Gate for the status read after each command. It is read through ErrorCheck and swapped
        /// with EnableErrorCheck, both under the lock.
        /// </summary>
        private bool _errorCheck = true;

        /// <summary>
        /// Local copy of the front-feed timeout in ms. After Disconnect it is set to 4000 without
        /// asking the printer, and ApplyFeedTimeout compares against it.
        /// </summary>
        private int _feedTimeoutCache = 4000;

        #endregion

        #region private members

        /// <summary>
        /// Lazy caches: null means the value is read from the printer on the next property access.
        /// The Set methods store the sent value once the status check, if enabled, passes.
        /// Disconnect does not clear these four strobe caches, so their values survive a reconnect.
        /// </summary>
        private int? _printStrobeTimeCache = null;

        private int? _printMetamorphosisStrobeTimeCache = null;

        private int? _eraseStrobeTimeCache = null;

        private int? _eraseMetamorphosisStrobeTimeCache = null;

        /// <summary>
        /// Filled once by HasBarcodeScanner and cleared by Disconnect, so each new connection
        /// queries KS again.
        /// </summary>
        private bool? _barcodeScannerInstalledCache = null;

        private int? _trayCountCache = null;

        #endregion

        #region constructors
        /// <summary>
        /// Only the constructor that takes a Communication can create instances from outside.
        /// </summary>
        private Cox70Tx()
        {
        }

        public Cox70Tx(Communication comm)
            : base(comm)
        {
            // The helper gets its own IO wrapper over the same channel and is handed this device's
            // Synchronizer.
            _bll4Device = new Bll4(new Cox70TxIO(comm), Synchronizer);
        }
        #endregion

        protected override DeviceTypeInformation CreateTypeInformation()
        {
            return new DeviceTypeInformation("Cox70Tx", "Main", "COx70");
        }

        /// <summary>
        /// The list may be empty or hold only the main serial, only the RFID entry, or both. The
        /// main entry needs a non-empty SerialNumber. Any exception from the key detector query is
        /// swallowed, so a missing reader never fails this call.
        /// </summary>
        protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
        {
            List<SerialNumberInfo> serialNumberInfoCollection = new List<SerialNumberInfo>();
            if (!string.IsNullOrEmpty(SerialNumber))
            {
                serialNumberInfoCollection.Add(new SerialNumberInfo("Cox70Tx", "Main", SerialNumber));
            }

            try
            {
                serialNumberInfoCollection.Add(new SerialNumberInfo("Cox70Tx", "RFID", GetKeyDetectorId().ToString()));
            }
            catch
            {
            }

            return serialNumberInfoCollection;
        }

        internal void InitPrinter()
        {
            // we have to enable error check, if preheating mode is not
            // disabled anymore - see PrintBWBuffer
            EnableErrorCheck(true);

            // Async mode is off, so the tray positioning below waits for and checks its KE status
            // instead of only sleeping.
            SetAsynchronousMode(AsyncMode.Off);

            // Full-height erase range again, undoing any earlier EraseFrom or EraseTo.
            eraseRange = new Range(0, Constants.PrintableArea.Height - 1);
            // TrayCount reads parameter 0x0D once and caches it. With a single tray there is
            // nothing to position.
            if (TrayCount > 1)
            {
                // always start from tray 1
                PositionateTray(1, false);
            }

            // Sends KH 1 only if the preheating mirror says off, which is always the case right
            // after Disconnect.
            EnablePrinterWarmUp(true);
        }
        internal void InitBll4()
        {
        }

        protected override IList<VersionInfo> CreateVersionInfoCollection()
        {
            List<VersionInfo> versionInfoCollection = new List<VersionInfo>();

            // Only a parsed version, set during Connect, is reported; 0.0.0 yields an empty list.
            if (Version != new Version(0, 0, 0))
                versionInfoCollection.Add(new VersionInfo("Cox70TX", "Main", BoardId, "Appl", Version, "TX", "x70"));

            return versionInfoCollection;
        }

        /// <summary>
        /// Alive means KE returned an answer. GetPrinterError only returns answers of at least 4
        /// characters or throws. Every exception here, including running out the 2 s retry window,
        /// yields false.
        /// </summary>
        public override bool IsAlive()
        {
            bool isAlive = false;
            try
            {
                string message = GetPrinterError();
                isAlive = !String.IsNullOrEmpty(message);
            }
            catch { }

            return isAlive;
        }

        public override void Connect()
        {
            lock (Synchronizer)
            {
                // Calling Connect on a connected device does nothing, so version data is read once
                // per connection.
                if (ConnectionState == ConnectionState.Connected)
                {
                    return;
                }

                Trace.Write("Cox70Tx.Connect() entered", TraceLevel.Info, "Cox70Tx", "CDL");

                try
                {
                    // Opens and purges the channel and makes one KE exchange whose answer is
                    // dropped. It then closes and reopens the channel and asks KE again; only
                    // after this second exchange are the version queries sent.
                    Communication.Connect();
                    Communication.Purge();

                    GetPrinterError();

                    Communication.Disconnect();

                    Communication.Connect();
                    GetPrinterError();

                    // The application version must split on spaces into at least three parts: the
                    // first is kept as writtenIn, the second is a dotted version and the third a
                    // dash-separated build date. A middle part "2.10.3" becomes Version(2, 10, 3).
                    String printerVersion = GetPrinterVersion(VersionInfoOption.Application);

                    String tmFpgaVers = GetPrinterVersion(VersionInfoOption.Hardware);

                    GetPrinterVersion(VersionInfoOption.Bootkernel);

                    string[] versionInfo = printerVersion.Split(' ');
                    if (versionInfo.Length < 3)
                    {
                        throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                    }

                    string writtenIn = versionInfo[0];
                    string[] versionString = versionInfo[1].Split('.');
                    if (versionString.Length < 3)
                    {
                        throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                    }

                    // int.Parse throws FormatException on a non-numeric part. The catch below
                    // wraps that, like every other failure, in DeviceConnectError.
                    Version swVersion = new Version(int.Parse(versionString[0], CultureInfo.InvariantCulture), int.Parse(versionString[1], CultureInfo.InvariantCulture), int.Parse(versionString[2], CultureInfo.InvariantCulture));

                    string[] buildDateString = versionInfo[2].Split('-');
                    if (buildDateString.Length < 3)
                    {
                        throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                    }

                    // The first, second and third dash-separated parts are used as year, month and
                    // day. An impossible combination throws ArgumentOutOfRangeException, which is
                    // also wrapped below.
                    DateTime buildDate = new DateTime(int.Parse(buildDateString[0], CultureInfo.InvariantCulture), int.Parse(buildDateString[1], CultureInfo.InvariantCulture), int.Parse(buildDateString[2], CultureInfo.InvariantCulture));

                    // Get Printer board Id
                    String printerSerialNumber = GetPrinterVersion(VersionInfoOption.SerialNumber);

                    // The serial text is split on space, dash and colon, and the last piece
                    // becomes the board id: "SN: 12-345" yields "345".
                    String[] boardIdStringArray = printerSerialNumber.Split(new char[] { ' ', '-', ':' });
                    if (boardIdStringArray.Length < 1)
                    {
                        throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                    }

                    // BoardId retrieved;
                    String boardId = boardIdStringArray[boardIdStringArray.Length - 1];

                    String bllVersion = null;
                    // The BLL status is optional. A failure leaves bllVersion null, and the BLL
                    // line is then left out of the combined version text.
                    try
                    {
                        bllVersion = "BLL " + _bll4Device.GetStatusInfo();
                    }
                    catch { }

                    string lcaVersion = string.Empty;
                    lcaVersion += printerVersion;
                    lcaVersion += " ";
                    lcaVersion += buildDate.ToShortDateString();
                    lcaVersion += ", LCA: ";
                    lcaVersion += tmFpgaVers;


                    if (!string.IsNullOrEmpty(bllVersion))
                    {
                        lcaVersion += "\r\nBLL: ";
                        lcaVersion += bllVersion;
                    }

                    DeviceTypeInformation deviceTypeInformation = CreateTypeInformation();
                    ApplyVersionInformation(writtenIn, "SDxxx", boardId, swVersion, buildDate, lcaVersion, deviceTypeInformation, false);

                    // Capability flags are read before the state becomes Connected. If KU fails,
                    // the catch closes the channel and the device stays disconnected.
                    _printerCapabilities = GetPrinterProperty();

                    SetDeviceState(DeviceState.Normal);
                    SetConnectionState(ConnectionState.Connected);
                }
                catch (Exception ex)
                {
                    // Any failure closes the channel and surfaces as DeviceConnectError, with the
                    // original as the inner exception. ConnectionState is left unchanged.
                    Communication.Disconnect();
                    throw new DeviceException(DeviceErrorCode.DeviceConnectError, ex);
                }
                Trace.Write("Cox70Tx.Connect() finished", TraceLevel.Info, "Cox70Tx", "CDL");
            }
        }

        public override void Disconnect()
        {
            lock (Synchronizer)
            {
                Trace.Write("Cox70Tx.Disconnect() entered", TraceLevel.Info, "Cox70Tx", "CDL");
                try
                {
                    // Errors while closing are swallowed so Disconnect never throws. The device
                    // and connection states are updated only when closing succeeds.
                    Communication.Disconnect();
                    SetDeviceState(DeviceState.Unknown);
                    SetConnectionState(ConnectionState.Disconnected);
                }
                catch
                {

                }
                finally
                {
                    // The caches are reset whatever happened above, so the next Connect and the
                    // lazy properties start from defaults: tray 0, async Off, a 4000 ms feed
                    // timeout and preheating off. Scanner, preheat timeout and tray count are read
                    // again on next use.
                    _actualTrayNumberCache = 0;
                    _asyncModeCache = Cox70Tx.AsyncMode.Off;
                    _feedTimeoutCache = 4000;
                    _barcodeScannerInstalledCache = null;
                    _preheatTimoutCache = null;
                    _trayCountCache = null;
                    _printerCapabilities = 0;
                    _preheatingEnabled = false;

                }
                Trace.Write("Cox70Tx.Disconnect() finished", TraceLevel.Info, "Cox70Tx", "CDL");
            }
        }


        /// <summary>
        /// Frames a command as ESC, the ASCII text, then CR, so "KE" becomes four bytes: 0x1B, 'K',
        /// 'E', 0x0D. Characters outside ASCII are encoded as '?'. Null and empty commands both
        /// throw ArgumentNullException.
        /// </summary>
        protected static byte[] StringToCommand(string command)
        {
            if (string.IsNullOrEmpty(command))
            {
                throw new ArgumentNullException("command");
            }

            byte[] message = new byte[command.Length + 2];

            // every message starts with the escape character
            message[0] = 0x1b;

            Encoding.ASCII.GetBytes(command, 0, command.Length, message, 1);

            // every message ends with carriage return
            message[command.Length + 1] = 0x0d;

            return message;
        }

        /// <summary>
        /// Writes length bytes and always waits 10 ms before checking the count, so even a short
        /// write pays the delay. A short write and a CommunicationException both become
        /// MessageWriteError, which the retry loops in Command and the poll methods treat as
        /// transient.
        /// </summary>
        private void WriteCommunication(byte[] data, int length, int timeout)
        {
            int bytesWritten = 0;
            try
            {
                Communication.Write(data, length, out bytesWritten, timeout);

                // It seems to be necessary to wait for ~10 ms
                // directly after writing to the printer.
                // Reading from the printer always yields the
                // error Timeout if this isn't done.
                Thread.Sleep(10);

                if (bytesWritten != length)
                {
                    throw new DeviceException(DeviceErrorCode.MessageWriteError);
                }
            }
            catch (CommunicationException ex)
            {
                throw new DeviceException(DeviceErrorCode.MessageWriteError, ex);
            }
        }

        /// <summary>
        /// Same as the overload above, but writes from a start offset through WriteOffset.
        /// </summary>
        private void WriteCommunication(byte[] data, int start, int length, int timeout)
        {
            int bytesWritten = 0;
            try
            {
                Communication.WriteOffset(data, start, length, out bytesWritten, timeout);

                // It seems to be necessary to wait for ~10 ms
                // directly after writing to the printer.
                // Reading from the printer always yields the
                // error Timeout if this isn't done.
                Thread.Sleep(10);

                if (bytesWritten != length)
                {
                    throw new DeviceException(DeviceErrorCode.MessageWriteError);
                }
            }
            catch (CommunicationException ex)
            {
                throw new DeviceException(DeviceErrorCode.MessageWriteError, ex);
            }
        }


        /// <summary>
        /// A reply is complete only when it has at least two bytes and ends with a zero byte. A
        /// lone zero byte is rejected, so every accepted answer carries at least one character of
        /// text.
        /// </summary>
        private static bool IsMessageComplete(byte[] message, int length)
        {
            bool isComplete = (length > 1) && (message[length - 1] == 0x00);
            return isComplete;
        }

        private static void CheckMessageComplete(byte[] message, int length)
        {
            if (!IsMessageComplete(message, length))
            {
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            }
        }

        /// <summary>
        /// Makes a single Read of up to 256 bytes, with no reassembly across reads. Zero bytes
        /// received and a CommunicationException both map to MessageReadError, so retry loops
        /// handle a silent printer and a port error alike. The result is trimmed to the exact
        /// length received.
        /// </summary>
        private byte[] ReadCommunication(int timeout)
        {
            byte[] buffer = new byte[0];
            int length = 0;
            byte[] tmpBuffer = new byte[Constants.READ_BUFFER_SIZE];
            try
            {
                Communication.Read(ref tmpBuffer, tmpBuffer.Length, out length, timeout);
                if (length == 0)
                {
                    throw new DeviceException(DeviceErrorCode.MessageReadError);
                }
                buffer = new byte[length];

                Array.Copy(tmpBuffer, buffer, length);
            }
            catch (CommunicationException ex)
            {
                throw new DeviceException(DeviceErrorCode.MessageReadError, ex);
            }
            return buffer;
        }

        public void StartThermoHeadCleaningCycle(int cycles)
        {
            Trace.Write("Cox70Tx.StartThermoHeadCleaningCycle() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            string command = string.Format(CultureInfo.InvariantCulture, "KW {0}", cycles);

            lock (Synchronizer)
            {
                Command(command);
                // The lock is held through 2.5 s of sleep per cycle, so 4 cycles block every other
                // caller for 10 s. A negative count makes Thread.Sleep throw
                // ArgumentOutOfRangeException after KW was already sent.
                Thread.Sleep(cycles * 2500);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
            Trace.Write("Cox70Tx.StartThermoHeadCleaningCycle() finished", TraceLevel.Info, "Cox70Tx", "CDL");

        }
        #endregion

        #region printer library

        public string GetPrinterError()
        {
            return GetPrinterError(Constants.DEFAULT_READ_ERROR_TIMEOUT);

        }

        /// <summary>
        /// Polls KE with a 250 ms write and 100 ms read timeout until an answer of at least 4
        /// characters arrives. Read and write errors are retried every 22 ms until timeout ms have
        /// passed since the first try. Any other DeviceException, including MessageNotComplete for
        /// a short answer, is thrown at once. At least one attempt is made even with a timeout of
        /// 0.
        /// </summary>
        public string GetPrinterError(int timeout)
        {
            string message = string.Empty;
            DateTime start = DateTime.Now;

            Exception exception = null;
            do
            {
                try
                {
                    exception = null;
                    message = CommandDirect("KE", 250, 100);
                    if (message.Length < 4)
                    {
                        throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                    }

                    return message;
                }
                catch (DeviceException ex)
                {
                    exception = ex;
                    switch (ex.Error)
                    {
                        case DeviceErrorCode.MessageReadError:
                        case DeviceErrorCode.MessageWriteError:
                            break;

                        default:
                            throw;
                    }
                }

                Thread.Sleep(22);
            }
            while (!TimeHelper.IsTimeExpired(start, timeout));

            // Rethrows the last read or write error once the window has run out.
            if (exception != null)
            {
                throw exception;
            }

            return message;
        }

        private string CommandDirect(string command)
        {
            return CommandDirect(command, Constants.DEFAULT_WRITE_TIMEOUT, Constants.DEFAULT_READ_TIMEOUT);
        }

        /// <summary>
        /// One request/answer exchange with no retry: it frames the command, writes it, reads once,
        /// requires the closing zero byte and returns the ASCII text without that byte. The lock
        /// keeps another thread's command from slipping between the write and the read, which would
        /// hand this caller the wrong answer.
        /// </summary>
        private string CommandDirect(string command, int writeTimeout, int readTimeout)
        {
            string message = string.Empty;

            lock (Synchronizer)
            {
                byte[] rawCommand = StringToCommand(command);

                WriteCommunication(rawCommand, rawCommand.Length, writeTimeout);

                byte[] receivedBytes = ReadCommunication(readTimeout);
                CheckMessageComplete(receivedBytes, receivedBytes.Length);

                // Drops the closing zero byte, so the 16 bytes of "   0 printer ok" plus 0x00
                // become a 15-character string.
                int messageLength = receivedBytes.Length - 1;

                message = (new ASCIIEncoding()).GetString(receivedBytes, 0, messageLength);
            }

            return message;
        }


        private void Command(string command)
        {
            Command(command, Constants.DEFAULT_WRITE_TIMEOUT);
        }

        /// <summary>
        /// Write-only: the command is framed and sent, and no answer is read. Write or read errors
        /// are retried every 11 ms until timeout ms have passed since the first try. The same value
        /// is the per-write timeout, so one slow write can use up the whole window. Other
        /// DeviceExceptions propagate at once. Callers that need the outcome follow with
        /// GetPrinterError and CheckErrorAnswer.
        /// </summary>
        private void Command(string command, int timeout)
        {
            Exception exception = null;
            DateTime start = DateTime.Now;
            do
            {
                try
                {
                    byte[] rawCommand = StringToCommand(command);

                    WriteCommunication(rawCommand, rawCommand.Length, timeout);

                    return;
                }
                catch (DeviceException ex)
                {
                    exception = ex;
                    switch (ex.Error)
                    {
                        case DeviceErrorCode.MessageReadError:
                        case DeviceErrorCode.MessageWriteError:
                            break;

                        default:
                            throw;
                    }
                }
                Thread.Sleep(11);
            }
            while (!TimeHelper.IsTimeExpired(start, timeout));

            if (exception != null)
            {
                throw exception;
            }
        }

        /// <summary>
        /// Turns a KE status text into a return or a DeviceException. Null or empty text throws
        /// MessageNoResponse, fewer than 4 characters throws MessageNotComplete, and non-numeric
        /// first 4 characters throw MessageError.
        /// </summary>
        public void CheckErrorAnswer(string message)
        {
            if (string.IsNullOrEmpty(message))
            {
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            }

            if (message.Length < 4)
            {
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            }

            // Only the first 4 characters hold the code. Leading white space is trimmed, so "   0
            // printer ok" gives 0 and returns at once.
            string errorSubString = message.Substring(0, 4);
            errorSubString = errorSubString.TrimStart(null);

            int errorCode;
            bool errorCodeParsed = int.TryParse(errorSubString, out errorCode);

            if (!errorCodeParsed)
            {
                throw new DeviceException(DeviceErrorCode.MessageError, "error when parsing status message");
            }

            if (errorCode == 0)
            {
                return;
            }

            // The code splits into a class (the hundreds) and a response type (the last two
            // digits): 1504 gives class 15 and type 4, and 2304 gives class 23 and type 4.
            int errorClass = errorCode / 100;
            int responseType = errorCode % 100;

            // Simulation of SRI2 error codes
            switch ((Cox70TxErrorCode)errorClass)
            {
                // Invalid command and invalid parameter are decided by class alone, before the
                // response type is looked at.
                case Cox70TxErrorCode.InvalidCommand:
                    throw new DeviceException(DeviceErrorCode.MessageInvalidCommand);

                case Cox70TxErrorCode.InvalidParam:
                    throw new DeviceException(DeviceErrorCode.MessageInvalidParameter);

                default:
                    // For every other class the response type decides. A plain message counts as
                    // success, and no-ticket and mechanical errors map directly. Only OtherError
                    // looks back at the class to pick a feed, print, transport, head, warm-up or
                    // printer-specific exception.
                    switch ((Cox70TxResponseType)responseType)
                    {
                        case Cox70TxResponseType.Message:
                            // printer message without failure!
                            return;

                        case Cox70TxResponseType.NoTicket:
                            throw new DeviceException(DeviceErrorCode.NoTicket);

                        case Cox70TxResponseType.MechanicalError:
                            throw new DeviceException(DeviceErrorCode.DeviceMechanicalError);

                        case Cox70TxResponseType.OtherError:
                            switch ((Cox70TxErrorCode)errorClass)
                            {
                                case Cox70TxErrorCode.FeedError: throw new DeviceException(DeviceErrorCode.TicketFeedError);
                                case Cox70TxErrorCode.ReverseFeedError: throw new DeviceException(DeviceErrorCode.TicketFeedError);
                                case Cox70TxErrorCode.PrintError: throw new DeviceException(DeviceErrorCode.TicketPrintError);
                                case Cox70TxErrorCode.TransportError: throw new DeviceException(DeviceErrorCode.TicketTransportError);
                                // Scanner, barcode-data, ticket-length and object-placement
                                // classes raise Cox70TxDeviceException carrying the class, so
                                // callers can tell which one occurred.
                                case Cox70TxErrorCode.BarcodeScannerError: throw new Cox70TxDeviceException((Cox70TxErrorCode)errorClass);
                                case Cox70TxErrorCode.BarcodeData: throw new Cox70TxDeviceException((Cox70TxErrorCode)errorClass);
                                case Cox70TxErrorCode.ThermoHeadError: throw new DeviceException(DeviceErrorCode.DeviceThermoHeadError);

                                case Cox70TxErrorCode.WrongTicketLength: throw new Cox70TxDeviceException((Cox70TxErrorCode)errorClass);
                                case Cox70TxErrorCode.PrinterWarmingUp: throw new DeviceException(DeviceErrorCode.DeviceWarmingUp);
                                case Cox70TxErrorCode.ObjectNotEntirelyOnTicket: throw new Cox70TxDeviceException((Cox70TxErrorCode)errorClass);

                                // Pressure and intensity classes, and any class not listed, fall
                                // back to the generic DeviceError.
                                case Cox70TxErrorCode.PrintPressureLowError:
                                case Cox70TxErrorCode.PrintPressureHighError:
                                case Cox70TxErrorCode.PrintIntensityError:
                                default: throw new DeviceException(DeviceErrorCode.DeviceError);
                            }

                        // Any response type other than the four handled above is a generic
                        // DeviceError.
                        default: throw new DeviceException(DeviceErrorCode.DeviceError);
                    }
            }
        }

        /// <summary>
        /// Sends "KV n" with fixed 500 ms write and read timeouts. This is a single exchange;
        /// GetPrinterVersion does the retrying.
        /// </summary>
        private string PollPrinterVersion(VersionInfoOption option)
        {
            string version = string.Empty;
            string command = string.Format(CultureInfo.InvariantCulture, "KV {0}", (int)option);
            version = CommandDirect(command, 500, 500);

            return version;
        }

        public string GetPrinterVersion(VersionInfoOption option)
        {
            return GetPrinterVersion(option, Constants.DEFAULT_COMMAND_TIMEOUT);
        }

        /// <summary>
        /// Retries the version query every 22 ms on read and write errors for up to timeout ms
        /// (3000 by default), holding the lock for the whole loop. Other errors, including an
        /// answer without the closing zero byte, propagate at once.
        /// </summary>
        public string GetPrinterVersion(VersionInfoOption option, int timeout)
        {
            string version = String.Empty;
            Exception exception = null;

            DateTime startTime = DateTime.Now;

            lock (Synchronizer)
            {
                do
                {
                    try
                    {
                        version = PollPrinterVersion(option);

                        return version;
                    }
                    catch (DeviceException ex)
                    {
                        exception = ex;
                        switch (ex.Error)
                        {
                            case DeviceErrorCode.MessageReadError:
                            case DeviceErrorCode.MessageWriteError:
                                break;

                            default:
                                throw;
                        }
                    }
                    Thread.Sleep(22);
                }
                while (!TimeHelper.IsTimeExpired(startTime, timeout));
            }

            if (exception != null)
            {
                throw exception;
            }

            return version;
        }

        /// <summary>
        /// The id comes from the Bll4 helper; any exception from it reaches the caller unchanged.
        /// </summary>
        public UInt32 GetKeyDetectorId()
        {
            return _bll4Device.GetId();
        }

        /// <summary>
        /// Reads parameter n with "KA n" and parses the whole answer as an invariant integer.
        /// Surrounding white space is allowed, but any other extra text throws FormatException. An
        /// empty answer throws MessageNotComplete.
        /// </summary>
        public int ReadPrinterParam(PrinterParamOption option)
        {
            int value = 0;

            string printerParameterString = ReadPrinterParamString(option);

            if (printerParameterString.Length < 1)
            {
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            }

            value = int.Parse(printerParameterString, CultureInfo.InvariantCulture);

            return value;
        }

        /// <summary>
        /// A single exchange with the default 1000 ms write and 1500 ms read timeouts and no retry.
        /// </summary>
        public string ReadPrinterParamString(PrinterParamOption option)
        {
            return CommandDirect(string.Format(CultureInfo.InvariantCulture, "KA {0}", (int)option));
        }

        public int GetPrintStrobeTime()
        {
            return ReadPrinterParam(PrinterParamOption.PrintStrobeTime);
        }

        /// <summary>
        /// Sends "+L n". The cache is updated only after the status check passes, or at once with
        /// error checking off, so a rejected value keeps the old cached one.
        /// </summary>
        public void SetPrintStrobeTime(int printIntensity)
        {
            string command = string.Format(CultureInfo.InvariantCulture, "+L {0}", printIntensity);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }

                _printStrobeTimeCache = printIntensity;
            }
        }

        /// <summary>
        /// Sends only when the value differs from the cached one; the first call may read the
        /// printer through PrintIntensity. With cache 100 and a request for 120, "+L 120" is sent
        /// and 120 cached, and a second request for 120 sends nothing.
        /// </summary>
        public void AdjustPrintStrobeTime(int newPrintIntensity)
        {
            if (PrintIntensity != newPrintIntensity)
            {
                SetPrintStrobeTime(newPrintIntensity);
            }
        }

        /// <summary>
        /// Lazy: the first read asks the printer with KA 1. Later reads return the cached value,
        /// even across reconnects, until a Set method stores a new one.
        /// </summary>
        public int PrintIntensity
        {
            get
            {
                int printIntensity;
                lock (Synchronizer)
                {
                    if (_printStrobeTimeCache == null)
                    {
                        _printStrobeTimeCache = GetPrintStrobeTime();
                    }

                    printIntensity = _printStrobeTimeCache.Value;
                }

                return printIntensity;
            }
        }

        public int GetMetamorphosisPrintStrobeTime()
        {
            return ReadPrinterParam(PrinterParamOption.MetamorphosisPrintStrobeTime);
        }

        /// <summary>
        /// "+M" variant for metamorphosis printing, with the same caching rule as
        /// SetPrintStrobeTime.
        /// </summary>
        public void SetMetamorphosisPrintStrobeTime(int printIntensity)
        {
            string command = string.Format(CultureInfo.InvariantCulture, "+M {0}", printIntensity);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
                _printMetamorphosisStrobeTimeCache = printIntensity;
            }
        }

        /// <summary>
        /// Compares with PrintIntensityMetamorphosis, which may read parameter 5 on first use, and
        /// sends only on a difference.
        /// </summary>
        public void AdjustMetamorphosisPrintStrobeTime(int newPrintIntensity)
        {
            if (PrintIntensityMetamorphosis != newPrintIntensity)
            {
                SetMetamorphosisPrintStrobeTime(newPrintIntensity);
            }
        }

        public int PrintIntensityMetamorphosis
        {
            get
            {
                int printIntensity;
                lock (Synchronizer)
                {
                    if (_printMetamorphosisStrobeTimeCache == null)
                    {
                        _printMetamorphosisStrobeTimeCache = GetMetamorphosisPrintStrobeTime();
                    }

                    printIntensity = _printMetamorphosisStrobeTimeCache.Value;
                }

                return printIntensity;
            }
        }

        public int GetEraseStrobeTime()
        {
            return ReadPrinterParam(PrinterParamOption.EraseStrobeTime);
        }

        /// <summary>
        /// "+D" sets the erase strobe time. The cache changes only after the status check, if
        /// enabled, passes.
        /// </summary>
        public void SetEraseStrobeTime(int eraseIntensity)
        {
            string command = string.Format(CultureInfo.InvariantCulture, "+D {0}", eraseIntensity);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
                _eraseStrobeTimeCache = eraseIntensity;
            }
        }

        public void AdjustEraseStrobeTime(int newEraseIntensity)
        {
            if (EraseIntensity != newEraseIntensity)
            {
                SetEraseStrobeTime(newEraseIntensity);
            }
        }

        public int EraseIntensity
        {
            get
            {
                int eraseIntensity;

                lock (Synchronizer)
                {
                    if (_eraseStrobeTimeCache == null)
                    {
                        _eraseStrobeTimeCache = GetEraseStrobeTime();
                    }

                    eraseIntensity = _eraseStrobeTimeCache.Value;
                }
                return eraseIntensity;
            }
        }

        public int GetMetamorphosisEraseStrobeTime()
        {
            return ReadPrinterParam(PrinterParamOption.MetamorphosisEraseStrobeTime);
        }

        /// <summary>
        /// Sends only when the cached, lazily read metamorphosis erase value differs from the new
        /// one.
        /// </summary>
        public void AdjustMetamorphosisEraseStrobeTime(int newEraseIntensity)
        {
            if (EraseIntensityMetamorphosis != newEraseIntensity)
            {
                SetMetamorphosisEraseStrobeTime(newEraseIntensity);
            }
        }

        /// <summary>
        /// "+N" variant for metamorphosis erasing, cached like the other strobe times.
        /// </summary>
        public void SetMetamorphosisEraseStrobeTime(int eraseIntensity)
        {
            string command = string.Format(CultureInfo.InvariantCulture, "+N {0}", eraseIntensity);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }

                _eraseMetamorphosisStrobeTimeCache = eraseIntensity;
            }
        }

        public int EraseIntensityMetamorphosis
        {
            get
            {
                int eraseIntensity;

                lock (Synchronizer)
                {
                    if (_eraseMetamorphosisStrobeTimeCache == null)
                    {
                        _eraseMetamorphosisStrobeTimeCache = GetMetamorphosisEraseStrobeTime();
                    }

                    eraseIntensity = _eraseMetamorphosisStrobeTimeCache.Value;
                }
                return eraseIntensity;
            }
        }

        /// <summary>
        /// Queries "KU 1" and passes the answer through CheckErrorAnswer. It then expects at least
        /// 6 characters starting with "2304", and parses the single character at index 5 as the
        /// flag value, so "2304 1" gives 1. A non-digit there throws FormatException.
        /// </summary>
        public int GetPrinterProperty()
        {
            int propertyValue = 0;

            string answer = CommandDirect("KU 1");

            CheckErrorAnswer(answer);

            if (answer.Length < 6)
            {
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            }

            if (!answer.StartsWith("2304", StringComparison.OrdinalIgnoreCase))
            {
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            }

            propertyValue = int.Parse(answer.Substring(5, 1), CultureInfo.InvariantCulture);

            return propertyValue;
        }

        public bool MetamorphosisSupported
        {
            get
            {
                // Only bit 0x01 counts, so flag values 1 and 3 enable metamorphosis and 0 or 2 do
                // not.
                return ((_printerCapabilities & (int)PrinterCapabilities.Metamorphosis) == 0 ? false : true);
            }
        }

        /// <summary>
        /// Lazy: the KS query runs at most once per connection, and Disconnect clears the cached
        /// answer.
        /// </summary>
        public bool HasBarcodeScanner
        {
            get
            {
                bool barcodeScannerInstalled;
                lock (Synchronizer)
                {
                    if (_barcodeScannerInstalledCache == null)
                    {
                        _barcodeScannerInstalledCache = GetBarcodeScannerStatus();
                    }

                    barcodeScannerInstalled = _barcodeScannerInstalledCache.Value;
                }

                return barcodeScannerInstalled;
            }
        }

        /// <summary>
        /// Sends KS, then reads the KE answer and reports true only when it equals "   0 printer
        /// ok", ignoring case. The answer skips CheckErrorAnswer and the ErrorCheck flag is
        /// ignored, so any error answer just means false. Read failures still throw.
        /// </summary>
        public bool GetBarcodeScannerStatus()
        {
            bool barcodeScannerInstalled = false;

            lock (Synchronizer)
            {
                Command("KS");

                string message = GetPrinterError();

                barcodeScannerInstalled = (string.Compare(message, "   0 printer ok", StringComparison.OrdinalIgnoreCase) == 0);
            }
            return barcodeScannerInstalled;
        }

        /// <summary>
        /// Read once through parameter 0x0D and cached until Disconnect. InitPrinter and FeedTicket
        /// use it to decide whether KR positioning applies.
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1721:PropertyNamesShouldNotMatchGetMethods")]
        public int TrayCount
        {
            get
            {
                int trayCount;
                lock (Synchronizer)
                {
                    if (_trayCountCache == null)
                    {
                        _trayCountCache = GetTrayCount();
                    }

                    trayCount = _trayCountCache.Value;
                }

                return trayCount;
            }
        }

        public int GetTrayCount()
        {
            return ReadPrinterParam(PrinterParamOption.TrayCount);
        }

        /// <summary>
        /// Fraction of the 1024-line height. The setter rounds to the nearest line: 0.25 gives
        /// (int)(256 + 0.5) = 256, which reads back as 0.25. Values are not range-checked, so 1.0
        /// stores 1024.
        /// </summary>
        public float EraseFrom
        {
            get
            {
                return
                (float)this.eraseRange.From / (float)Constants.PrintableArea.Height;
            }
            set
            {
                this.eraseRange.From = (int)(value * Constants.PrintableArea.Height + 0.5);
            }
        }

        public float EraseTo
        {
            get
            {
                return ((float)(this.eraseRange.To)) / ((float)Constants.PrintableArea.Height);
            }
            set
            {
                this.eraseRange.To = (int)(value * Constants.PrintableArea.Height + 0.5);
            }
        }

        private bool ErrorCheck
        {
            get
            {
                bool errorCheck;
                lock (Synchronizer)
                {
                    errorCheck = _errorCheck;
                }
                return errorCheck;
            }
        }

        /// <summary>
        /// Returns the previous value, so callers can switch checking off around a batch of
        /// commands and restore it in a finally block, as SendPrintData and PrintBWBuffer do.
        /// </summary>
        public bool EnableErrorCheck(bool newValue)
        {
            bool oldValue;

            lock (Synchronizer)
            {
                oldValue = _errorCheck;
                _errorCheck = newValue;
            }
            return oldValue;
        }

        public AsyncMode AsynchronousMode
        {
            get
            {
                AsyncMode asyncMode;
                lock (Synchronizer)
                {
                    asyncMode = _asyncModeCache;
                }

                return asyncMode;
            }
        }

        /// <summary>
        /// Sends "KO n". The mirror changes only after the status check, if enabled, passes.
        /// </summary>
        public void SetAsynchronousMode(AsyncMode asyncMode)
        {
            string command = string.Format(CultureInfo.InvariantCulture, "KO {0}", (int)asyncMode);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
                _asyncModeCache = asyncMode;
            }
        }

        /// <summary>
        /// Answers from the local mirror without asking the printer; Enabled (1) and Extended (3)
        /// both count.
        /// </summary>
        public bool IsAsyncModeEnabled()
        {
            bool isAsyncModeEnabled = false;
            lock (Synchronizer)
            {
                isAsyncModeEnabled = ((_asyncModeCache == AsyncMode.Enabled) || (_asyncModeCache == AsyncMode.Extended));
            }

            return isAsyncModeEnabled;
        }


        /// <summary>
        /// Positive steps use option 0, and zero or negative steps option 1; the magnitude is
        /// always sent. So -30 gives "MM 30 1" and 0 gives "MM 0 1". int.MinValue makes Math.Abs
        /// throw OverflowException before anything is sent.
        /// </summary>
        public void MoveTicket(int steps)
        {
            Trace.Write("Cox70Tx.MoveTicket() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            int option = (steps > 0) ? 0 : 1;

            string command = string.Format(CultureInfo.InvariantCulture, "MM {0} {1}", Math.Abs(steps), option);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// Validates 1..3 before any I/O. It sends "KR n 1" to also feed or "KR n 0" to only move,
        /// then waits a fixed 300 ms.
        /// </summary>
        public void PositionateTray(int trayNumber, bool feedTicket)
        {
            Trace.Write("Cox70Tx.PositionateTray() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            if (trayNumber < 1)
            {
                throw new ArgumentOutOfRangeException("trayNumber", "tray number is out of valid range (1 to 3)");
            }
            if (trayNumber > 3)
            {
                throw new ArgumentOutOfRangeException("trayNumber", "tray number is out of valid range (1 to 3)");
            }

            string command = string.Format(CultureInfo.InvariantCulture, "KR {0} {1}", trayNumber, feedTicket ? 1 : 0);

            lock (Synchronizer)
            {
                Command(command);

                Thread.Sleep(300);  // Request 100ms - but this here works...

                // In async mode no status is read: a tray change, judged against the cached tray,
                // gets a further 850 ms pause and the same tray gets none. Otherwise, with error
                // checking on, the status is awaited for up to 10 s.
                if (IsAsyncModeEnabled())
                {
                    if (trayNumber != _actualTrayNumberCache)
                    {
                        Thread.Sleep(850); // or 5x150 
                    }
                }
                else
                {
                    if (ErrorCheck)
                    {
                        string message = GetPrinterError(10000);
                        CheckErrorAnswer(message);
                    }
                }

                // Reached only when nothing above threw, so a failed positioning keeps the old
                // tray number.
                _actualTrayNumberCache = trayNumber;
            }
        }

        public int FeedTimeout
        {
            get
            {
                int feedTimeout;

                lock (Synchronizer)
                {
                    feedTimeout = _feedTimeoutCache;
                }

                return feedTimeout;
            }
        }

        /// <summary>
        /// Accepts 1000..20000 ms but sends whole seconds, truncated: 2500 ms sends "KN 2" while
        /// 2500 is cached. The range check runs before the lock and any I/O.
        /// </summary>
        public void SetFeedTimeout(int timeout)
        {
            if (timeout < 1000)
            {
                throw new ArgumentException("feed timeout must be greater or equal than 1000", "timeout");
            }
            if (timeout > 20000)
            {
                throw new ArgumentException("feed timeout must be less or equal than 20000", "timeout");
            }

            Trace.Write("Cox70Tx.SetFeedTimeout() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            int timeSec = timeout / 1000;
            string command = string.Format(CultureInfo.InvariantCulture, "KN {0}", timeSec);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
                _feedTimeoutCache = timeout;
            }
        }

        /// <summary>
        /// Clamps instead of throwing: 500 becomes 1000 and 25000 becomes 20000. Nothing is sent
        /// when the clamped value equals the cached FeedTimeout. Because the cache is compared, not
        /// the printer, 4000 right after a Disconnect is treated as already set.
        /// </summary>
        public void ApplyFeedTimeout(int timeout)
        {
            Trace.Write("Cox70Tx.ApplyFeedTimeout() entered", TraceLevel.Info, "Cox70Tx", "CDL");
            int newFeedTimeout = timeout;

            if (newFeedTimeout < 1000)
            {
                newFeedTimeout = 1000;
            }

            if (timeout > 20000)
            {
                newFeedTimeout = 20000;
            }

            if (newFeedTimeout != FeedTimeout)
            {
                SetFeedTimeout(newFeedTimeout);
            }
            Trace.Write("Cox70Tx.ApplyFeedTimeout() finished", TraceLevel.Info, "Cox70Tx", "CDL");
        }


        /// <summary>
        /// Any blocked barrier counts as inserted; the state is 0 only when both sensors read 0.
        /// </summary>
        public bool IsTicketInserted()
        {
            return !(GetPhotoElectricBarrierState() == 0);
        }

        /// <summary>
        /// Read position and print position are the same check here.
        /// </summary>
        public bool IsTicketInReadPosition()
        {
            return IsTicketInPrintPosition();
        }

        public int GetPhotoElectricBarrierState()
        {
            return GetPhotoElectricBarrierState(Constants.DEFAULT_COMMAND_TIMEOUT);
        }

        /// <summary>
        /// Retries KP every 22 ms for up to timeout ms (3000 by default) on read, write, parse and
        /// unexpected-prefix errors. A wrong-length answer raises MessageNotComplete, which is not
        /// in the list and propagates at once.
        /// </summary>
        public int GetPhotoElectricBarrierState(int timeout)
        {
            int barrierState = 0;

            Exception exception = null;
            DateTime startTime = DateTime.Now;

            lock (Synchronizer)
            {
                do
                {
                    try
                    {
                        exception = null;
                        barrierState = PollPhotoElectricBarrierState();

                        return barrierState;
                    }
                    catch (DeviceException ex)
                    {
                        exception = ex;
                        switch (ex.Error)
                        {
                            case DeviceErrorCode.MessageError:
                            case DeviceErrorCode.MessageUnexpectedResponse:
                            case DeviceErrorCode.MessageReadError:
                            case DeviceErrorCode.MessageWriteError:
                                break;

                            default:
                                throw;
                        }
                    }
                    Thread.Sleep(22);
                }
                while (!TimeHelper.IsTimeExpired(startTime, timeout));
            }

            if (exception != null)
            {
                throw exception;
            }

            return barrierState;
        }

        /// <summary>
        /// Expects exactly 8 characters starting with "1604". The digits at index 5 and 7 are the
        /// two sensors, so "1604 1 0" gives 1 and "1604 0 0" gives 0. The characters at index 4 and
        /// 6 are not checked.
        /// </summary>
        private int PollPhotoElectricBarrierState()
        {
            int barrierState = 0;

            string message = CommandDirect("KP", 500, 100);

            if (message.Length != 8)
            {
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            }

            if (!message.StartsWith("1604", StringComparison.OrdinalIgnoreCase))
            {
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            }

            int sensor1;
            bool isSensor1Parsed = Int32.TryParse(message.Substring(5, 1), out sensor1);
            if (!isSensor1Parsed)
            {
                throw new DeviceException(DeviceErrorCode.MessageError, "Error when parsing answer to KP command!");
            }

            int sensor2;
            bool isSensor2Parsed = Int32.TryParse(message.Substring(7, 1), out sensor2);
            if (!isSensor2Parsed)
            {
                throw new DeviceException(DeviceErrorCode.MessageError, "Error when parsing answer to KP command!");
            }

            barrierState = ((sensor1 == 0 && sensor2 == 0) ? 0 : 1);

            return barrierState;
        }

        /// <summary>
        /// Queries "KP 1" with a 250 ms write and 100 ms read timeout. The answer needs at least 6
        /// characters, an accepted prefix and a digit at index 5, where "1" means in print position
        /// and any other digit means not.
        /// </summary>
        private bool PollTicketInPrintPosition()
        {
            bool ticketInPrintPosition = false;

            string message = CommandDirect("KP 1", 250, 100);

            if (message.Length < 6)
            {
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            }

            // The answer is accepted if it starts with "1604" or if its
            // characters 1 to 3 are "604"; the position digit follows at index 5.

            if (!message.StartsWith("1604", StringComparison.OrdinalIgnoreCase) && !(message.Substring(1, 3) == "604"))
            {
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            }

            if (!Char.IsDigit(message, 5))
            {
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            }

            string positionSubString = message.Substring(5, 1);

            ticketInPrintPosition = (string.Compare(positionSubString, "1", StringComparison.OrdinalIgnoreCase) == 0);

            return ticketInPrintPosition;
        }

        public bool IsTicketInPrintPosition()
        {
            return IsTicketInPrintPosition(Constants.DEFAULT_READ_ERROR_TIMEOUT);
        }

        /// <summary>
        /// Returns the first successfully parsed answer, true or false, without waiting for a
        /// ticket. Only transient message, read and write errors are retried, within a 2000 ms
        /// default window.
        /// </summary>
        private bool IsTicketInPrintPosition(int timeout)
        {
            bool ticketInPrintPosition = false;

            Exception exception = null;
            DateTime startTime = DateTime.Now;

            lock (Synchronizer)
            {
                do
                {
                    try
                    {
                        exception = null;
                        ticketInPrintPosition = PollTicketInPrintPosition();

                        return ticketInPrintPosition;
                    }
                    catch (DeviceException ex)
                    {
                        exception = ex;
                        switch (ex.Error)
                        {
                            case DeviceErrorCode.MessageError:
                            case DeviceErrorCode.MessageReadError:
                            case DeviceErrorCode.MessageWriteError:
                                break;

                            default:
                                throw;
                        }
                    }
                    Thread.Sleep(22);
                }
                while (!TimeHelper.IsTimeExpired(startTime, timeout));
            }

            if (exception != null)
            {
                throw exception;
            }

            return ticketInPrintPosition;
        }

        /// <summary>
        /// The tray from the last successful PositionateTray, or 0 after Disconnect; the printer is
        /// not asked.
        /// </summary>
        public int ActualTrayPosition
        {
            get
            {
                int actualTrayPosition;
                lock (Synchronizer)
                {
                    actualTrayPosition = _actualTrayNumberCache;
                }
                return actualTrayPosition;
            }
        }

        public void FeedTicket(FeedPosition feedPosition)
        {
            Trace.Write("Cox70Tx.FeedTicket() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            switch (feedPosition)
            {
                case FeedPosition.Manual:
                    {
                        FeedTicketFromFront();
                        break;
                    }
                case FeedPosition.Tray:
                    {
                        FeedTicketFromActualTray();
                        break;
                    }
                case FeedPosition.Tray1:
                    {
                        // Tray1 uses KR positioning with feed when more than one tray is reported.
                        // With exactly one tray it feeds from the current tray with MI, and with
                        // none it is rejected.
                        if (TrayCount > 1)
                        {
                            // If tray changer is attached, switch to tray1 and feed
                            PositionateTray((int)feedPosition, true);
                        }
                        else if (TrayCount == 1)
                        {
                            FeedTicketFromActualTray();
                        }
                        else
                        {
                            throw new ArgumentException("Cox70Tx.FeedTicket() invalid feed position " + feedPosition.ToString());
                        }
                        break;
                    }
                case FeedPosition.Tray2:
                case FeedPosition.Tray3:
                    {
                        // Tray2 and Tray3 need more than one tray. (int)feedPosition is 2 or 3,
                        // matching the KR tray number.
                        if (TrayCount > 1)
                        {
                            // If tray changer is attached, switch to tray and feed
                            PositionateTray((int)feedPosition, true);
                        }
                        else
                        {
                            throw new ArgumentException("Cox70Tx.FeedTicket() invalid feed position " + feedPosition.ToString());
                        }
                        break;
                    }
                default:
                    {
                        throw new ArgumentException("Cox70Tx.FeedTicket() invalid feed position " + feedPosition.ToString());
                    }
            }
            Trace.Write("Cox70Tx.FeedTicket() finished", TraceLevel.Info, "Cox70Tx", "CDL");
        }

        /// <summary>
        /// MI feeds from the current tray, or MX when FastRetract is set. After a fixed 300 ms the
        /// status is awaited for up to 7 s, but only with error checking on and async mode off. In
        /// async mode the call returns after the sleep.
        /// </summary>
        public void FeedTicketFromActualTray(TransportOptions options)
        {
            lock (Synchronizer)
            {
                string command = "MI";
                if ((options & TransportOptions.FastRetract) != 0)
                {
                    command = "MX";
                }

                Command(command);

                Thread.Sleep(300);  // Request 100 ms - but this here works for me...

                if ((ErrorCheck) && (!IsAsyncModeEnabled()))
                {
                    string message = GetPrinterError(7000);
                    CheckErrorAnswer(message);
                }
            }
        }

        public void FeedTicketFromActualTray()
        {
            FeedTicketFromActualTray(TransportOptions.None);
        }

        /// <summary>
        /// Both overloads feed by positioning with "KR n 1", so they share PositionateTray's 1..3
        /// check and tray caching.
        /// </summary>
        public void FeedTicketFromTray(Tray tray)
        {
            PositionateTray((int)tray, true);
        }

        public void FeedTicketFromTray(int trayNumber)
        {
            PositionateTray(trayNumber, true);
        }

        /// <summary>
        /// KZ front feed. The status wait uses the cached FeedTimeout (4000 ms by default) as its
        /// polling window, matching the value last sent with KN.
        /// </summary>
        public void FeedTicketFromFront()
        {
            lock (Synchronizer)
            {
                Command("KZ");

                Thread.Sleep(300);  // Request 100 ms - but this here works for me...

                if ((ErrorCheck) && (!IsAsyncModeEnabled()))
                {
                    string message = GetPrinterError(FeedTimeout);
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// Applies a clamped feed timeout for this one feed and restores the previous one in
        /// finally, so a failed feed still resets it. The nested calls take the same lock again,
        /// which C# lock allows on the same thread.
        /// </summary>
        public void FeedTicketFromFront(int feedTimeout)
        {
            lock (Synchronizer)
            {
                int oldFeedTimeout = FeedTimeout;
                try
                {
                    ApplyFeedTimeout(feedTimeout);

                    FeedTicketFromFront();
                }
                finally
                {
                    ApplyFeedTimeout(oldFeedTimeout);
                }
            }
        }

        /// <summary>
        /// Sends ME, pauses a fixed 200 ms, then polls the status for up to 5 s with error checking
        /// on. Unlike the feed methods, this wait also happens in async mode.
        /// </summary>
        public void EjectTicket()
        {
            Trace.Write("Cox70Tx.EjectTicket() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            lock (Synchronizer)
            {
                Command("ME");

                Thread.Sleep(200);  // Request 100 ms - but this here works for me...

                if (ErrorCheck)
                {
                    string message = GetPrinterError(5000);
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// Same KZ command as FeedTicketFromFront, but with only a 10 ms pause before the status
        /// wait.
        /// </summary>
        public void RepositionateTicket()
        {
            lock (Synchronizer)
            {
                Command("KZ");

                Thread.Sleep(10);  // Request 10 ms

                if ((ErrorCheck) && (!IsAsyncModeEnabled()))
                {
                    String message = GetPrinterError(FeedTimeout);
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// Validates position 0..1023 and height 1..1023 before any I/O. It sends "KX 1 action
        /// position height", waits 500 ms, then always reads the status for up to 6 s, whatever the
        /// error-check flag says.
        /// </summary>
        public string ReadBarcode(int position, int height, ReadBarcodeErrorAction errorAction)
        {
            if (position < 0)
            {
                throw new ArgumentOutOfRangeException("position", "invalid value for position");
            }
            if (position > 1023)
            {
                throw new ArgumentOutOfRangeException("position", "invalid value for position");
            }
            if (height < 1)
            {
                throw new ArgumentOutOfRangeException("height", "invalid value for height");
            }
            if (height > 1023)
            {
                throw new ArgumentOutOfRangeException("height", "invalid value for height");
            }

            string barcode = string.Empty;

            lock (Synchronizer)
            {
                string command = string.Format(CultureInfo.InvariantCulture, "KX 1 {0} {1} {2}", (int)errorAction, position, height);

                Command(command);

                Thread.Sleep(500);

                string retVal = GetPrinterError(6000);
                CheckErrorAnswer(retVal);

                // Once CheckErrorAnswer accepts it, the answer must have at least 6 characters and
                // code 1504. The barcode is everything from index 5, so "1504 12345" returns
                // "12345".
                if (retVal.Length < 6)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }

                string responseCode = retVal.Substring(0, 4);

                if (string.Compare(responseCode, "1504", StringComparison.OrdinalIgnoreCase) != 0)
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }

                barcode = retVal.Substring(5, retVal.Length - 5);
            }
            return barcode;
        }

        /// <summary>
        /// Turns the rectangle's bottom edge into a row counted from the other end and clears a
        /// full-width strip of the same height. Y 100 with height 50 gives top 1024 - 150 = 874, so
        /// (0, 874, 640, 50), which ClearArea narrows to width 639.
        /// </summary>
        private void ClearBarcode(Rectangle rect)
        {

            int height = rect.Height;
            int top = Constants.PrintableArea.Height - rect.Bottom;

            Rectangle rect2 = new Rectangle(0, top, Constants.PrintableArea.Width, height);

            ClearArea(rect2);
        }

        public void ClearBWBuffer()
        {
            lock (Synchronizer)
            {
                Command("F");
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        #region To Review Code

        /// <summary>
        /// This function sets a frame on the black and white buffer
        /// with specified thickness.
        /// The color of the frame is set to black.
        /// </summary>
        /// <param name="rect">The location of the frame</param>
        /// <param name="thickness">The thickness of the frame (in number of pixels)</param>
        [Obsolete("use Draw..() function instead!")]
        public void SetFrame(Rectangle rect, int thickness)
        {
            SetFrame(rect, thickness, Cox70Tx.Color.Black);
        }

        /// <summary>
        /// This function sets a frame on the black and white buffer
        /// with specified thickness and color.
        /// </summary>
        /// <param name="rect">The location of the frame</param>
        /// <param name="thickness">The thickness of the frame (in number of pixels)</param>
        /// <param name="color">The color of the frame</param>
        [Obsolete("use Draw..() function instead!")]
        public void SetFrame(Rectangle rect, int thickness, Color color)
        {
            // The parameters are given in the order left, top, width, height except for the C command:
            // C position_y position_x dim_y dim_x thickness color
            // Instead of the usual coordinate system, the C call uses a coordinate system oriented to the printer hardware.
            //
            string command = string.Format(CultureInfo.InvariantCulture, "C {0} {1} {2} {3} {4} {5}",
                rect.Top, rect.Left, rect.Height, rect.Width, thickness, (int)color);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        [Obsolete("use Draw..() function instead!")]
        public void SetLine(Point point, int width, int height)
        {
            SetLine(point, width, height, Cox70Tx.Color.Black);
        }


        /// <summary>
        /// This function draws a line on the black and white buffer
        /// in the specified color.
        /// The vert_dim may only be 1 or 2 because only vertical lines of one
        /// or two pixels wide can be drawn.
        /// </summary>
        /// <param name="point">The upper left-hand corner of the line to draw</param>
        /// <param name="width">The width of the line</param>
        /// <param name="height">The height of the line</param>
        /// <param name="color">The color value (black, white or erase)</param>
        [Obsolete("use Draw..() function instead!")]
        public void SetLine(Point point, int width, int height, Color color)
        {
            // The parameters are given in the order left, top, width, height except for the L command:
            // L position_y position_x dim_y dim_x thickness color
            // Instead of the usual coordinate system, the C call use a coordinate system
            // oriented to the printer hardware.
            //

            string command = string.Format(CultureInfo.InvariantCulture, "L {0} {1} {2} {3} {4}", point.Y, point.X, height, width, (int)color);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }


        /// <summary>
        /// This function draws a line on the black and white buffer
        /// in the specified color.
        /// </summary>
        /// <param name="from">The beginning point of the line</param>
        /// <param name="to">The finish point of the line</param>
        [Obsolete("use Draw..() function instead!")]
        public void SetLine(Point from, Point to)
        {
            SetLine(from, to, Cox70Tx.Color.Black);
        }

        /// <summary>
        /// This function draws a line on the black and white buffer
        /// in the specified color.
        /// </summary>
        /// <param name="from">The beginning point of the line</param>
        /// <param name="to">The finish point of the line</param>
        /// <param name="color">The color value (black, white or erase)</param>
        [Obsolete("use Draw..() function instead!")]
        public void SetLine(Point from, Point to, Color color)
        {
            // The parameters are given in the order left, top, width, height except for the L1 command:
            // L1 position_y1 position_x1 position_y2 position_x2 thickness color
            // Instead of the usual coordinate system, the C call use a coordinate system
            // oriented to the printer hardware.
            //

            string command = string.Format(CultureInfo.InvariantCulture, "L1 {0} {1} {2} {3} {4}", from.Y, from.X, to.Y, to.X, (int)color);

            lock (Synchronizer)
            {
                Command(command);

                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }



        /// <summary>
        /// This function clears a rectangle on the black and white buffer
        /// </summary>
        /// <param name="rect">The rectangle to clear</param>
        public void ClearArea(Rectangle rect)
        {
            // Full-size dimensions are shortened by one dot, 640 to 639 and 1024 to 1023. Smaller
            // sizes and the position go out unchanged and are not range-checked.
            int width = rect.Width;
            if (width == Constants.PrintableArea.Width)
            {
                width = Constants.PrintableArea.Width - 1;  // protection against printer error H 3307
            }

            int height = rect.Height;
            if (height == Constants.PrintableArea.Height)
            {
                height = Constants.PrintableArea.Height - 1;  // protection against printer error H 3501
            }

            // The parameters are given in the order left, top, width, height except for the C command:
            // L position_y position_x dim_y dim_x color
            // Instead of the usual coordinate system, the C call use a coordinate system
            // oriented to the printer hardware.
            // The color 2 is used for clearing a rectangle on the black and white buffer.
            //

            string cmd = string.Format(CultureInfo.InvariantCulture, "L {0} {1} {2} {3} {4}", rect.Top, rect.Left, height, width, (int)Cox70Tx.Color.Erase);

            // Rect (0, 1003, 640, 11) sends "L 1003 0 11 639 2": top, left, height, narrowed
            // width, then the erase color.
            lock (Synchronizer)
            {
                Command(cmd);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// This function sets a logo on the black and white buffer.
        /// The logo bits have to be orientated to the printer hardware.
        /// The color of the logo is set to black.
        /// </summary>
        /// <param name="rect">The location of the logo</param>
        /// <param name="data">A reference to the logo data</param>
        /// <param name="offset">The offset of the logo bits in the data parameter</param>
        /// <param name="length">The total length of the logo bits (because one bit represents one pixel, the logo size can be calculated from it)</param>
        public void SetLogo(Rectangle rect, byte[] data, int offset, int length)
        {
            SetLogo(rect, data, offset, length, Cox70Tx.Color.Black);
        }

        /// <summary>
        /// This function sets a logo on the black and white buffer.
        /// The logo bits have to be orientated to the printer hardware.
        /// </summary>
        /// <param name="rect">The location of the logo</param>
        /// <param name="data">A reference to the logo data</param>
        /// <param name="offset">The offset of the logo bits in the data parameter</param>
        /// <param name="length">The total length of the logo bits (because one bit represents one pixel, the logo size can be calculated from it)</param>
        /// <param name="color">The color</param>
        public void SetLogo(Rectangle rect, byte[] data, int offset, int length, Color color)
        {
            // numBytesPerRow is the rectangle height and numBytesPerColumn the width rounded up to
            // whole bytes: 640 dots give 80 and 100 dots give 13.
            int width = rect.Width;
            int height = rect.Height;
            int numBytesPerRow = rect.Height;
            int numBytesPerColumn = (width + 7) / 8; //doubleword round with 8 bit)

            //usk4 syntax: set monochrome logo
            //SET_LOGO row column color x xsize ysize image
            // Instead of the usual coordinate system, the C call use a coordinate system
            // oriented to the printer hardware.
            string cmd = string.Format(CultureInfo.InvariantCulture, "\x1BG {0} {1} {2} {3} {4} {5}\r\x1BZ", rect.Top, rect.Left, 2,
                numBytesPerColumn, numBytesPerRow, (int)color);

            Trace.Write("Cox70Tx.SetLogo(): " + cmd, TraceLevel.Info, "Cox70Tx", "CDL");

            // The command text, with its ESC framing, CR and trailing ESC Z, is handed to the
            // compression object, and only compData.Data is written. There is no separate Command
            // call, and a CR (13) terminator is added after the bits.
            BWPrintdataCompression compData = new BWPrintdataCompression(width, height, cmd);
            bool rDataSet = Cox70Tx.BWCompress(compData, rect, data, offset, length);
            compData.AddCommandTerminator(13);//0x0D terminator

            // An all-white region sends nothing and is only traced. A sent logo has its status
            // checked under the same lock as the write when error checking is on.
            if (rDataSet)
            {
                Trace.Write(
                    string.Format(CultureInfo.InvariantCulture, "SetLogo: bitmap compressed: {0} pixel, {1} bytes", width * height, compData.Length),
                    TraceLevel.Info, "Cox70Tx", "CDL");

                DateTime start = DateTime.Now;

                lock (Synchronizer)
                {
                    WriteCommunication(compData.Data, compData.Length, 5000);

                    if (ErrorCheck)
                    {
                        string message = GetPrinterError();
                        CheckErrorAnswer(message);
                    }
                }

                Trace.Write("### Cox70Tx.SetLogo() takes " + TimeHelper.GetElapsedTime(start), TraceLevel.Info, "Cox70Tx", "CDL");
            }
            else
            {
                Trace.Write("Cox70Tx.SetLogo(): empty bitmap specified", TraceLevel.Info, "Cox70Tx", "CDL");
            }
        }

        /// <summary>
        /// Rejects logos that run past 640 x 1024, and data with fewer bits than width times
        /// height, before any I/O.
        /// </summary>
        public void SetLogo(Point position, Size size, byte[] logo, int offset, Color color)
        {
            if (position.X + size.Width > Constants.PrintableArea.Width)
            {
                throw new ArgumentException("bitmap position and width exceeds printable area!");
            }

            if (position.Y + size.Height > Constants.PrintableArea.Height)
            {
                throw new ArgumentException("bitmap position and height exceeds printable area!");
            }

            // The size check ignores offset: a 640 x 11 logo needs 7040 bits, so at least 880
            // bytes in the whole array.
            if ((logo.Length * 8) < (size.Width * size.Height))
            {
                throw new ArgumentException("data not long enough", "logo");
            }

            int width = size.Width;
            int height = size.Height;
            // The Y position goes first, so position (0, 1003) with size 640 x 11 in black gives
            // "G 1003 0 2 80 11 1".
            int numBytesPerRow = size.Height;
            int numBytesPerColumn = (width + 7) / 8; //doubleword round with 8 bit)

            //usk5 syntax: set monochrome logo
            //LOGO position_row position_column 
            //     b0 n_bytes_per_column n_bytes_per_row monochrome_data
            // Instead of the usual coordinate system, the C call use a coordinate system
            // oriented to the printer hardware.
            string cmd = string.Format(CultureInfo.InvariantCulture, "G {0} {1} {2} {3} {4} {5}", position.Y, position.X, 2,
                numBytesPerColumn, numBytesPerRow, (int)color);

            Trace.Write("Cox70Tx.SetLogo(): " + cmd, TraceLevel.Info, "Cox70Tx", "CDL");

            // Here the G command goes out on its own through Command, framed as ESC ... CR. The
            // compressed stream starts with ESC Z and ends with CR, and both writes run back to
            // back under one lock.
            Cox70TxDataCompression compData = new Cox70TxDataCompression(width, height, "\x1BZ");
            bool rDataSet = Cox70Tx.BWCompress(compData, size, logo, offset, 0);
            compData.AddCommandTerminator(13);//0x0D terminator

            if (rDataSet)
            {
                Trace.Write(
                    string.Format(CultureInfo.InvariantCulture, "SetLogo: bitmap compressed: {0} pixel, {1} bytes", width * height, compData.Length),
                    TraceLevel.Info, "Cox70Tx", "CDL");

                DateTime start = DateTime.Now;

                lock (Synchronizer)
                {
                    Command(cmd);
                    WriteCommunication(compData.Data, compData.Length, 5000);

                    if (ErrorCheck)
                    {
                        string message = GetPrinterError();
                        CheckErrorAnswer(message);
                    }
                }

                Trace.Write("### Cox70Tx.SetLogo() takes " + TimeHelper.GetElapsedTime(start), TraceLevel.Info, "Cox70Tx", "CDL");
            }
            else
            {
                Trace.Write("Cox70Tx.SetLogo(): empty bitmap specified", TraceLevel.Info, "Cox70Tx", "CDL");
            }
        }


        // losed coder specifies a bitmap on the SetPrintData function and the print data which should be send with this function to the coder must be base left!
        private unsafe BitArray GetLayoutBits(Bitmap bitmap)
        {
            // Only bitmaps of exactly 640 x 1024 are accepted; any other size throws
            // ArgumentException before the bits are locked.
            if ((bitmap.Height != Constants.PrintableArea.Height)
                || (bitmap.Width != Constants.PrintableArea.Width))
            {
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "invalid bitmap height and/or width: received [{0}, {1}], expected: [{2}, {3}]",
                    bitmap.Size.Width, bitmap.Size.Height, Cox70Tx.Constants.PrintableArea.Width, Cox70Tx.Constants.PrintableArea.Height));
            }

            int width = bitmap.Width;
            int height = bitmap.Height;
            BitArray curBitmapBitArray = new BitArray(width * height);

            BitmapData bitmapData = null;
            try
            {
                // Locked as 24-bit RGB whatever the source format, so GDI+ converts other formats
                // during the lock. UnlockBits in finally releases it on every path.
                bitmapData = bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height), System.Drawing.Imaging.ImageLockMode.ReadOnly,
                    System.Drawing.Imaging.PixelFormat.Format24bppRgb);

                int stride = bitmapData.Stride;

                // Bytes per pixel come from stride / width, which is 1920 / 640 = 3 at this size.
                // Only the first byte of each pixel, blue in GDI+ byte order, is read; a pixel
                // counts as set when that byte is 0.
                int blueOffset = bitmapData.Stride / bitmapData.Width;
                IntPtr scan = bitmapData.Scan0;

                byte* ibmp = (byte*)scan.ToPointer();

                // Rows are added top row first and left to right within a row, one bit per pixel.
                // The pointer advances by the stride, which skips any row padding.
                for (int h = 0; h < height; h++)
                {
                    for (int w = 0; w < width; w++)
                    {
                        curBitmapBitArray.Add(*(ibmp + w * blueOffset) == 0);
                    }

                    ibmp += stride;
                }

                return curBitmapBitArray;
            }
            finally
            {
                if (bitmapData != null)
                {
                    bitmap.UnlockBits(bitmapData);
                }
            }
        }

        /// <summary>
        /// Uploads the bitmap in bands: lines with black pixels are grouped and each group is sent
        /// with SetLogo(Point, ...), so blank areas cost no transfer. A null bitmap returns false
        /// without I/O; otherwise the result is true when at least one band was sent. Error
        /// checking is off during the upload and restored afterwards, so no status is read per
        /// band.
        /// </summary>
        public bool SendPrintData(Bitmap bitmap)
        {
            bool result = false;
            DateTime start = DateTime.Now;
            if (bitmap != null)
            {
                // with this function we do not need a massive specialisation
                //   for three different layout resolutions!
                BitArray bmp = GetLayoutBits(bitmap);

                // 'Cut off top and bottom empty lines

                bool oldCheckState = EnableErrorCheck(false);
                try
                {
                    int pixelCounter = 0;

                    byte[] bitArray = bmp.Data;
                    int height = bitmap.Height;
                    int width = bitmap.Width;
                    // 80 bytes per 640-dot line; a band's offset into the bit data is its first
                    // line index times this.
                    int bytesToSendPerLine = width / 8;

                    const int SameLineDiff = 5;

                    // Performance optimization for loop processing 
                    int idxFirstFilled = -1;
                    int idxLastFilled = -1;

                    for (int idxLine = 0; idxLine < height; ++idxLine)
                    {
                        // Repeated ETL tickets have empty lines sometimes. Thus the test above.
                        if (!Cox70TxDataCompression.IsBWLineEmpty(idxLine, bytesToSendPerLine, bitArray))
                        {
                            if (idxFirstFilled < 0)
                            {
                                idxFirstFilled = idxLastFilled = idxLine;
                            }
                            else if ((idxLine - idxLastFilled) < SameLineDiff)
                            {
                                idxLastFilled = idxLine;
                            }
                            else
                            {
                                result = true;
                                int linesToSend = idxLastFilled - idxFirstFilled + 1;
                                int yRow = height - idxLastFilled - 1;
                                Point point = new Point(0, yRow);
                                Size size = new Size(width, linesToSend);
                                SetLogo(point, size, bitArray, idxFirstFilled * bytesToSendPerLine, Color.Black);

                                pixelCounter += linesToSend;

                                idxFirstFilled = idxLastFilled = idxLine;
                            }
                        }
                    }

                    // Sends the last open band, which the loop itself never flushes.
                    if (idxLastFilled >= 0 && idxFirstFilled >= 0)
                    {
                        result = true;
                        int linesToSend = idxLastFilled - idxFirstFilled + 1;
                        int yRow = height - idxLastFilled - 1;
                        Point point = new Point(0, yRow);
                        Size size = new Size(width, linesToSend);
                        SetLogo(point, size, bitArray, idxFirstFilled * bytesToSendPerLine, Color.Black);

                        pixelCounter += linesToSend;
                    }

                    // pixelCounter holds the number of lines sent, not pixels.
                    Trace.Write("Cox70Tx.SendPrintData() - " + pixelCounter.ToString(CultureInfo.InvariantCulture) + " were transmitted to coder",
                        TraceLevel.Info, "Cox70Tx", "CDL");

                }
                catch (Exception ex)
                {
                    Trace.WriteException("Cox70Tx.SendPrintData() exception occurred", ex, "Cox70Tx", "CDL");
                    throw;
                }
                finally
                {
                    EnableErrorCheck(oldCheckState);
                }
            }

            Trace.Write("### Cox70Tx.SendPrintData() takes " + TimeHelper.GetElapsedTime(start), TraceLevel.Info, "Cox70Tx", "CDL");

            return result;
        }

        /// <summary>
        /// Like SendPrintData, but the bands come from lineDiff, where a non-zero entry marks a
        /// changed line. Each band is first cleared with ClearArea and then redrawn with
        /// SetLogo(Rectangle, ...), so pixels that turned white disappear too. lineDiff needs one
        /// entry per bitmap line, or the loop throws IndexOutOfRangeException.
        /// </summary>
        public bool UpdatePrintData(Bitmap bitmap, int[] lineDiff)
        {
            bool result = false;

            DateTime start = DateTime.Now;
            if (bitmap != null)
            {
                // with this function we do not need a massive specialisation
                //   for three different layout resolutions!
                BitArray bmp = GetLayoutBits(bitmap);

                bool oldCheckState = EnableErrorCheck(false);
                try
                {
                    int pixelCounter = 0;

                    byte[] bitArray = bmp.Data;
                    int height = bitmap.Height;
                    int width = bitmap.Width;
                    int bytesToSendPerLine = width / 8;

                    // Performance optimization for loop processing .
                    int idxFirstFilled = -1;
                    int idxLastFilled = -1;

                    for (int idxLine = 0; idxLine < height; ++idxLine)
                    {
                        if (lineDiff[idxLine] != 0)
                        {
                            if (idxFirstFilled < 0)
                            {
                                idxFirstFilled = idxLastFilled = idxLine;
                            }
                            else if ((idxLine - idxLastFilled) < 5)
                            {
                                idxLastFilled = idxLine;
                            }
                            else
                            {
                                result = true;
                                int linesToSend = idxLastFilled - idxFirstFilled + 1;
                                // Same bottom-up row as in SendPrintData. The length argument is
                                // lines times 80 bytes, so 5 lines give 400.
                                int row = height - idxLastFilled - 1;

                                Rectangle rect = new Rectangle(0, row, width, linesToSend);
                                ClearArea(rect);
                                SetLogo(rect, bitArray, idxFirstFilled * bytesToSendPerLine, linesToSend * bytesToSendPerLine);

                                pixelCounter += linesToSend;
                                idxFirstFilled = idxLastFilled = idxLine;
                            }
                        }
                    }

                    if (idxLastFilled >= 0 && idxFirstFilled >= 0)
                    {
                        result = true;
                        int linesToSend = idxLastFilled - idxFirstFilled + 1;
                        int row = height - idxLastFilled - 1;

                        Rectangle rect = new Rectangle(0, row, width, linesToSend);
                        ClearArea(rect);
                        SetLogo(rect, bitArray, idxFirstFilled * bytesToSendPerLine, linesToSend * bytesToSendPerLine);

                        pixelCounter = pixelCounter + linesToSend;
                    }

                    Trace.Write("Cox70Tx.UpdatePrintData() - " + pixelCounter.ToString(CultureInfo.InvariantCulture) + " were transmitted to coder",
                        TraceLevel.Info, "Cox70Tx", "CDL");

                }
                catch (Exception ex)
                {
                    Trace.WriteException("UpdatePrintData: exception occurred: ", ex, "Cox70Tx", "CDL");
                    throw;
                }
                finally
                {
                    EnableErrorCheck(oldCheckState);
                }
            }

            Trace.Write("### Cox70Tx.UpdatePrintData() takes " + TimeHelper.GetElapsedTime(start).ToString(CultureInfo.InvariantCulture), TraceLevel.Info, "Cox70Tx", "CDL");

            return result;
        }

        /// <summary>
        /// Clears, without redrawing, each band of changed lines marked in lineDiff, using the same
        /// 5-line grouping and bottom-up rows; the image only supplies the height. Unlike the two
        /// methods above, error checking is left as it is, so each ClearArea may read a status.
        /// </summary>
        public bool ClearPrintData(Image bitmap, int[] lineDiff)
        {
            bool result = false;
            DateTime start = DateTime.Now;

            if (bitmap != null)
            {
                try
                {
                    const int SameLineDiff = 5;

                    int pixelCounter = 0;

                    int height = bitmap.Height;

                    // Performance optimization for loop processing - usign local variables instead of class variables
                    int idxFirstFilled = -1;
                    int idxLastFilled = -1;

                    for (int idxLine = 0; idxLine < height; ++idxLine)
                    {
                        if (lineDiff[idxLine] != 0)
                        {
                            if (idxFirstFilled < 0)
                            {
                                idxFirstFilled = idxLastFilled = idxLine;
                            }
                            else if ((idxLine - idxLastFilled) < SameLineDiff)
                            {
                                idxLastFilled = idxLine;
                            }
                            else
                            {
                                result = true;
                                int lines = idxLastFilled - idxFirstFilled + 1;
                                int row = height - idxLastFilled - 1;
                                Rectangle rect = new Rectangle(0, row, Constants.PrintableArea.Width, lines);
                                ClearArea(rect);

                                idxFirstFilled = idxLastFilled = idxLine;
                            }
                        }
                    }

                    if (idxLastFilled >= 0 && idxFirstFilled >= 0)
                    {
                        result = true;
                        int lines = idxLastFilled - idxFirstFilled + 1;
                        int row = height - idxLastFilled - 1;
                        Rectangle rect = new Rectangle(0, row, Constants.PrintableArea.Width, lines);
                        ClearArea(rect);
                    }

                    Trace.Write("Cox70Tx.ClearPrintData() - " + pixelCounter.ToString(CultureInfo.InvariantCulture) + " were transmitted to coder",
                        TraceLevel.Info, "Cox70Tx", "CDL");

                }
                catch (Exception ex)
                {
                    Trace.WriteException("ClearPrintData() exception occurred: ", ex, "Cox70Tx", "CDL");
                    throw;
                }
            }

            Trace.Write("### Cox70Tx.ClearPrintData() takes " + TimeHelper.GetElapsedTime(start).ToString(CultureInfo.InvariantCulture), TraceLevel.Warning, "Cox70Tx", "CDL");

            return result;
        }

        /// <summary>
        /// This function adds the bits of a logo region to the compressed data.
        /// </summary>
        /// <returns>True if at least one pixel is set, false otherwise.</returns>
        private static bool BWCompress(BWPrintdataCompression compressedData, Rectangle rect, byte[] data, int offset, int length)
        {
            DateTime start = DateTime.Now;

            int pixelCounter = 0;

            // Calculate line width, number of bytes to set logo & change from bit counting to byte counting.
            int dotsPerBitmapLine = rect.Width;
            // The source stride is the width padded by width % 32: 640 stays 640 (80 bytes) and
            // 100 becomes 104 (13 bytes). Each line adds (width + 7) / 8 whole bytes, 8 bits each,
            // most significant bit first, so the spare bits of a partly used last byte are added
            // too.
            int lineBitCountAligned100 = dotsPerBitmapLine;
            int roundedDotsPerBitmapLine = lineBitCountAligned100 + (lineBitCountAligned100 % 32);
            int dotsPerRealPrintLine = dotsPerBitmapLine;

            int bytesPerLine = (roundedDotsPerBitmapLine / 8);
            int bytesPerRealPrintLine = (dotsPerRealPrintLine + 7) / 8;

            int absoluteHeightToLoad = rect.Height;

            for (int height = 0; height < absoluteHeightToLoad; ++height)
            {
                for (int bytes = 0; bytes < bytesPerRealPrintLine; ++bytes)
                {
                    int bitsInCurrentByte = 0;
                    int curByte = data[offset + bytes];

                    int curMask = 1 << 7;
                    while (bitsInCurrentByte < 8)
                    {
                        bool set = ((curByte & curMask) != 0);
                        if (set)
                        {
                            ++pixelCounter;
                        }
                        compressedData.AddBit(set);
                        ++bitsInCurrentByte;
                        curMask >>= 1;
                    }
                }

                // jump to next bitmap line
                offset += bytesPerLine;
            }

            Trace.Write(
                string.Format(CultureInfo.InvariantCulture, "### Cox70Tx.BWCompress: {0} ms", 
                TimeHelper.GetElapsedTime(start)), TraceLevel.Info, "Cox70Tx", "CDL");

            // True when any bit was set; callers skip the upload for an all-white region.
            return (pixelCounter > 0);
        }

        /// <summary>
        /// This function adds the bits of a logo region to the compressed data.
        /// </summary>
        /// <returns>True if at least one pixel is set, false otherwise.</returns>
        private static bool BWCompress(Cox70TxDataCompression compressedData, Size size, byte[] data, int offset, int dummy)
        {
            DateTime start = DateTime.Now;

            int pixelCounter = 0;

            // Calculate line width, number of bytes to set logo & change from bit counting to byte counting.
            int dotsPerBitmapLine = size.Width;
            int lineBitCountAligned100 = dotsPerBitmapLine;
            // Same layout rules as the Rectangle overload, with the dimensions taken from size.
            int roundedDotsPerBitmapLine = lineBitCountAligned100 + (lineBitCountAligned100 % 32);
            int dotsPerRealPrintLine = dotsPerBitmapLine;

            int bytesPerLine = (roundedDotsPerBitmapLine / 8);
            int bytesPerRealPrintLine = (dotsPerRealPrintLine + 7) / 8;

            int absoluteHeightToLoad = size.Height;

            for (int height = 0; height < absoluteHeightToLoad; ++height)
            {
                for (int bytes = 0; bytes < bytesPerRealPrintLine; ++bytes)
                {
                    int bitsInCurrentByte = 0;
                    int curByte = data[offset + bytes];

                    int curMask = 1 << 7;
                    while (bitsInCurrentByte < 8)
                    {
                        bool set = ((curByte & curMask) != 0);
                        if (set)
                        {
                            ++pixelCounter;
                        }
                        compressedData.AddBit(set);
                        ++bitsInCurrentByte;
                        curMask >>= 1;
                    }
                }

                // jump to next bitmap line
                offset += bytesPerLine;
            }

            Trace.Write(
                string.Format(CultureInfo.InvariantCulture, "### Cox70Tx.BWCompress: {0} ms",
                TimeHelper.GetElapsedTime(start)), TraceLevel.Info, "Cox70Tx", "CDL");

            return (pixelCounter > 0);
        }

        #endregion

        #region public print control functions


        /// <summary>
        /// The 0..1023 bounds are checked only when the Range flag is set. Both values are then
        /// capped at 974, so from 1000 becomes 974, and sent as "KC options from to". After 200 ms
        /// the status is awaited for up to 10 s with error checking on.
        /// </summary>
        public void EraseTicket(EraseCmdOptions options, int from, int to)
        {
            if ((options & Cox70Tx.EraseCmdOptions.Range) != 0)
            {
                if (from < 0)
                {
                    throw new ArgumentException("the erase range lower value lies not within valid range (0 - 1023)", "from");
                }

                if (from > 1023)
                {
                    throw new ArgumentException("the erase range lower value lies not within valid range (0 - 1023)", "from");
                }

                if (to < 0)
                {
                    throw new ArgumentException("the erase range upper value lies not within valid range (0 - 1023)", "to");
                }

                if (to > 1023)
                {
                    throw new ArgumentException("the erase range upper value lies not within valid range (0 - 1023)", "to");
                }
            }

            int fromFrac = Math.Min(974, from);
            int toFrac = Math.Min(974, to);

            // Feedconrolbits : Advance to next ticket
            string command = string.Format(CultureInfo.InvariantCulture, "KC {0} {1} {2}", (int)options, fromFrac, toFrac);

            lock (Synchronizer)
            {
                Command(command);

                Thread.Sleep(200);  

                if (ErrorCheck)
                {
                    string message = GetPrinterError(10000);
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// "I" with the option bits, so RetractNextTicket | DoNotEject gives "I 65". After a 200 ms
        /// pause the status is polled for up to 10 s when error checking is on.
        /// </summary>
        public void Print(PrintCmdOptions options)
        {
            //Feedconrolbits hw 4.203 : Don't eject printed card
            string command = string.Format(CultureInfo.InvariantCulture, "I {0}", (int)options);

            lock (Synchronizer)
            {
                Command(command);

                Thread.Sleep(200);  

                if (ErrorCheck)
                {
                    string message = GetPrinterError(10000);
                    CheckErrorAnswer(message);
                }
            }
        }

        /// <summary>
        /// Verification variant: "IB options 1 errorOption position height barcode". The status is
        /// always read and checked, whatever ErrorCheck says.
        /// </summary>
        public void PrintAndVerifyBarcode(PrintCmdOptions options, BarcodeVerificationErrorOption errorOption, int readPosition, int barcodeHeight, string barcode)
        {
            string command = string.Format(CultureInfo.InvariantCulture, "IB {0} 1 {1} {2} {3} {4}",
                (int)options, (int)errorOption, readPosition, barcodeHeight, barcode);

            lock (Synchronizer)
            {
                Command(command);

                Thread.Sleep(200);

                string message = GetPrinterError(10000);
                CheckErrorAnswer(message);
            }
        }

        /// <summary>
        /// Holds the lock through a fixed 5 s sleep and then up to 5 s of status polling, so other
        /// callers may wait 10 s or more.
        /// </summary>
        public void PrintTestCard(int testPattern)
        {
            Trace.Write("Cox70Tx.PrintTestCard() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            string command = string.Format(CultureInfo.InvariantCulture, "K testkarte {0}", testPattern);

            lock (Synchronizer)
            {
                Command(command);

                Thread.Sleep(5000);

                string message = GetPrinterError(5000);
                CheckErrorAnswer(message);
            }
            Trace.Write("Cox70Tx.PrintTestCard() finished", TraceLevel.Info, "Cox70Tx", "CDL");
        }

        /// <summary>
        /// Default data has no barcode and every flag false, so this sends plain "I 0" with the
        /// warm-up handling of the full overload.
        /// </summary>
        public void PrintBWBuffer()
        {
            PrintBWBuffer(default(BarcodeVerificationData), false, false, false, false, false);
        }

        /// <summary>
        /// Prints the buffer, optionally with synchronous erase or barcode verification, and
        /// handles warm-up errors through HandlePreheatError2. The outer loop rebuilds and resends
        /// the command after a restart request; the inner loop resends the same command after a
        /// retry request. Preheating that the handler turned off is switched back on before the
        /// method returns or throws.
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        public void PrintBWBuffer(BarcodeVerificationData barcodeData, bool multiTicketFeeding, bool eraseBeforePrint,
            bool useMetamorphosis, bool verifyBarcode, bool keepTicket)
        {
            DateTime totalTime = DateTime.Now;
            Trace.Write("*** Cox70Tx.PrintBWBuffer() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            // Option bits accumulate: multiTicketFeeding adds 0x01, keepTicket 0x40 and
            // synchronous erase 0x04.
            int printCmdOptions = 0;

            if (multiTicketFeeding)
            {
                printCmdOptions |= (int)Cox70Tx.PrintCmdOptions.RetractNextTicket;
            }

            if (keepTicket)
            {
                printCmdOptions |= (int)Cox70Tx.PrintCmdOptions.DoNotEject;
            }

            // Get all parameters ...
            bool useMetamorphosisForPrinting = false;
            bool useVerifyBarcodeForPrinting = verifyBarcode;
            bool containsBarcode = barcodeData.IsFilled();
            // Synchronous erase needs printer support, eraseBeforePrint and useMetamorphosis
            // together; otherwise it is false.
            bool eraseSynchronous = (MetamorphosisSupported) && eraseBeforePrint ? useMetamorphosis : false;

            if (eraseSynchronous)
            {
                useMetamorphosisForPrinting = true;
                printCmdOptions |= (int)Cox70Tx.PrintCmdOptions.Metamorphosis;

                bool oldCheckState = EnableErrorCheck(false);

                try
                {
                    Point eraseStart;
                    Point eraseEnd;
                    if (eraseRange.From == eraseRange.To)
                    {
                        eraseStart = new Point(0, 0);
                        eraseEnd = new Point(0, Constants.PrintableArea.Height - 1);
                    }
                    else
                    {
                        eraseStart = new Point(0, eraseRange.From);
                        eraseEnd = new Point(0, eraseRange.To - 1);
                    }

                    SetPixel(eraseStart);
                    SetPixel(eraseEnd);
                }
                finally
                {
                    EnableErrorCheck(oldCheckState);
                }
            }

            // Verification needs a barcode, no metamorphosis, the caller's request and a scanner.
            // HasBarcodeScanner is evaluated last, so the KS query runs only when the other
            // conditions hold.
            bool useBarcodeVerificationForPrinting = (containsBarcode && !useMetamorphosisForPrinting) && (useVerifyBarcodeForPrinting != false) && HasBarcodeScanner;

            String command;
            DeviceException exception = null;

            bool retryPrinting;
            do
            {
                retryPrinting = false;

                if (useBarcodeVerificationForPrinting)
                {
                    // Converts the barcode rectangle to a position counted from the other end: top
                    // 100 and height 50 give 1024 - 100 - 50 = 874.
                    int barcodePosition = Constants.PrintableArea.Height - barcodeData.Rectangle.Top - barcodeData.Rectangle.Height;
                    int barcodeHeight = barcodeData.Rectangle.Height;

                    command = string.Format(CultureInfo.InvariantCulture, "IB {0} 1 0 {1} {2} {3}", printCmdOptions, barcodePosition, barcodeHeight, barcodeData.Barcode);
                }
                else
                {
                    command = string.Format(CultureInfo.InvariantCulture, "I {0}", printCmdOptions);
                }

                int errorClass = 0;
                int errorCode = 0;

                bool resendCommand;
                do
                {
                    resendCommand = false;

                    try
                    {
                        exception = null;
                        DateTime tXStart = DateTime.Now;

                        Trace.Write("Cox70Tx.PrintBWBuffer(): sending command now!", TraceLevel.Info, "Cox70Tx", "CDL");

                        string message = string.Empty;

                        lock (Synchronizer)
                        {
                            Command(command);
                            
                            Thread.Sleep(100);

                            message = GetPrinterError(10000);
                            // timeout after commanddirect should be higher than 250. refer to bll timeout
                        }

                        // The code is parsed before CheckErrorAnswer, so class and code are known
                        // for the warm-up test below even when CheckErrorAnswer throws.
                        // GetPrinterError returns at least 4 characters; a non-numeric code throws
                        // FormatException, which is traced and rethrown.
                        string errorSubString = message.Substring(0, 4).TrimStart(null);

                        int errorInt = int.Parse(errorSubString, CultureInfo.InvariantCulture);

                        errorClass = errorInt / 100;
                        errorCode = errorInt % 100;

                        CheckErrorAnswer(message);
                        Trace.Write("### Cox70Tx.PrintBWBuffer() - sending command takes " + TimeHelper.GetElapsedTime(tXStart).ToString(CultureInfo.InvariantCulture), TraceLevel.Info, "Cox70Tx", "CDL");
                    }
                    catch (DeviceException ex)
                    {
                        // DeviceExceptions are kept for the warm-up handling below; any other
                        // exception leaves the method at once.
                        exception = ex;
                    }
                    catch (Exception ex)
                    {
                        Trace.WriteException("Cox70Tx.PrintBWBuffer() exception occurred ", ex, "Cox70Tx", "CDL");
                        throw;
                    }

                    if (exception != null)
                    {
                        // With verification the raw code decides (the warm-up class with code 3);
                        // otherwise the mapped DeviceWarmingUp error does. Any other error stays
                        // in exception and ends both loops.
                        if (useBarcodeVerificationForPrinting)
                        {
                            if ((errorCode == 3) && ((Cox70TxErrorCode)errorClass) == Cox70TxErrorCode.PrinterWarmingUp)
                            {
                                exception = HandlePreheatError2(exception, ref retryPrinting, ref resendCommand, ref eraseSynchronous);
                            }
                        }
                        else
                        {
                            if (exception.Error == DeviceErrorCode.DeviceWarmingUp)
                            {
                                exception = HandlePreheatError2(exception, ref retryPrinting, ref resendCommand, ref eraseSynchronous);
                            }
                        }
                    }
                }
                while (resendCommand);
            }
            while (retryPrinting);

            // Preheating that the warm-up handler switched off is enabled again, whether printing
            // succeeded or not.
            if (!IsPreheatingEnabled())
            {
                EnablePrinterWarmUp(true);
            }

            if (exception != null)
            {
                throw exception;
            }

            Trace.Write("### Cox70TxDeviceSO.PrintBWBuffer() takes " + TimeHelper.GetElapsedTime(totalTime).ToString(CultureInfo.InvariantCulture), TraceLevel.Info, "Cox70Tx", "CDL");
        }

        /// <summary>
        /// Returns at once when preheating is off. Otherwise it polls the preheat state every 250
        /// ms until it reaches 1000 or timeout ms pass. A timeout just returns, while a poll error
        /// propagates.
        /// </summary>
        public void WaitUntilTemperatureStabilized(int timeout)
        {
            if (!IsPreheatingEnabled())
            {
                return;
            }

            int isStabilized = 0;
            DateTime start = DateTime.Now;
            do
            {
                isStabilized = GetPreheatState();
                if (isStabilized >= 1000)
                {
                    break;
                }
                // sleep is enough as temperature rises only very, very slowly!
                Thread.Sleep(250);
            }
            while (!TimeHelper.IsTimeExpired(start, timeout));
        }

        public bool WaitForTicketInReadPosition(int timeout)
        {
            return WaitForTicketInPrintPosition(timeout);
        }

        public bool WaitForTicketInPrintPosition(int timeout)
        {
            return WaitForTicketInPrintPosition(timeout, true);
        }

        /// <summary>
        /// Polls "KP 1" every 22 ms until the ticket reaches print position or timeout ms pass. A
        /// transient error not followed by a successful poll is rethrown. Without one,
        /// throwException decides between NoTicket and returning false.
        /// </summary>
        public bool WaitForTicketInPrintPosition(int timeout, bool throwException)
        {
            bool ticketInPrintPosition = false;

            Exception exception = null;
            DateTime startTime = DateTime.Now;

            lock (Synchronizer)
            {
                do
                {
                    try
                    {
                        // Cleared on each try, so a later successful poll discards an earlier
                        // transient error.
                        exception = null;
                        ticketInPrintPosition = PollTicketInPrintPosition();

                        if (ticketInPrintPosition)
                        {
                            break;
                        }
                    }
                    catch (DeviceException ex)
                    {
                        exception = ex;
                        switch (ex.Error)
                        {
                            case DeviceErrorCode.MessageError:
                            case DeviceErrorCode.MessageReadError:
                            case DeviceErrorCode.MessageWriteError:
                                break;

                            default:
                                throw;
                        }
                    }
                    Thread.Sleep(22);

                }
                while (!TimeHelper.IsTimeExpired(startTime, timeout));
            }

            if (exception != null)
            {
                throw exception;
            }

            if ((throwException) && (!ticketInPrintPosition))
            {
                throw new DeviceException(DeviceErrorCode.NoTicket);
            }

            return ticketInPrintPosition;
        }

        /// <summary>
        /// Runs the retry request for a warm-up error. While the asynchronous request is open, it
        /// reports progress every second as the preheat state divided by 10, giving 0..100. It
        /// returns the exception unchanged when no request can be started or the answer is None or
        /// Abort. Otherwise it loops until bRestart or bRetry is set, then returns null.
        /// </summary>
        private DeviceException HandlePreheatError2(DeviceException exception, ref bool bRestart, ref bool bRetry, ref bool bSynchronErase)
        {
            Trace.Write("Cox70Tx.HandlePreheatError2() entered", TraceLevel.Info, "Cox70Tx", "CDL");


            do
            {
                IAsyncResult asyncRes = AsyncBeginRetryOnError(exception, "warming up");
                if (asyncRes == null)
                {
                    return exception;
                }

                while (!asyncRes.IsCompleted)
                {
                    Trace.Write("Cox70Tx.HandlePreheatError2: waiting for async result completing!", TraceLevel.Info, "Cox70Tx", "CDL");

                    int stabilized = GetPreheatState();
                    this.OnNotifySent(new PreheatNotifyEventArgs(this,stabilized /10));
                    Thread.Sleep(1000);
                }

                Trace.Write("Cox70Tx.HandlePreheatError: async result completed!", TraceLevel.Info, "Cox70Tx", "CDL");


                switch (AsyncEndRetryOnError(asyncRes))
                {
                    case DialogResult.Cancel:
                    case DialogResult.Ignore:
                        Trace.Write("Cox70Tx.HandlePreheatError: result 'Cancel wait for heating up' received", TraceLevel.Info, "Cox70Tx", "CDL");

                        // Below full temperature, a cancel turns warm-up off, drops synchronous
                        // erase and asks the caller to rebuild the command. At full temperature
                        // the same command is simply resent.
                        if (GetPreheatState() < 1000)
                        {
                            // turn off heating: printer would block forever since temp is allways lower 1000 (even if stabilized)
                            EnablePrinterWarmUp(false);
                            bSynchronErase = false;
                            bRestart = true;
                            exception = null;
                        }
                        else
                        {
                            bRetry = true;
                            exception = null;
                        }
                        break;

                    case DialogResult.Retry:
                        Trace.Write("Cox70Tx.HandlePreheatError: result 'Retry waiting for heating up' received", TraceLevel.Info, "Cox70Tx", "CDL");

                        // Retry takes effect only once warm-up is complete; otherwise the loop
                        // starts a new request.
                        if (GetPreheatState() >= 1000)
                        {
                            bRetry = true;
                            exception = null;
                            Trace.Write("Cox70Tx.HandlePreheatError: warm up finished completely!", TraceLevel.Info, "Cox70Tx", "CDL");

                        }

                        break;

                    case DialogResult.None:
                    case DialogResult.Abort:
                        Trace.Write("Cox70Tx.HandlePreheatError: result 'None' received", TraceLevel.Info, "Cox70Tx", "CDL");

                        bRetry = false;
                        bRestart = false;
                        return exception;

                    // Any other result starts another request.
                    default:
                        // some other button has been pressed
                        Trace.Write("Cox70Tx.HandlePreheatError: unknown result received", TraceLevel.Info, "Cox70Tx", "CDL");
                        break;
                }
            } while (!bRestart && !bRetry);

            Trace.Write("Cox70Tx.HandlePreheatError: redo printing!", TraceLevel.Info, "Cox70Tx", "CDL");

            Trace.Write("Cox70Tx.HandlePreheatError finished", TraceLevel.Info, "Cox70Tx", "CDL");


            return exception;
        }

        /// <summary>
        /// Accepts 10..10080 and sends "KH n". SetPreheating uses the same KH command with 0 or 1,
        /// which lie below this range.
        /// </summary>
        public void SetPreheatTimeout(int timeout)
        {
            if (timeout < 10)
            {
                throw new ArgumentOutOfRangeException("timeout");
            }
            if (timeout > 10080)
            {
                throw new ArgumentOutOfRangeException("timeout");
            }

            string command = string.Format(CultureInfo.InvariantCulture, "KH {0}", timeout);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }

                _preheatTimoutCache = timeout;
            }
        }

        public int GetPreheatTimeout()
        {
            return ReadPrinterParam(PrinterParamOption.ThermoHeadHeatingTimeout);
        }

        /// <summary>
        /// Null means PreheatTimeout reads parameter 0x0E on next access. Disconnect clears it and
        /// SetPreheatTimeout sets it.
        /// </summary>
        private int? _preheatTimoutCache = null;

        [SuppressMessage("Microsoft.Naming", "CA1721:PropertyNamesShouldNotMatchGetMethods")]
        public int PreheatTimeout
        {
            get
            {
                int preheatTimout;
                lock (Synchronizer)
                {
                    if (_preheatTimoutCache == null)
                    {
                        _preheatTimoutCache = GetPreheatTimeout();
                    }

                    preheatTimout = _preheatTimoutCache.Value;
                }

                return preheatTimout;
            }
            set
            {
                SetPreheatTimeout(value);
            }
        }

        public bool IsPreheatingEnabled()
        {
            bool isPreheatingEnabled;
            lock (Synchronizer)
            {
                isPreheatingEnabled = _preheatingEnabled;
            }

            return isPreheatingEnabled;
        }

        /// <summary>
        /// Sends only when the mirror differs from the request. The mirror reflects what this
        /// object last sent, not a printer query.
        /// </summary>
        public void EnablePrinterWarmUp(bool enable)
        {
            lock (Synchronizer)
            {
                if (_preheatingEnabled != enable)
                {
                    SetPreheating(enable);
                }
            }
        }

        /// <summary>
        /// Sends KH 1 or KH 0. The mirror is updated after the optional status check passes.
        /// </summary>
        public void SetPreheating(bool enabled)
        {
            int iMode = enabled ? 1 : 0;
            string command = string.Format(CultureInfo.InvariantCulture, "KH {0}", iMode);

            lock (Synchronizer)
            {
                Command(command);
                if (ErrorCheck)
                {
                    string message = GetPrinterError();
                    CheckErrorAnswer(message);
                }

                _preheatingEnabled = enabled;
            }
        }

        /// <summary>
        /// Reads parameter 4 with "KA 4" and splits it on space, parentheses, dash and 'C'; piece 0
        /// is the current and piece 4 the target temperature. Progress is scaled from 20 up to the
        /// target onto 0..1000: current 45 and target 70 give (45 - 20) * 1000 / 50 = 500. At or
        /// above the target it stays 1000, and below 20 it counts as 20, giving 0.
        /// </summary>
        private int PollPreheatState()
        {
            int stabilized = 1000;

            string retVal = CommandDirect("KA 4", 250, 100);
            string[] temp_array = retVal.Split(new char[] { ' ', '(', ')', '-', 'C' });

            int curTemp = int.Parse(temp_array[0], CultureInfo.InvariantCulture);
            int inittedTemp = int.Parse(temp_array[4], CultureInfo.InvariantCulture);

            if (curTemp < inittedTemp)
            {
                if (curTemp < 20)
                {
                    curTemp = 20;
                }

                // Attention this function is not absolutely correct: assumed that initted temp is > 70°c 
                stabilized = (int)((curTemp - 20) * 1000 / (inittedTemp - 20d));
            }

            // The result is clamped to 0..1000 in every case.
            stabilized = Math.Max(0, stabilized);
            stabilized = Math.Min(1000, stabilized);
            return stabilized;
        }

        public int GetPreheatState()
        {
            return GetPreheatState(500);
        }

        /// <summary>
        /// One successful poll ends the loop. Read and write errors are retried every 22 ms for
        /// timeout ms (500 by default). Parse failures raise FormatException or
        /// IndexOutOfRangeException, which are not DeviceExceptions and propagate at once.
        /// </summary>
        public int GetPreheatState(int timeout)
        {
            int stabilized = 0;

            Exception exception = null;
            DateTime startTime = DateTime.Now;

            lock (Synchronizer)
            {
                do
                {
                    try
                    {
                        exception = null;
                        stabilized = PollPreheatState();

                        break;
                    }
                    catch (DeviceException ex)
                    {
                        exception = ex;
                        switch (ex.Error)
                        {
                            case DeviceErrorCode.MessageReadError:
                            case DeviceErrorCode.MessageWriteError:
                                break;

                            default:
                                throw;
                        }
                    }
                    Thread.Sleep(22);
                }
                while (!TimeHelper.IsTimeExpired(startTime, timeout));
            }

            if (exception != null)
            {
                throw exception;
            }

            return stabilized;
        }

        #endregion

        #region public firmware load functions

        /// <summary>
        /// Sends KL once without reading any answer, so the caller gets no confirmation from the
        /// printer.
        /// </summary>
        public void EnterBoot()
        {
            Trace.Write("Cox70Tx.EnterBoot() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            byte[] command;

            lock (Synchronizer)
            {
                command = StringToCommand("KL");
                WriteCommunication(command, command.Length, Constants.DEFAULT_WRITE_TIMEOUT);
            }

            Trace.Write("Cox70Tx.EnterBoot() finished", TraceLevel.Info, "Cox70Tx", "CDL");
        }


        /// <summary>
        /// Raw bytes without ESC/CR framing, written with a 2 s timeout; a short write throws
        /// MessageWriteError.
        /// </summary>
        public void LoadBootData(byte[] data, int dataLength)
        {
            if (data == null)
            {
                throw new ArgumentNullException("data");
            }

            Trace.Write("Cox70Tx.LoadBootData() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            lock (Synchronizer)
            {
                WriteCommunication(data, dataLength, 2000);
            }

            Trace.Write("Cox70Tx.LoadBootData() finished", TraceLevel.Info, "Cox70Tx", "CDL");
        }

        /// <summary>
        /// Needs a parallel-port channel, or it throws DeviceError. It polls the port status every
        /// 250 ms for up to 7.5 s and reports success as soon as the CommunicationEnd bit is clear.
        /// On timeout it returns false instead of throwing.
        /// </summary>
        internal bool DownloadEnd()
        {
            Trace.Write("Cox70Tx.DownloadEnd() entered", TraceLevel.Info, "Cox70Tx", "CDL");

            bool downloadEndOk = false;

            lock (Synchronizer)
            {
                ParallelCommunication comm = Communication as ParallelCommunication;
                if (comm == null)
                {
                    throw new DeviceException(DeviceErrorCode.DeviceError, "Wrong communication type");
                }

                // we check for success of writing all downloaded data; we try it for 7500 ms
                DateTime start = DateTime.Now;
                do
                {
                    EParallelPortStatus portStatus = comm.GetPortStatus();
                    if ((portStatus & EParallelPortStatus.CommunicationEnd) == 0)
                    {
                        downloadEndOk = true;
                        break;
                    }
                    Thread.Sleep(250);
                }
                while (!TimeHelper.IsTimeExpired(start, 7500));
            }

            Trace.Write("Cox70Tx.DownloadEnd() finished", TraceLevel.Info, "Cox70Tx", "CDL");

            return downloadEndOk;
        }

        #endregion



        #region enumerations

        /// <summary>
        /// Numbers sent as "KA n" by ReadPrinterParam. ThermoHeadTemperature (4) is the parameter
        /// PollPreheatState reads directly.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")]
        public enum PrinterParamOption
        {
            PrintStrobeTime = 0x01,
            EraseStrobeTime = 0x02,

            ThermoHeadResistance = 0x03,
            ThermoHeadTemperature = 0x04,

            MetamorphosisPrintStrobeTime = 0x05,
            MetamorphosisEraseStrobeTime = 0x06,

            TrayCount = 0x0D,

            ThermoHeadHeatingTimeout = 0x0E
        };

        [Flags]
        public enum PrintCmdOptions
        {
            None = 0x00,

            RetractNextTicket = 0x01,
            Metamorphosis = 0x04,
            DoNotEject = 0x40
        };

        /// <summary>
        /// Bits for KC. Range makes EraseTicket check its from and to values.
        /// </summary>
        [Flags]
        public enum EraseCmdOptions
        {
            None = 0x00,

            Eject = Constants.KC_OPTION_EJECT,
            Range = Constants.KC_OPTION_ERASE_RANGE,
            FeedNext = Constants.KC_OPTION_FEEDNEXT,
            Print = Constants.KC_OPTION_PRINT // Not documented anymore
        };

        /// <summary>
        /// FastRetract switches FeedTicketFromActualTray from MI to MX.
        /// </summary>
        [Flags]
        public enum TransportOptions
        {
            None = 0x00,

            FastRetract = 0x01
        };
        #endregion // enumerations


        #endregion // To Review Code
    }
}
#pragma warning restore SecurityHotspots
#pragma warning restore Potential_Code_Quality_Issues
#pragma warning restore 1591
