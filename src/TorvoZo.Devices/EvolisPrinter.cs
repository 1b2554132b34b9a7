/*
 * Drives an Evolis card printer over a Communication channel by sending short ASCII commands and
 * reading back ASCII replies. Most public operations build a command string and pass it to
 * Command. Command locks Synchronizer, frames the text with StringToCommand, writes it, waits 10
 * ms and reads one reply. The caller then usually hands that reply to CheckPrinterError, which
 * raises an EvolisPrinterException when the reply names an EvolisPrinterError value and lets
 * ordinary data replies through. Connect opens the channel, sets error management and reads the
 * serial number, firmware version and printer type into the BaseDevice version information. Nested
 * enums supply option text through CommandText attributes or their integer values, and two static
 * helpers turn 24 bpp bitmaps into bit or byte layers.
 */
namespace TorvoZo.Devices
{
    using System;
    using System.Text;
    using System.Drawing;
    using System.Collections;

    using TorvoZo.Communications;
    using TorvoZo.Diagnostics;
    using System.Collections.Generic;

    public class EvolisPrinter : BaseDevice
    {
        #region Constants

        /// <summary>
        /// Fixed timing, buffer and raster figures shared by the command helpers and the
        /// bitmap-writer properties.
        /// </summary>
        private static class Constants
        {
            /// <summary>
            /// Read timeout in milliseconds used by Command(string), which many getters and setters
            /// call without their own timeout.
            /// </summary>
            public const int DEFAULT_TIMEOUT = 2500;
            /// <summary>
            /// Upper bound for one reply, because ReadCommunication performs a single read into a
            /// buffer of this size.
            /// </summary>
            public const int READ_BUFFER_SIZE = 512;

            /// <summary>
            /// Dots per inch; with PrintableArea this gives 648 / 300 = 2.16 inches across and 1016
            /// / 300 ≈ 3.39 inches along.
            /// </summary>
            public const float HorizontalPrinterResolution = 300;
            public const float VerticalPrinterResolution = 300;

            public const int BitsPerPixel = 1;

            /// <summary>
            /// Returned as Width (648) and Height (1016) and used by SetLogo to reject bitmaps that
            /// would extend past these bounds.
            /// </summary>
            public static readonly Size PrintableArea = new Size(648, 1016);  // horizontal
        }

        #endregion Constants

        #region Fields

        /// <summary>
        /// Holds Unknown, the enum's zero value, until Connect assigns Dualys2 or Quantum from the
        /// configured printer name.
        /// </summary>
        private EvolisPrinterType _evolisType;

        #endregion Fields

        #region Constructor, Dispose

        /// <summary>
        /// Keeps the class from being built without a communication channel.
        /// </summary>
        private EvolisPrinter() { }

        public EvolisPrinter(Communication evolisComm)
            : base(evolisComm)
        {
        }

        /// <summary>
        /// Rejects a null second channel, but only evolisComm is handed to the base class.
        /// </summary>
        public EvolisPrinter(Communication evolisComm, Communication bll4Comm)
            : base(evolisComm)
        {
            if (bll4Comm == null)
                throw new ArgumentNullException("bll4Comm");
        }

        /// <summary>
        /// Disconnects only on an explicit Dispose of a not-yet-disposed device, and the finally
        /// block runs base.Dispose even if Disconnect throws.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (Disposed == false)
                {
                    if (disposing == true)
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

        #endregion Constructor, Dispose

        #region Properties

        public EvolisPrinterType EvolisType
        {
            get { return _evolisType; }

            // A trace line is written only when the value actually changes. Connect assigns the
            // field directly, so type detection at connect time produces no trace.
            private set
            {
                if (_evolisType != value)
                {
                    StringBuilder text = new StringBuilder();
                    text.AppendFormat("EvolisPrinter.EvolisType: evolis type changed from {0} to {1}",
                        _evolisType, value);
                    Trace.Write(text.ToString(), TraceLevel.Information, "Evolis", "CDL");

                    _evolisType = value;
                }
            }
        }

        #endregion Properties

        #region BaseDevice overrides

        /// <summary>
        /// Fixed identity triple reused by Connect when it publishes version information.
        /// </summary>
        protected override DeviceTypeInformation CreateTypeInformation()
        {
            return new DeviceTypeInformation("Evolis", "Main", "CO460");
        }

        /// <summary>
        /// Yields an empty list when no serial number has been read yet, so consumers see no entry
        /// instead of a blank one.
        /// </summary>
        protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
        {
            List<SerialNumberInfo> list = new List<SerialNumberInfo>();

            if (string.IsNullOrEmpty(SerialNumber) == false)
            {
                list.Add(new SerialNumberInfo("Evolis", "Main", SerialNumber));
            }

            return list;
        }

        protected override IList<VersionInfo> CreateVersionInfoCollection()
        {
            List<VersionInfo> list = new List<VersionInfo>();

            // Version compares by value here, so a device whose version is still 0.0.0 reports no
            // version entry.
            if (Version != new Version(0, 0, 0))
            {
                list.Add(new VersionInfo("Evolis", "Main",
                    string.Empty, "Appl", Version));
            }

            return list;
        }

        /// <summary>
        /// Any exception from the firmware query, including timeouts and printer error replies, is
        /// treated as "not alive" and yields false, as does an empty reply.
        /// </summary>
        public override bool IsAlive()
        {
            bool alive = false;
            try
            {
                // by simply asking for the firmware version which we store we will know if the printer is still alive
                string firmware = GetFirmwareVersion();
                alive = (string.IsNullOrEmpty(firmware) == false);
            }
            catch
            {
                // we don't have to log any exception information here, this is normal when alive check failed
            }
            return alive;
        }

        /// <summary>
        /// Runs entirely under Synchronizer, so concurrent Connect and Disconnect calls are
        /// serialized. A second call on an already connected device returns at once.
        /// </summary>
        public override void Connect()
        {
            lock (Synchronizer)
            {
                if (ConnectionState == ConnectionState.Connected)
                    return;

                // The channel's properties must be EvolisProperties, because PrinterName is needed
                // below. Any other type fails before the channel is opened.
                EvolisProperties prop = Communication.GetProperties() as EvolisProperties;
                if (prop == null)
                    throw new InvalidOperationException("EvolisPrinter.Connect() - properties type mismatch");

                Trace.Write("EvolisPrinter.Connect() entered", TraceLevel.Verbose, "Evolis", "CDL");
                // Any failure in the steps below disconnects again and rethrows as a
                // DeviceException with DeviceConnectError, leaving the device in the disconnected
                // state.
                try
                {
                    //open communications
                    Communication.Connect();

                    // always use AutomaticErrorReset
                    SetErrorManagement(2, true);

                    // The match is case-sensitive. A name containing "Quantum" selects Quantum,
                    // and every other name falls back to Dualys2.
                    string printerName = prop.PrinterName;
                    _evolisType = EvolisPrinterType.Dualys2; // default
                    if (printerName.Contains("Quantum"))
                    {
                        _evolisType = EvolisPrinterType.Quantum;
                    }

                    // These queries run while Connect still holds Synchronizer; Command takes the
                    // same lock again, which C# lock allows on the same thread.
                    string serialNumber = GetSerialNumber();
                    string firmware = GetFirmwareVersion();

                    // Firmware version is formatted version xxyy. xx is major and yy is minor.
                    int major = int.Parse(firmware.Substring(0, 2));
                    // Example: firmware "0312" gives major 3 and minor 12, so version becomes
                    // 3.12.0. A reply shorter than four characters or with non-digits throws here
                    // and ends in the connect error path.
                    int minor = int.Parse(firmware.Substring(2, 2));
                    Version version = new Version(major, minor, 0);

                    string type = GetPrinterType();
                    // For example, printer name P, type reply T and version 3.12.0 give "P / T /
                    // 3.12.0".
                    string versionInfo = printerName + " / " + type + " / " + version.ToString(); // show device specification number

                    DeviceTypeInformation deviceTypeInformation = CreateTypeInformation();

                    bool common = false;
                    ApplyVersionInformation(
                        "EvolisPrinter",
                        string.Empty,
                        serialNumber,
                        version,
                        DateTime.Now,
                        versionInfo,
                        deviceTypeInformation,
                        common);

                    // Device and connection states are set last, so the device reads as connected
                    // only after every query above succeeded.
                    SetDeviceState(DeviceState.Normal);
                    SetConnectionState(ConnectionState.Connected);
                }
                catch (Exception ex)
                {
                    DeviceHelper.TraceException("EvolisPrinter.Connect(): Error when connecting to EvolisPrinter", ex, "Evolis", "CDL");
                    Disconnect();
                    throw new DeviceException(DeviceErrorCode.DeviceConnectError, ex);
                }
                Trace.Write("EvolisPrinter.Connect() finished successfully", TraceLevel.Verbose, "Evolis", "CDL");
            }
        }

        /// <summary>
        /// Exceptions are swallowed, so Disconnect can be called from error paths and Dispose. If
        /// the channel's Disconnect throws, the two state updates after it are skipped.
        /// </summary>
        public override void Disconnect()
        {
            lock (Synchronizer)
            {
                Trace.Write("EvolisPrinter.Disconnect() entered", TraceLevel.Verbose, "Evolis", "CDL");
                try
                {
                    Communication.Disconnect();
                    SetDeviceState(DeviceState.Unknown);
                    SetConnectionState(ConnectionState.Disconnected);
                }
                catch
                {
                }
                Trace.Write("EvolisPrinter.Disconnect() finished", TraceLevel.Verbose, "Evolis", "CDL");
            }
        }

        #endregion BaseDevice overrides

        #region Methods

        /// <summary>
        /// Frames a command as ESC (0x1B), the ASCII command text, any raw data bytes, then CR
        /// (0x0D). Example: "Rfv" without data gives a 5-byte buffer, 3 text bytes plus the two
        /// framing bytes. An empty or null command throws.
        /// </summary>
        private byte[] StringToCommand(string command, byte[] data)
        {
            if (string.IsNullOrEmpty(command))
                throw new ArgumentNullException("command");

            // The two extra bytes are the leading ESC and the trailing CR; the data bytes go
            // between the text and the CR.
            byte[] commandBuffer = new byte[command.Length + 2 + (data != null ? data.Length : 0)];
            commandBuffer[0] = 0x1B;
            Encoding.ASCII.GetBytes(command, 0, command.Length, commandBuffer, 1);
            if (data != null && data.Length > 0)
                Array.Copy(data, 0, commandBuffer, command.Length + 1, data.Length);
            commandBuffer[commandBuffer.Length - 1] = 0x0D;

            return commandBuffer;
        }

        /// <summary>
        /// These overloads all wait for a reply. Most of them use DEFAULT_TIMEOUT of 2500 ms when
        /// no timeout is given.
        /// </summary>
        private string Command(string command)
        {
            return Command(command, null, Constants.DEFAULT_TIMEOUT, true);
        }

        private string Command(string command, int timeout)
        {
            return Command(command, null, timeout, true);
        }

        private string Command(string command, byte[] data, int timeout)
        {
            return Command(command, data, timeout, true);
        }

        /// <summary>
        /// Sends one framed command and, when waitForAnswer is set, returns the ASCII text of a
        /// single read. An empty string is returned when no read is made or the read yields null.
        /// </summary>
        private string Command(string command, byte[] data, int readTimeout, bool waitForAnswer)
        {
            // Synchronize the printer access
            lock (Synchronizer)
            {
                string response = string.Empty;

                byte[] commandBuffer = StringToCommand(command, data);
                // The write always uses a 15 s timeout; readTimeout applies only to waiting for
                // the reply.
                WriteCommunication(commandBuffer, commandBuffer.Length, 15000);

                // Short pause between sending the command and starting the read.
                System.Threading.Thread.Sleep(10);
                // Get response
                if (waitForAnswer)
                {
                    byte[] responseBuffer = ReadCommunication(readTimeout);

                    if (responseBuffer != null)
                        response = Encoding.ASCII.GetString(responseBuffer);
                }

                return response;
            }
        }

        /// <summary>
        /// Treats a partial write as a failure: a written count different from length, or a
        /// CommunicationException, becomes a DeviceException with MessageWriteError.
        /// </summary>
        private void WriteCommunication(byte[] data, int length, int timeout)
        {
            int writen = 0;
            try
            {
                Communication.Write(data, length, out writen, timeout);
                System.Threading.Thread.Sleep(1);
                if (writen != length)
                    throw new DeviceException(DeviceErrorCode.MessageWriteError);
            }
            catch (CommunicationException e)
            {
                throw new DeviceException(DeviceErrorCode.MessageWriteError, e);
            }
        }

        /// <summary>
        /// Same checks as the overload above, but writes length bytes starting at start.
        /// </summary>
        private void WriteCommunication(byte[] data, int start, int length, int timeout)
        {
            int writen = 0;
            try
            {
                Communication.WriteOffset(data, start, length, out writen, timeout);
                System.Threading.Thread.Sleep(1);
                if (writen != length)
                    throw new DeviceException(DeviceErrorCode.MessageWriteError);
            }
            catch (CommunicationException e)
            {
                throw new DeviceException(DeviceErrorCode.MessageWriteError, e);
            }
        }

        /// <summary>
        /// Performs exactly one read of up to READ_BUFFER_SIZE bytes and returns only the bytes
        /// received. Zero bytes, or a CommunicationException, raise a DeviceException with
        /// MessageReadError. A negative count leaves the empty array in place.
        /// </summary>
        private byte[] ReadCommunication(int timeout)
        {
            byte[] responseBuffer = new byte[0];
            int readed = 0;
            byte[] readBuffer = new byte[Constants.READ_BUFFER_SIZE];

            // Get response
            try
            {
                Communication.Read(ref readBuffer, readBuffer.Length, out readed, timeout);
                if (readed == 0)
                    throw new DeviceException(DeviceErrorCode.MessageReadError);
                else if (readed > 0)
                {
                    responseBuffer = new byte[readed];
                    Array.Copy(readBuffer, responseBuffer, readed);
                }
            }
            catch(CommunicationException e)
            {
                throw new DeviceException(DeviceErrorCode.MessageReadError, e);
            }

            return responseBuffer;
        }

        /// <summary>
        /// "OK" returns at once. Any other reply has its spaces turned into underscores and is
        /// compared, case-sensitively, with each EvolisPrinterError name. Example: "ERROR TIME OUT"
        /// becomes "ERROR_TIME_OUT" and throws with that error. Replies matching no name, such as a
        /// serial number, pass through without an exception.
        /// </summary>
        public void CheckPrinterError(string response)
        {
            if (response.Equals("OK"))
                return;

            string text = response.Replace(' ', '_');

            EvolisPrinterError error = EvolisPrinterError.OK;

            EvolisPrinterError[] errors = (EvolisPrinterError[])Enum.GetValues(typeof(EvolisPrinterError));

            foreach (EvolisPrinterError temp in errors)
            {
                if (text.Equals(temp.ToString()))
                {
                    error = temp;
                    break;
                }
            }

            if (error != EvolisPrinterError.OK)
            {
                throw new EvolisPrinterException(error, response);
            }
        }

        /// <summary>
        /// Sends "Ss" with a 2 s reply timeout.
        /// </summary>
        public void SequenceStart()
        {
            string response = Command("Ss", 2000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Ending a sequence may eject a card, so the reply timeout is 30 s.
        /// </summary>
        public void SequenceEnd()
        {
            string response = Command("Se", 30000);
            CheckPrinterError(response);
        }

        internal void SequenceEnd(TransportPosition ejectPosition)
        {
            string text = "Se";

            // Only Retract selects the reject box. Every other position ends with a front eject.
            // Either eject may take up to 30 s, as in SequenceEnd and SequenceEndRejectBox.
            if (ejectPosition == TransportPosition.Retract)
                text = "Seb";

            string response = Command(text, 30000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Same as SequenceEnd but sends "Seb".
        /// </summary>
        public void SequenceEndRejectBox()
        {
            string response = Command("Seb", 30000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// CheckPrinterError does not catch "Time out", because "Time_out" matches no error name.
        /// The explicit case-insensitive comparison below turns that reply into ERROR_TIME_OUT.
        /// </summary>
        public string GetFlipOverStationVersion()
        {
            string response = Command("Sds;<v", 1500);
            CheckPrinterError(response);

            if (response.Equals("Time out", StringComparison.OrdinalIgnoreCase))
                throw new EvolisPrinterException(EvolisPrinterError.ERROR_TIME_OUT, response);

            return response;
        }

        /// <summary>
        /// Same reply handling as GetFlipOverStationVersion, but using the default 2500 ms timeout.
        /// </summary>
        public string GetOutputHopperVersion()
        {
            string response = Command("Sds;?v");
            CheckPrinterError(response);

            if (response.Equals("Time out", StringComparison.OrdinalIgnoreCase))
                throw new EvolisPrinterException(EvolisPrinterError.ERROR_TIME_OUT, response);

            return response;
        }

        #region IASerialBitmapWriter members

        /// <summary>
        /// Fixed raster description of the printer: 1 bit per pixel, 648 x 1016 dots at 300 dpi,
        /// with no physical offset.
        /// </summary>
        public int BitsPerPixel
        {
            get { return Constants.BitsPerPixel; }
        }

        public int Width
        {
            get { return Constants.PrintableArea.Width; }
        }

        public int Height
        {
            get { return Constants.PrintableArea.Height; }
        }

        public float HorizontalResolution
        {
            get { return Constants.HorizontalPrinterResolution; }
        }

        public float VerticalResolution
        {
            get { return Constants.VerticalPrinterResolution; }
        }

        public PointF PhysicalOffset
        {
            get { return new PointF(0, 0); }
        }

        #endregion

        #region Printer control

        /// <summary>
        /// Example: FiveColor sends "Pr;ymcko" and MonochromeBlack sends "Pr;k".
        /// </summary>
        public void SetRibbonType(RibbonType ribbonType)
        {
            string text = string.Format("Pr;{0}", CommandTextAttribute.GetText(ribbonType));
            string response = Command(text);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Example: ColorSensor with value 40 sends "Ase;c;40".
        /// </summary>
        public void AdjustSensor(Sensor sensor, int sensorValue)
        {
            string text = string.Format("Ase;{0};{1}", CommandTextAttribute.GetText(sensor), sensorValue);
            string response = Command(text);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Example: mode 2 with persistent set sends "Pem;2;s", and without it "Pem;2". The reply
        /// is read but not passed to CheckPrinterError.
        /// </summary>
        public void SetErrorManagement(int mode, bool persistent)
        {
            string text = string.Format("Pem;{0}{1}", mode, persistent ? ";s" : string.Empty);
            this.Command(text);
        }

        /// <summary>
        /// The eject mode is always Automatic when only the insert mode is given.
        /// </summary>
        public void SetTicketInsertMode(TicketInsertMode insertMode)
        {
            SetTicketInsertAndEjectMode(insertMode, TicketEjectMode.Automatic);
        }

        public void SetTicketInsertAndEjectMode(TicketInsertMode insertMode, TicketEjectMode ejectMode)
        {
            // These enums carry no CommandText, so their integer values are sent. Example: Feeder2
            // and Hopper1 give "Piem;2;1".
            string text = string.Format("Piem;{0};{1}", (int)insertMode, (int)ejectMode);
            string response = Command(text);
            CheckPrinterError(response);
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "1#")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1021:AvoidOutParameters", MessageId = "0#")]
        public void GetTicketInsertAndEjectMode(out TicketInsertMode insertMode, out TicketEjectMode ejectMode)
        {
            string response = Command("Riem");
            CheckPrinterError(response);

            // Expects two space-separated numbers, e.g. "1 2" gives Feeder1 and Hopper2.
            // Non-numeric fields throw FormatException, and numbers outside the enum ranges are
            // cast without a check.
            string[] values = response.Split(' ');
            if (values.Length < 2)
                throw new EvolisPrinterException("Invalid printer response");

            insertMode = (TicketInsertMode)int.Parse(values[0]);
            ejectMode = (TicketEjectMode)int.Parse(values[1]);
        }

        public string GetFirmwareVersion()
        {
            // Uses a short 500 ms timeout; IsAlive and Connect both depend on this query.
            string response = Command("Rfv", 500);
            CheckPrinterError(response);

            return response;
        }

        public string GetSerialNumber()
        {
            string response = Command("Rsn");
            CheckPrinterError(response);

            return response;
        }

        public string GetPrinterType()
        {
            string response = Command("Rtp");
            CheckPrinterError(response);

            return response;
        }

        public string GetHeadKitNumber()
        {
            string response = Command("Rkn");
            CheckPrinterError(response);

            return response;
        }

        public string GetFirmwareChecksum()
        {
            string response = Command("Rck");
            CheckPrinterError(response);

            return response;
        }

        public string GetBlackMode()
        {
            string response = Command("Rbm");
            CheckPrinterError(response);

            return response;
        }

        /// <summary>
        /// The sensor's CommandText is sent, e.g. ColorSensor gives "Rse;c". The reply text is
        /// returned unparsed.
        /// </summary>
        public string GetSensorVoltage(Sensor sensor)
        {
            string text = string.Format("Rse;{0}", CommandTextAttribute.GetText(sensor));
            string response = Command(text);
            CheckPrinterError(response);

            return response;
        }

        public string GetPotentiometerSensibility(Sensor sensor)
        {
            string text = string.Format("Rps;{0}", CommandTextAttribute.GetText(sensor));
            string response = Command(text);
            CheckPrinterError(response);

            return response;
        }

        /// <summary>
        /// Example: MagneticEncodingCount sends "Rco;wm". The counter value comes back as text.
        /// </summary>
        public string GetCounterValue(CounterType counter)
        {
            string text = string.Format("Rco;{0}", CommandTextAttribute.GetText(counter));
            string response = Command(text);
            CheckPrinterError(response);

            return response;
        }

        /// <summary>
        /// Returns the raw reply without CheckPrinterError; callers such as IsTicketInPrintPosition
        /// do that checking themselves.
        /// </summary>
        public string GetLastPrinterReply(string option)
        {
            string response = Command(string.Format("Rlr;{0}", option));
            return response;
        }

        public void SetPrintContrast(PrintColor color, int value)
        {
            SetPrintContrast(color, value, '=');
        }

        /// <summary>
        /// A negative value leaves out the value field. Example: Black, 5, '=' sends "Pc;k;=;5",
        /// while Black, -1, '+' sends "Pc;k;+".
        /// </summary>
        public void SetPrintContrast(PrintColor color, int value, char option)
        {
            string text = string.Format("Pc;{0};{1}{2}", CommandTextAttribute.GetText(color), option, value >= 0 ? ";" + value.ToString() : string.Empty);
            string response = Command(text);
            CheckPrinterError(response);
        }

        /// <summary>
        /// The reply must be a plain integer, otherwise int.Parse throws FormatException.
        /// </summary>
        public int GetPrintContrast(PrintColor color)
        {
            string text = string.Format("Rc;{0}", CommandTextAttribute.GetText(color));
            string response = Command(text);
            CheckPrinterError(response);
            return int.Parse(response);
        }

        /// <summary>
        /// Sets the contrast for the colour back to 10 with the '=' option.
        /// </summary>
        public void ResetPrintContrast(PrintColor color)
        {
            string text = string.Format("Pc;{0};=;10", CommandTextAttribute.GetText(color));
            string response = Command(text);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Same layout as SetPrintContrast, with "Pl" in place of "Pc".
        /// </summary>
        public void SetPrintLuminosity(PrintColor color, int value, char option)
        {
            string text = string.Format("Pl;{0};{1}{2}", CommandTextAttribute.GetText(color), option, value >= 0 ? ";" + value.ToString() : string.Empty);
            string response = Command(text);
            CheckPrinterError(response);
        }

        public void SetPrintLuminosity(PrintColor color, int value)
        {
            SetPrintLuminosity(color, value, '=');
        }

        public int GetPrintLuminosity(PrintColor color)
        {
            string text = string.Format("Rl;{0}", CommandTextAttribute.GetText(color));
            string response = Command(text);
            CheckPrinterError(response);
            return int.Parse(response);
        }

        /// <summary>
        /// Sets the luminosity for the colour back to 10 with the '=' option.
        /// </summary>
        public void ResetPrintLuminosity(PrintColor color)
        {
            string text = string.Format("Pl;{0};=;10", CommandTextAttribute.GetText(color));
            string response = Command(text);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Sends "Rlr;p" and reports true only when the trimmed reply equals "CARD", ignoring case.
        /// </summary>
        public bool IsTicketInPrintPosition()
        {
            bool result = false;

            string response = GetLastPrinterReply("p");
            CheckPrinterError(response);

            result = response.Trim().Equals("CARD", StringComparison.OrdinalIgnoreCase);

            return result;
        }

        /// <summary>
        /// Example: Feeder1 sends "Si;1". The caller's timeout covers the wait for the reply.
        /// </summary>
        public void FeedTicket(FeedTicketType sourcePos, int timeout)
        {
            string text = string.Format("Si;{0}", CommandTextAttribute.GetText(sourcePos));
            string response = Command(text, timeout);
            CheckPrinterError(response);
        }

        /// <summary>
        /// The overloads default to a 30 s timeout and to Automatic, which sends "Si;0".
        /// </summary>
        public void FeedTicket(FeedTicketType sourcePos)
        {
            FeedTicket(sourcePos, 30000);
        }

        public void FeedTicket()
        {
            FeedTicket(FeedTicketType.Automatic);
        }

        /// <summary>
        /// Runs a sequence start and end back to back. Only the reply of the final "Se" is checked.
        /// </summary>
        public void EjectTicketToFront()
        {
            string response = Command("Ss", 2000);
            response = Command("Se", 30000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Same as EjectTicketToFront but ends with "Seb".
        /// </summary>
        public void EjectTicketToRejectBox()
        {
            string response = Command("Ss", 2000);
            response = Command("Seb", 30000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// A cleaning cycle gets a 60 s reply timeout.
        /// </summary>
        public void StartCleaningCycle()
        {
            string response = Command("Scp", 60000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// completeStatus appends ";1", e.g. FinishSensor with completeStatus set sends "Sk;f;1".
        /// </summary>
        public string GetFeederStatus(FeederSensor feeder, bool completeStatus, int timeout)
        {
            string completeStatusValue = completeStatus ? ";1" : string.Empty;
            string text = string.Format("Sk;{0}{1}", CommandTextAttribute.GetText(feeder), completeStatusValue);
            string response = Command(text, timeout);
            CheckPrinterError(response);
            return response;
        }

        /// <summary>
        /// Status is rejected because this overload only maps replies "0" to "3" onto the flags.
        /// "3" maps to All (Feeder1 | Feeder2), and any other reply yields None.
        /// </summary>
        public FeederSensorResult GetFeederStatus(FeederSensor feeder)
        {
            if (feeder == FeederSensor.Status)
                throw new ArgumentException("sensor");

            FeederSensorResult value = FeederSensorResult.None;

            string response = GetFeederStatus(feeder, false, 1000);

            if (response.Equals("0"))
                value = FeederSensorResult.None;
            else if (response.Equals("1"))
                value = FeederSensorResult.Feeder1;
            else if (response.Equals("2"))
                value = FeederSensorResult.Feeder2;
            else if (response.Equals("3"))
                value = FeederSensorResult.All;

            return value;
        }

        public void SetMonochromePrintingSpeedMode(PrintingSpeedMode speedMode)
        {
            // black speed mode is fixed to standard when ejecting the card
            string text = string.Format("Pmk;{0};s", CommandTextAttribute.GetText(speedMode));
            string response = Command(text);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Example: Fast with insertNewTicketOnEject set sends "Pmk;f;i"; without it, "Pmk;f;s".
        /// </summary>
        public void SetMonochromePrintingSpeedMode(PrintingSpeedMode speedMode, bool insertNewTicketOnEject)
        {
            string ejectValue = insertNewTicketOnEject ? "i" : "s";
            string text = string.Format("Pmk;{0};{1}", CommandTextAttribute.GetText(speedMode), ejectValue);
            string response = Command(text);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Parses a reply such as "Mode : f Ejection : i". Position 7 holds the mode letter and
        /// yields true for 'f'. Cutting at 9 skips the letter and one separator, leaving "Ejection
        /// : i", whose letter sets insertNewTicketOnEject. A shorter reply throws an index
        /// exception.
        /// </summary>
        public bool GetMonochromePrintingSpeedModeEnabled(out bool insertNewTicketOnEject)
        {
            insertNewTicketOnEject = false;

            string response = Command("Rmk");
            CheckPrinterError(response);

            string modeText = "Mode : ";

            if (response.StartsWith(modeText, StringComparison.OrdinalIgnoreCase) == false)
                throw new DeviceException(DeviceErrorCode.MessageError, "evolis response message");

            bool black = response[modeText.Length] == 'f';

            response = response.Substring(modeText.Length + 2);

            string ejectionText = "Ejection : ";

            if (response.StartsWith(ejectionText, StringComparison.OrdinalIgnoreCase) == false)
                throw new DeviceException(DeviceErrorCode.MessageError, "evolis response message");

            insertNewTicketOnEject = response[ejectionText.Length] == 'i';

            return black;
        }

        /// <summary>
        /// Example: Yellow sends "Sp;y" with a 10 s reply timeout.
        /// </summary>
        public void PrintLayer(PrintColor color)
        {
            string text = string.Format("Sp;{0}", CommandTextAttribute.GetText(color));
            string response = Command(text, 10000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// The bitmap is compressed by EvolisMonochromeDataCompression, and the bytes are placed
        /// between "Db;&lt;colour&gt;;2;" and the closing CR by StringToCommand.
        /// </summary>
        public void SetPrintBuffer(PrintColor color, Bitmap bitmap)
        {
            if (bitmap == null)
                throw new ArgumentNullException("bitmap");

            EvolisMonochromeDataCompression monochromeCompression = new EvolisMonochromeDataCompression(bitmap, false);

            byte[] compressedData = monochromeCompression.GetData();

            string command = string.Format("Db;{0};2;", CommandTextAttribute.GetText(color));
            string response = Command(command, compressedData, 30000);
            CheckPrinterError(response);
        }

        /// <summary>
        /// Example: the parameterless overload sends "Sis;0"; the reply timeout is 60 s.
        /// </summary>
        public void FeedToSmartCardContactStation(int activationTimeout)
        {
            string response = Command(string.Format("Sis;{0}", activationTimeout), 60000);
            CheckPrinterError(response);
        }

        public void FeedToSmartCardContactStation()
        {
            FeedToSmartCardContactStation(0);
        }

        public int GetSmartCardOffsetPosition()
        {
            string response = Command(string.Format("Ros"));
            CheckPrinterError(response);
            // The reply must be an integer, otherwise int.Parse throws FormatException.
            return int.Parse(response);
        }

        public void SetSmartCardOffsetPosition(int offset)
        {
            string response = Command(string.Format("Pos;=;{0}", offset));
            CheckPrinterError(response);
        }

        /// <summary>
        /// true sends "Pwm;n" and false sends "Pwm;s".
        /// </summary>
        public void SetInverseWriteMode(bool inverse)
        {
            string response = Command(string.Format("Pwm;{0}", inverse ? "n" : "s"));
            CheckPrinterError(response);
        }

        /// <summary>
        /// true selects "k" (the Black command text) and false selects "o" (the Varnish command
        /// text).
        /// </summary>
        public void SelectMonochromeDestinationBitmap(bool black)
        {
            string response = Command(string.Format("Pwb;{0}", black ? "k" : "o"));
            CheckPrinterError(response);
        }

        public void SetWriteAlignment(Alignment alignment)
        {
            string response = Command(string.Format("Pwj;{0}", CommandTextAttribute.GetText(alignment)));
            CheckPrinterError(response);
        }

        /// <summary>
        /// Rotation values are degrees and are sent as numbers, e.g. Rot90 gives "Pwr;90".
        /// </summary>
        public void SetWriteRotation(Rotation rotation)
        {
            string response = Command(string.Format("Pwr;{0}", (int)rotation));
            CheckPrinterError(response);
        }

        /// <summary>
        /// The flag is sent as 1 or 0.
        /// </summary>
        public void EnableCheckWriteSize(bool enable)
        {
            string response = Command(string.Format("Pwcs;{0}", enable ? 1 : 0));
            CheckPrinterError(response);
        }

        public void ClearBitmap(PrintColor color)
        {
            string response = Command(string.Format("Wcb;{0}", CommandTextAttribute.GetText(color)));
            CheckPrinterError(response);
        }

        /// <summary>
        /// The byte is sent as decimal text, e.g. Black with 255 gives "Wcb;k;255".
        /// </summary>
        public void FillBitmap(PrintColor color, byte value)
        {
            string response = Command(string.Format("Wcb;{0};{1}", CommandTextAttribute.GetText(color), value.ToString()));
            CheckPrinterError(response);
        }

        /// <summary>
        /// FontType is sent by integer value and the text goes last. Example: (10, 20), "ABC",
        /// ArialBold, 12 gives "Wt;10;20;1;12;ABC".
        /// </summary>
        public void SetText(Point position, string text, FontType font, int fontHeight)
        {
            string response = Command(string.Format("Wt;{0};{1};{2};{3};{4}", position.X, position.Y, ((int)font).ToString(),fontHeight, text));
            CheckPrinterError(response);
        }

        /// <summary>
        /// Height is sent before width, and erase sends 0, otherwise 1. Example: (5, 5) with
        /// Size(100, 2) gives "Wl;5;5;2;100;1".
        /// </summary>
        public void SetLine(Point position, Size size, bool erase)
        {
            string response = Command(string.Format("Wl;{0};{1};{2};{3};{4}", position.X, position.Y, size.Height, size.Width, erase ? 0 : 1));
            CheckPrinterError(response);
        }

        public void SetLine(Point position, Size size)
        {
            SetLine(position, size, false);
        }

        public void SetBarcodeData(EvolisBarcodeBlock data)
        {
            if (data == null)
                throw new ArgumentNullException("data");

            // Fields are position, recording type text, ratio as its integer (R25 gives 25),
            // multiplier and height. The seventh field is always 0, and the barcode data goes
            // last.
            string response = Command(string.Format("Wb;{0};{1};{2};{3};{4};{5};{6};{7}",
                data.Position.X,
                data.Position.Y,
                CommandTextAttribute.GetText(data.RecordingType),
                (int)data.Ratio,
                data.RatioMultiplier,
                data.Height,
                0,
                data.Data
                ));

            CheckPrinterError(response);
        }

        public void SetLogo(PrintColor color, Point position, Bitmap bitmap)
        {
            if (bitmap == null)
                throw new ArgumentNullException("bitmap");

            // The whole bitmap must fit within 648 x 1016. Example: X = 600 with a 100-pixel-wide
            // bitmap ends at 700 and throws.
            if (position.X < 0 || position.Y < 0 || (position.X + bitmap.Width) > Width || (position.Y + bitmap.Height) > Height)
                throw new ArgumentException("Bitmap must be on printable area");

            // Only Black and Varnish are handled. Every other colour matches no case, so nothing
            // is sent.
            switch (color)
            {
                case PrintColor.Black:
                case PrintColor.Varnish:
                    {
                        EvolisMonochromeDataCompression monoCompr = new EvolisMonochromeDataCompression(bitmap, false);
                        byte[] data = monoCompr.GetData();
                        // Example: Black at (10, 20) gives "Dbmp;k;10;20;0;", followed by the
                        // compressed data.
                        string cmd = string.Format("Dbmp;{0};{1};{2};0;", (color == PrintColor.Black) ? "k" : "o", position.X, position.Y);
                        string response = Command(cmd, data, 30000);
                        CheckPrinterError(response);
                        break;
                    }
            }
        }

        /// <summary>
        /// Converts a 24 BPP bitmap to a BitArray.
        /// </summary>
        /// <param name="bitmap">Source bitmap. 
        /// Must have a 24 BPP pixel format.
        /// </param>
        /// <returns>1 BPP representation of the source bitmap.</returns>
        /// <remarks>This method was created to support data transfer to an Evolis printer.
        /// A pixel is stored as a set bit when its first color byte is 0.
        /// </remarks>
        public static unsafe BitArray GetLayoutBits(Bitmap bitmap)
        {
            if (bitmap == null)
                throw new ArgumentNullException("bitmap");

            int width = bitmap.Width;
            int height = bitmap.Height;
            BitArray data = new BitArray(width * height);
            System.Drawing.Imaging.BitmapData bitmapData = null;

            try
            {
                // LockBits in Format24bppRgb gives a 3-byte pixel layout whatever the source
                // format, so pixelSize below works out to 24 / 8 = 3.
                bitmapData = bitmap.LockBits(
                    new Rectangle(0, 0, width, height),
                    System.Drawing.Imaging.ImageLockMode.ReadOnly,
                    System.Drawing.Imaging.PixelFormat.Format24bppRgb);
                int stride = bitmapData.Stride;
                int pixelSize = Image.GetPixelFormatSize(bitmapData.PixelFormat) / 8;
                byte* pBitmapPixels = (byte*)bitmapData.Scan0.ToPointer();

                // Rows are walked with stride rather than width * 3, so row padding is skipped. A
                // 3-pixel row holds 9 data bytes but may occupy 12.
                for (int row = 0; row < height; ++row)
                {
                    for (int col = 0; col < width; ++col)
                    {
                        // this code was made straight with performance counters and the help of
                        // http://www.inl.gov/adaptivecomputing/docs/Optimizing_Bitmap_Processing.pdf

                        // Be aware pixel format might not be 32bppRgb, we have to determine the real size
                        // of the pixel size in Bytes
                        data.Add(*(pBitmapPixels + col * pixelSize) == 0);
                    }

                    // stride remains constant for a given image, pointer increment moves through data
                    pBitmapPixels += stride;
                }
            }
            finally
            {
                // UnlockBits runs even when reading throws, but only if LockBits succeeded.
                if (bitmapData != null)
                    bitmap.UnlockBits(bitmapData);
            }

            return data;
        }

        /// <summary>
        /// Converts a 24 BPP bitmap to a byte array which contains the luminosity values for the specified color.
        /// The pixel order will be kept, meaning that there will be a blank in the byte array for every skipped pixel.
        /// </summary>
        /// <param name="color">Color specifier</param>
        /// <param name="bitmap">Source bitmap</param>
        /// <returns>A byte array containing the luminosity values for the specified color.</returns>
        public static unsafe byte[] GetColorLayerBytes(KnownColor color, Bitmap bitmap)
        {
            // Byte position of the chosen channel within each 3-byte pixel. Any colour other than
            // red, green or blue throws before the bitmap is locked.
            int offset;

            // A 24 bpp pixel lies in memory as blue, green, red.
            switch (color)
            {
                case KnownColor.Red:
                    offset = 2;
                    break;
                case KnownColor.Green:
                    offset = 1;
                    break;
                case KnownColor.Blue:
                    offset = 0;
                    break;
                default:
                    throw new ArgumentException("color must be red, green or blue", "color");
            }

            int width = bitmap.Width;
            int height = bitmap.Height;
            // One byte per pixel, row after row with no padding. Example: a 4 x 2 bitmap gives 8
            // bytes, and pixel (x, y) lands at index y * 4 + x.
            byte[] data = new byte[width * height];
            System.Drawing.Imaging.BitmapData bitmapData = null;

            try
            {
                bitmapData = bitmap.LockBits(
                    new Rectangle(0, 0, bitmap.Width, bitmap.Height),
                    System.Drawing.Imaging.ImageLockMode.ReadOnly,
                    System.Drawing.Imaging.PixelFormat.Format24bppRgb);
                int stride = bitmapData.Stride;
                int pixelSize = Image.GetPixelFormatSize(bitmapData.PixelFormat) / 8;
                IntPtr scan0 = bitmapData.Scan0;
                byte* pBitmapPixels = (byte*)scan0.ToPointer();
                int j = 0;
                int offs = 0;

                while (j < height)
                {
                    for (int i = 0; i < width; i++)
                    {
                        // The channel byte is read at offset plus the pixel's start within the
                        // row; offs keeps increasing across rows.
                        data[offs++] = *(pBitmapPixels + offset + i * pixelSize);
                    }
                    ++j;
                    // Advances by stride so the next row starts at its padded position in the
                    // locked bitmap.
                    pBitmapPixels += stride;
                }
            }
            finally
            {
                if (bitmapData != null)
                    bitmap.UnlockBits(bitmapData);
            }

            return data;
        }

        #endregion

        #endregion Methods

        #region EvolisPrinterType

        /// <summary>
        /// Unknown is the zero value held before Connect; Connect picks Quantum or Dualys2.
        /// </summary>
        public enum EvolisPrinterType
        {
            Unknown,
            Quantum,
            Dualys2,
        }

        #endregion EvolisPrinterType

        #region FeedTicketType

        /// <summary>
        /// The attribute text is what FeedTicket puts after "Si;".
        /// </summary>
        public enum FeedTicketType
        {
            [CommandText("m")]
            Manual,

            [CommandText("0")]
            Automatic,

            [CommandText("1")]
            Feeder1,

            [CommandText("2")]
            Feeder2,

            [CommandText("f")]
            Forced,
        }

        #endregion FeedTicketType

        #region FeederSensor

        /// <summary>
        /// FeederSensorResult parsing rejects Status, while the string overload of GetFeederStatus
        /// accepts it.
        /// </summary>
        public enum FeederSensor
        {
            [CommandText("f")]
            FinishSensor,

            [CommandText("w")]
            WarningSensor,

            [CommandText("s")]
            Status,
        }

        #endregion FeederSensor

        #region FeederSensorResult

        /// <summary>
        /// Flag values line up with the numeric replies "0" to "3" read by GetFeederStatus.
        /// </summary>
        [Flags]
        public enum FeederSensorResult
        {
            None = 0,
            Feeder1 = 1 << 0,
            Feeder2 = 1 << 1,
            All = Feeder1 | Feeder2
        }

        #endregion FeederSensorResult

        #region RibbonType

        public enum RibbonType
        {
            [CommandText("ymcko")]
            FiveColor,

            [CommandText("k")]
            MonochromeBlack,
        }

        #endregion RibbonType

        #region Sensor

        public enum Sensor
        {
            [CommandText("c")]
            ColorSensor,

            [CommandText("m")]
            MagneticSensor,

            // same command text as Magnetic
            [CommandText("m")]
            FeederSensor = MagneticSensor,

            [CommandText("o")]
            CoverOpening,

            [CommandText("p")]
            CardPresenceSensor,

            [CommandText("r")]
            PerforatedDiskRotation,

            [CommandText("f")]
            InputFeederSensor,
        }

        #endregion Sensor

        #region CounterType

        public enum CounterType
        {
            [CommandText("p")]
            PrintedCards,

            [CommandText("c")]
            InsertedCards,

            [CommandText("a")]
            AverageCleaningFrequency,

            [CommandText("m")]
            MaxCleaningFrequency,

            [CommandText("n")]
            CleaningCount,

            // Magnetic encoding
            [CommandText("wm")]
            MagneticEncodingCount,

            // Magnetic reading
            [CommandText("rm")]
            MagneticReadingCount,

            [CommandText("i")]
            AveragePrintCard,

            [CommandText("k")]
            PrintHeadKitSetup,
        }

        #endregion CounterType

        #region PrintColor

        public enum PrintColor
        {
            [CommandText("y")]
            Yellow,

            [CommandText("m")]
            Magenta,

            [CommandText("c")]
            Cyan,

            [CommandText("k")]
            Black,

            [CommandText("o")]
            Varnish,

            [CommandText("a")]
            All,

            [CommandText("kbl")]
            MonochromeBlue,
        }

        #endregion PrintColor

        #region PrintingSpeedMode

        public enum PrintingSpeedMode
        {
            [CommandText("s")]
            Standard,

            [CommandText("f")]
            Fast,
        }

        #endregion PrintingSpeedMode

        #region TicketInsertMode

        /// <summary>
        /// Sent by integer value (0 to 3) in "Piem", and parsed back the same way from "Riem".
        /// </summary>
        public enum TicketInsertMode
        {
            Automatic,
            Feeder1,
            Feeder2,
            Alternating,
        }

        #endregion TicketInsertMode

        #region TicketEjectMode

        /// <summary>
        /// Sent and read by integer value in the same way as TicketInsertMode.
        /// </summary>
        public enum TicketEjectMode
        {
            Automatic,
            Hopper1,
            Hopper2,
            Alternating,
        }

        #endregion TicketEjectMode

        #region TransportPosition

        /// <summary>
        /// SequenceEnd(TransportPosition) only distinguishes Retract; every other value ends with
        /// "Se".
        /// </summary>
        public enum TransportPosition
        {
            ReadingPosition,
            SlotEject,
            Retract,
            CardTower1,
            CardTower2,
        }

        #endregion TransportPosition

        #region FontType

        /// <summary>
        /// Sent by integer value in SetText: ArialNormal is 0 and ArialBold is 1.
        /// </summary>
        public enum FontType
        {
            ArialNormal,
            ArialBold,
        }

        #endregion FontType

        #region Alignment

        public enum Alignment
        {
            [CommandText("r")]
            Right,

            [CommandText("l")]
            Left,

            [CommandText("c")]
            Center,
        }

        #endregion Alignment

        #region BarcodeType

        public enum BarcodeType
        {
            [CommandText("2/5")]
            I2of5,

            [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1705:LongAcronymsShouldBePascalCased", MessageId = "Member")]
            [CommandText("c39")]
            CODE39,

            [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1705:LongAcronymsShouldBePascalCased", MessageId = "Member")]
            [CommandText("c128")]
            CODE128,

            [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1705:LongAcronymsShouldBePascalCased", MessageId = "Member")]
            [CommandText("ean13")]
            EAN13
        }

        /// <summary>
        /// Values are sent as numbers in SetBarcodeData, so the enum has no zero member.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")]
        public enum BarcodeRatio
        {
            R12 = 12,
            R13 = 13,
            R25 = 25,
        }

        #endregion BarcodeType

        #region Rotation

        /// <summary>
        /// Values are the rotation in degrees and are sent directly by SetWriteRotation.
        /// </summary>
        public enum Rotation
        {
            Rot0 = 0,
            Rot90 = 90,
            Rot180 = 180,
            Rot270 = 270,
        }

        #endregion Rotation
    } 
}
