using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using TorvoZo.Common.Time;
using TorvoZo.Communications;
using TorvoZo.DataCarriers;
using TorvoZo.Diagnostics;


namespace TorvoZo.Devices
{
    /// <summary>
    /// Base class for printer devices based on OPOS protocol
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1711:IdentifiersShouldNotHaveIncorrectSuffix")]
    public abstract class Opos : BaseDevice
    {
        #region Constants

        /// <summary>
        /// OPOS device types
        /// </summary>
        public sealed class Constants
        {
            /// <summary>
            ///
            /// </summary>
            public const byte DeviceTypeUnknown = 0;

            /// <summary>
            ///
            /// </summary>
            public const byte DeviceTypeCoderLight = 1;

            /// <summary>
            ///
            /// </summary>
            public const byte DeviceTypeCox70TDM = 2;

            private Constants()
            {
            }
        }

        #endregion

        #region Types

        /// <summary>
        /// 
        /// </summary>
        public class PreheatOptions
        {
            private int _preheatTemp;

            private int _hystereseTemp;

            /// <summary>
            /// default constructor
            /// </summary>
            public PreheatOptions()
            {
            }

            /// <summary>
            /// constructor with init values
            /// </summary>
            /// <param name="preheatTemp">temperature for preheating (fill temp)</param>
            /// <param name="hystereseTemp">temperature to hold</param>
            public PreheatOptions(
                int preheatTemp,
                int hystereseTemp)
            {
                _preheatTemp = preheatTemp;
                _hystereseTemp = hystereseTemp;
            }

            /// <summary>
            /// temperature for preheating (fill temperature)
            /// </summary>
            public int PreheatTemp
            {
                get { return _preheatTemp; }
                set { _preheatTemp = value; }
            }

            /// <summary>
            /// temperature to hold
            /// </summary>
            public int HystereseTemp
            {
                get { return _hystereseTemp; }
                set { _hystereseTemp = value; }
            }

        }

        /// <summary>
        /// Rotation of a barcode in degree.
        /// </summary>
        public enum BarcodeDirection
        {
            /// <summary>
            /// No rotation
            /// </summary>
            LeftToRight = 1,

            /// <summary>
            /// 180° rotation
            /// </summary>
            RightToLeft = 3
        }

        /// <summary>
        /// 
        /// </summary>
        public enum PreheatState
        {
            /// <summary>
            /// 
            /// </summary>
            Preheating = 0,

            /// <summary>
            /// Norm temperature reached
            /// </summary>
            Ready
        }

        /// <summary>
        /// State of a ticket media dispenser.
        /// </summary>
        public enum TicketState
        {
            /// <summary>
            /// 
            /// </summary>
            NoTicket,

            /// <summary>
            /// 
            /// </summary>
            TicketInserted
        }

        /// <summary>
        /// 
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1027:MarkEnumsWithFlags")]
        public enum VersionRequest
        {
            /// <summary>
            /// 
            /// </summary>
            ProgramVersion = 0,

            /// <summary>
            /// 
            /// </summary>
            ChangeDate = 1,

            /// <summary>
            /// 
            /// </summary>
            Bll4Protocol = 2,

            /// <summary>
            /// 
            /// </summary>
            BootKernelVersion = 4,

            /// <summary>
            /// 
            /// </summary>
            LcaVersion = 5,

            /// <summary>
            /// 
            /// </summary>
            BllVersion = 6
        }

        #endregion

        #region Member variables

        /// <summary>
        /// 
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1051:DoNotDeclareVisibleInstanceFields")]
        protected OposIO _msgComm;

        private OposBll4Device _bll4Device;

        /// <summary>
        /// Zero means the device type is not yet known; see OposDeviceType.
        /// </summary>
        private byte _oposDeviceType = 0;

        /// <summary>
        /// Mirrors the last warm-up value sent with 'a', not a reading from the device.
        /// </summary>
        private bool _preheatingEnabled = false;

        /// <summary>
        /// Largest image in pixels. SendPrintData, UpdateBWBuffer and DrawLogo reject anything
        /// beyond it.
        /// </summary>
        private readonly Size _printableArea = new Size(384, 380);
        
        private const int _bitsPerPixel = 1;

        private const float _printableAreaHorizontalResolution = 200.0f;

        private const float _printableAreaVerticalResolution = 200.0f;

        /// <summary>
        /// Copy of the last image loaded into the device buffer, used to reload it when printing is
        /// retried. This class owns and disposes it.
        /// </summary>
        private Bitmap _printBufferCache;

        #endregion

        #region Construction and destruction

        /// <summary>
        /// 
        /// </summary>
        protected Opos() { }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="comm"></param>
        protected Opos(Communication comm)
            : base(comm)
        {
            // The BLL4 device gets the same OposIO and Synchronizer, so both talk through one
            // message layer.
            _msgComm = new OposIO(comm);
            _bll4Device = new OposBll4Device(_msgComm, Synchronizer);
        }

        #endregion

        #region Properties

        /// <summary>
        /// 
        /// </summary>
        public OposBll4Device Bll4Device
        {
            get
            {
                return _bll4Device;
            }
        }

        #endregion

        #region Destruction

        /// <summary>
        /// 
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Disconnect runs only for an explicit dispose of a not yet disposed object.
                // base.Dispose runs in finally even when Disconnect throws.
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

        #region BaseDevice overrides

        /// <summary>
        /// 
        /// </summary>
        public override void Connect()
        {
            // The whole connect sequence runs under the lock, so no other command reaches the
            // device while encryption is still off.
            lock (Synchronizer)
            {
                if (ConnectionState == ConnectionState.Connected)
                    return;

                Trace.Write("Opos.Connect() entered", TraceLevel.Info, "Opos", "CDL");
                try
                {
                    // reset member
                    _preheatingEnabled = false;
                    // Zero marks the device type as unknown, so OposDeviceType asks the device
                    // again for this connection.
                    _oposDeviceType = 0;

                    // switch to unencrypted communication to read device type  
                    _msgComm.DisableEncryption();

                    Communication.Connect();

                    // The device type check and the version reads below use the plain channel.
                    // They must stay before EnableEncryption.
                    CheckOposDeviceType();

                    // first of all read device data to find out device type
                    RefreshVersionInformation();

                    // check version to find out functions of printer
                    string sBLLVersionString = GetBLLVersion();
                    bool isPrinterWithBll4 = false;
                    if (!String.IsNullOrEmpty(sBLLVersionString)
                        && sBLLVersionString.Length > 9)
                    {
                        Version bllProtocolVersion
                                = new Version(sBLLVersionString.Substring(1, 8));
                        if (bllProtocolVersion.Major == 2
                            && bllProtocolVersion.Minor == 0)
                        {
                            isPrinterWithBll4 = true;
                        }
                    }

                    // read boot kernel version (first time here!); BLL5 commands
                    // and response support secured messages
                    GetPrinterVersion(VersionRequest.BootKernelVersion);

                    // from now on only secured commands are allowed
                    _msgComm.EnableEncryption();

                    SetDeviceState(isPrinterWithBll4);

                    // Connected is set only after every step succeeded. Any failure goes through
                    // the catch, which disconnects.
                    SetConnectionState(ConnectionState.Connected);
                }
                catch (Exception ex)
                {
                    // revert to saved state
                    Disconnect();

                    // The cause stays available as inner exception of the DeviceConnectError.
                    throw new DeviceException(DeviceErrorCode.DeviceConnectError, ex);
                }
                Trace.Write("Opos.Connect() finished", TraceLevel.Info, "Opos", "CDL");
            }
        }

        /// <summary>
        /// 
        /// </summary>
        public override void Disconnect()
        {
            lock (Synchronizer)
            {
                Trace.Write("Opos.Disconnect() entered", TraceLevel.Info, "Opos", "CDL");
                try
                {
                    // The security session is reset here and again in finally, so it is reset even
                    // when closing the link throws.
                    _msgComm.ResetSecuritySession();
                    
                    Communication.Disconnect();
                    SetDeviceState(DeviceState.Unknown);
                    SetConnectionState(ConnectionState.Disconnected);
                }
                catch
                {
                    // ignore all errors as we are disconnecting
                }
                finally
                {
                    _msgComm.ResetSecuritySession();

                    // These resets run on every path, so the next Connect starts with unknown
                    // device type, warm-up flag off and no cached image.
                    _oposDeviceType = 0;

                    _preheatingEnabled = false;

                    ClearBWBufferCache();
                }
                Trace.Write("Opos.Disconnect() finished", TraceLevel.Info, "Opos", "CDL");
            }
        }
        #endregion

        #region Base device version information

        /// <summary>
        /// Only a CoderLight is probed, by reading setup parameter 1 of the BLL4 device. The three
        /// coding-module errors mean absent and any other error propagates. Every other device type
        /// counts as present.
        /// </summary>
        private bool IsBll4ModulePresent()
        {
            bool bll4ModulePresent = true;
            if (OposDeviceType == Constants.DeviceTypeCoderLight)
            {
                try
                {
                    Bll4Device.GetSetupParam(1);
                }
                catch (OposDeviceException exception)
                {
                    if (exception.OposErrorCode == OposErrorCode.CodingModuleError
                        || exception.OposErrorCode == OposErrorCode.CodingModuleError2
                        || exception.OposErrorCode == OposErrorCode.CodingModuleError3)
                    {
                        bll4ModulePresent = false;
                    }
                    else
                    {
                        throw;
                    }
                }
            }
            return bll4ModulePresent;
        }

        internal void RefreshVersionInformation()
        {
            Trace.Write("Opos.RefreshVersionInformation() entered", TraceLevel.Info, "Opos", "CDL");

            // Both version sets are cleared before reading, so a failure part-way leaves no values
            // from an earlier read.
            ClearVersionInformationMain();
            ClearVersionInformationBll4();

            RefreshVersionInformationImpl();

            Trace.Write("Opos.RefreshVersionInformation() finished", TraceLevel.Info, "Opos", "CDL");
        }

        private void ClearVersionInformationMain()
        {
            ResetVersionInformation();
        }

        private void RefreshVersionInformationImpl()
        {
            Trace.Write("Opos.RefreshVersionInformationImpl() entered", TraceLevel.Info, "Opos", "CDL");

            // The program version reply must be one leading character and three dot-separated
            // integers: 'F1.2.34' gives 1.2.34. Fewer parts throw IndexOutOfRangeException,
            // non-numeric parts FormatException. The change date that follows must be
            // year-month-day separated by '-', or DateTime throws.
            string sVersionString = GetPrinterVersion(VersionRequest.ProgramVersion);

            // remove leading 'F' to have numbers only
            sVersionString = sVersionString.Substring(1);

            // split up version string
            string[] splittedVersion = sVersionString.Split(new char[]{'.'});

            // create FW version object
            Version fwVersion
                = new Version(
                        Int32.Parse(splittedVersion[0],
                                    CultureInfo.InvariantCulture),
                        Int32.Parse(splittedVersion[1],
                                    CultureInfo.InvariantCulture),
                        Int32.Parse(splittedVersion[2],
                                    CultureInfo.InvariantCulture));

            // read change date string
            string sChangeDate = GetPrinterVersion(VersionRequest.ChangeDate);

            // split up change date string
            string[] splittedChangeDate = sChangeDate.Split(new char[] { '-' });

            // create change date object
            DateTime DateChanged
                = new DateTime(
                        Int32.Parse(splittedChangeDate[0],
                                    CultureInfo.InvariantCulture),
                        Int32.Parse(splittedChangeDate[1],
                                    CultureInfo.InvariantCulture),
                        Int32.Parse(splittedChangeDate[2],
                                    CultureInfo.InvariantCulture));

            // read LCA version
            string sLCAVersionString = GetPrinterVersion(VersionRequest.LcaVersion);

            // read BLL version string
            string sBLLVersionString = GetBLLVersion();

            // ... to check if is BLL5
            bool isPrinterWithBll4 = false;
            if (!String.IsNullOrEmpty(sBLLVersionString)
                    && sBLLVersionString.Length > 9)
            {
                // BLL4 details are read for any BLL string longer than 9 characters, before and
                // regardless of the protocol 2.0 test below.
                RefreshVersionInformationBll4(sBLLVersionString);
                Version bllProtocolVersion
                    = new Version(sBLLVersionString.Substring(1, 8));
                if (bllProtocolVersion.Major == 2
                    && bllProtocolVersion.Minor == 0)
                {
                    isPrinterWithBll4 = true;
                }
            }

            // read board id
            string deviceId = string.Empty;
            // The key detector id is read only for printers without BLL4. For BLL4 printers
            // deviceId stays empty here.
            if (!isPrinterWithBll4)
            {
                deviceId = GetKeyDetectorId().ToString(CultureInfo.InvariantCulture);
            }

            // get printer type string
            string sPCBType = GetPrinterTypeName();

            // device type
            string oposDeviceType = "SDxxx";
            // Any type other than the two known constants is reported as 'SDxxx'.
            if (OposDeviceType == TorvoZo.Devices.Opos.Constants.DeviceTypeCoderLight)
            {
                oposDeviceType = "SD811";
            }
            else if (OposDeviceType == TorvoZo.Devices.Opos.Constants.DeviceTypeCox70TDM)
            {
                oposDeviceType = "SD513";
            }

            StringBuilder versionString = new StringBuilder();
            // FW version string
            versionString.Append("V");
            // ToString(3) gives major.minor.build, e.g. 1.2.34.
            versionString.Append(fwVersion.ToString(3));
            // Two spaces separate version and date. The date uses the current culture's short
            // format, so this text differs between machines.
            versionString.Append("  ");

            // FW build date
            versionString.Append(DateChanged.ToShortDateString());

            // LCA version
            versionString.Append(", LCA: ");
            versionString.Append(sLCAVersionString);

            // BLL type
            if (!String.IsNullOrEmpty(sBLLVersionString)
                    && sBLLVersionString.Length > 9)
            {
                versionString.Append(Environment.NewLine);
                versionString.Append("BLL: ");
                versionString.Append(sBLLVersionString);
            }

            // build version string
            string sFullVersionString = versionString.ToString();

            // get type information
            DeviceTypeInformation typeInformation = CreateTypeInformation();

            // apply version information
            ApplyVersionInformation(sPCBType,
                                    oposDeviceType,
                                    deviceId,
                                    fwVersion,
                                    DateChanged,
                                    sFullVersionString,
                                    typeInformation,
                                    isPrinterWithBll4);

            Trace.Write("Opos.RefreshVersionInformationImpl() finished", TraceLevel.Info, "Opos", "CDL");
        }

        /// <summary>
        /// 
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1721:PropertyNamesShouldNotMatchGetMethods")]
        public byte OposDeviceType
        {
            get
            {
                // Zero means not yet determined. GetOposDeviceType never returns zero, so the
                // device is asked once per connection; Connect and Disconnect clear the cache.
                if (_oposDeviceType == 0)
                {
                    _oposDeviceType = GetOposDeviceType();
                }
                return _oposDeviceType;
            }
        }

        /// <summary>
        /// Get type of OPOS printer
        /// </summary>
        /// <returns></returns>
        public byte GetOposDeviceType()
        {
            byte deviceType = Constants.DeviceTypeUnknown;

            // A device that answers the BLL version request is a CoderLight. One that rejects it
            // with InvalidCommand is a Cox70TDM, and any other error propagates. Each call sends
            // the request again.
            try
            {
                GetPrinterVersion(VersionRequest.BllVersion);
                deviceType = Constants.DeviceTypeCoderLight;
            }
            catch (OposDeviceException exception)
            {
                if (exception.OposErrorCode == OposErrorCode.InvalidCommand)
                {
                    deviceType = Constants.DeviceTypeCox70TDM;
                }
                else
                {
                    throw;
                }
            }
            return deviceType;
        }

        private void ClearVersionInformationBll4()
        {
            _bll4Device.ResetVersionInformation();

            _bll4Device.ResetApplicationVersionInfo();
            _bll4Device.BootloaderVersionInfo = null;
            _bll4Device.ScriptPackageVersionInfo = null;
        }

        internal void RefreshVersionInformationBll4(string bll4VersionString)
        {
            // read board id
            string deviceId = _bll4Device.GetId().ToString();

            // create BLL4 application class
            ApplicationVersionInfo bll4ApplicationVersionInfo
                = _bll4Device.CreateExtendedVersionInfo(bll4VersionString, deviceId);

            // store infos
            _bll4Device.ApplyVersionInformation(bll4ApplicationVersionInfo);

            // additional FW used by this device
            if (bll4ApplicationVersionInfo.DeviceType.Equals("SD805",
                                                            StringComparison.OrdinalIgnoreCase))
            {
                // For SD805 the bootloader and script package entries are built from the id read
                // above and a fixed date, not read from the device.
                _bll4Device.BootloaderVersionInfo
                    = _bll4Device.CreateBootloaderVersionInfo("SD805", deviceId,
                                                              new DateTime(1970, 01, 01));
                _bll4Device.ScriptPackageVersionInfo
                    = _bll4Device.CreateScriptPackageVersionInfo("SD805", deviceId,
                                                                 new DateTime(1970, 01, 01));
            }

            // version string
            string sBLL4FullVersionString = bll4ApplicationVersionInfo.VersionString;

            DeviceTypeInformation typeInformation
                = Bll4Device.CreateTypeInformation(bll4VersionString);

            // apply version information
            _bll4Device.ApplyVersionInformation(bll4ApplicationVersionInfo.DeviceType,
                                    bll4ApplicationVersionInfo.BoardId,
                                    bll4ApplicationVersionInfo.SerialNumber,
                                    bll4ApplicationVersionInfo.FwVersion,
                                    bll4ApplicationVersionInfo.VersionDate,
                                    sBLL4FullVersionString,
                                    typeInformation,
                                    bll4ApplicationVersionInfo.BootKernel);
        }

        #endregion

        #region OPOS specific some initialisation methods

        internal void InitBll4()
        {
            // only if BLL 4 is supported
            if (Bll4Device.ApplicationVersionInfo != null)
            {
                // Waiting is skipped when ApplicationVersionInfo is null.
                _bll4Device.WaitUntilReady(3500);
            }
        }

        internal void InitPrinter()
        {
            // Device buffer and local copy are cleared together, so a later print retry cannot
            // reload an image from before initialisation.
            ClearBWBuffer();

            ClearBWBufferCache();

            // The preheat options are read and written back unchanged.
            PreheatOptions options = ReadPreheatOptions();
            WritePreheatOptions(options);

            // Sends 'a' 1 only if the cached flag is off, as it is right after Connect.
            EnablePrinterWarmUp(true);
        }
        #endregion


        #region COMMAND Implementation

        /// <summary>
        /// Bits per pixel;
        /// since we only have black and white, there are 1 bit per pixel
        /// </summary>
        public int BitsPerPixel
        {
            get {return _bitsPerPixel; }
        }

        /// <summary>
        /// width of printable area in pixels
        /// </summary>
        public int Width
        {
            get {return _printableArea.Width; }
        }

        /// <summary>
        /// height of printable area in pixels
        /// </summary>
        public int Height
        {
            get {return _printableArea.Height; }
        }

         /// <summary>
         /// horizontal resolution of printable area
         /// </summary>
        public float HorizontalResolution
       {
           get {return _printableAreaHorizontalResolution; }
       }

        /// <summary>
        /// vertical resolution of printable area
        /// </summary>
        public float VerticalResolution
        {
            get {return _printableAreaVerticalResolution; }
        }

        private static void CheckResponse(byte[] response)
        {
            // Null and empty replies are rejected here, so callers of CommandDirect may read
            // response[0] without a length check.
            if (response == null || response.Length == 0)
            {
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            }

            // Only a reply of two or more bytes starting with 'F' is checked, with the error code
            // in byte 1. Other replies pass, and callers check the echoed command byte themselves.
            if (IsErrorMessage(response))
            {
                OposErrorCode errorCode = (OposErrorCode)response[1];
                switch (errorCode)
                {
                    case OposErrorCode.NoError:
                    case OposErrorCode.PrintingNoError:
                        // no error, ignore it!
                        break;
                    default:
                        // throw wrapper exception
                        throw new OposDeviceException(errorCode);
                }
            }
        }

        private static bool IsOkMessage(byte[] msg)
        {
            return msg != null
                    && msg.Length == 2
                    && msg[0] == 'F'
                    && msg[1] == 0x80;
        }

        private static bool IsErrorMessage(byte[] msg)
        {
            return msg != null
                    && msg.Length > 1
                    && msg[0] == 'F';
        }

        private static bool IsAckMessage(byte[] msg)
        {
            return msg != null
                    && msg.Length == 1
                    && msg[0] == 'Q';
        }


        /// <summary>
        /// get printer's firmware version (fx 'ProgramVersion'); <see cref="VersionRequest"/>
        /// </summary>
        /// <returns>firmware version as string (format 'x.x.xx')</returns>
        public string GetPrinterVersion()
        {
            return GetPrinterVersion(VersionRequest.ProgramVersion);
        }

        /// <summary>
        /// get printer's version; <see cref="VersionRequest"/>
        /// </summary>
        /// <param name="request">kind of version</param>
        /// <returns>corresponding version</returns>
        public string GetPrinterVersion(VersionRequest request)
        {
            string sVersionString = string.Empty;

            byte[] bVersionCommand = new byte[2];
            bVersionCommand[0] = (byte)'S';
            bVersionCommand[1] = (byte)request;
            lock (Synchronizer)
            {
                // The reply echoes 'S' followed by ASCII text. An echo alone throws
                // MessageNotComplete.
                byte[] bVersionResponse = CommandDirect(bVersionCommand);

                if (bVersionResponse[0] != bVersionCommand[0])
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
                if (bVersionResponse.Length <= 1)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }
                sVersionString = Encoding.ASCII.GetString(bVersionResponse,
                                                           1,
                                                           bVersionResponse.Length - 1);
            }
            return sVersionString;
        }

        /// <summary>
        ///
        /// </summary>
        /// <returns></returns>
        public uint GetKeyDetectorId()
        {
            return _bll4Device.GetId();
        }

        private byte[] CommandDirect(byte[] command)
        {
            return CommandDirect(command, 2500);
        }

        private byte[] CommandDirect(byte[] command, int timeout)
        {
            byte[] response
                    = _msgComm.SendMessage(command, command.Length, timeout);

            CheckResponse(response);

            return response;
        }

        /// <summary>
        /// send OPOS or BLL5 command
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1719:ParameterNamesShouldNotMatchMemberNames", MessageId = "0#")]
        protected void Command(byte[] command)
        {
            Command(command, 2500);
        }

        /// <summary>
        /// send OPOS or BLL5 command
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1719:ParameterNamesShouldNotMatchMemberNames", MessageId = "0#")]
        protected void Command(byte[] command, int timeout)
        {
            // Callers take the Synchronizer lock; this method does not.
            byte[] response
                    = _msgComm.SendMessage(command, command.Length, timeout);

            CheckResponse(response);
       }

        /// <summary>
        /// Spy printer; it tries to read version info
        /// </summary>
        /// <returns>true if printer responds</returns>
        public override bool IsAlive()
        {
            bool ret = false;

            // Any exception, including one from a closed link, is reported as false.
            try
            {
                GetPrinterVersion();
                ret = true;
            }
            catch
            {
            }

            return ret;
        }

        /// <summary>
        /// change led state
        /// </summary>
        public void SetLed()
        {
            byte[] command = new byte[5];
            command[0] = 0x75;
            command[1] = 0x03; // Ledmanager
            command[2] = 0x0F; // bitmask: set all 4 Leds
            command[3] = 0x01; // current state
            command[4] = 0x01; // Flash frequency

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// read the desired value from the printers nonvolatile memory
        /// </summary>
        /// <param name="which">description of the value to be read</param>
        /// <returns>byte array containing the data of the value</returns>
        public byte[] GetSetupValue(int which)
        {
            byte[] ret = new byte[0];
            byte[] command = new byte[2];
            command[0] = (byte)'p';
            // The index is cast to byte, so only its low 8 bits go out: 257 reads entry 1.
            command[1] = (byte)which;

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(command, 1000);

                if (response[0] != command[0])
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }

                // The echoed 'p' is dropped. A reply of the echo alone yields an empty array.
                ret = new byte[response.Length - 1];
                Array.Copy(response, 1, ret, 0, response.Length - 1);
            }

            return ret;
        }

        /// <summary>
        /// check ticket state (is ticket inserted)
        /// </summary>
        /// <returns>true, if ticket is inserted</returns>
        public bool IsTicketInserted()
        {
            return GetTicketState() == TicketState.TicketInserted;
        }

        /// <summary>
        /// does printer support paper sensor layout compression?
        /// </summary>
        /// <returns>true if supported</returns>
        public bool IsCompressionSupported()
        {
            return true;
        }

        /// <summary>
        /// does the printer support reading of preheating status
        /// </summary>
        /// <returns>true if supported</returns>
        public bool IsPreheatStatusSupported()
        {
            return true;
        }

        /// <summary>
        /// does printer support erasing?
        /// </summary>
        /// <returns>true if supported</returns>
        public bool IsEraseSupported()
        {
            return true;
        }

        /// <summary>
        /// does printer support preheating?
        /// </summary>
        /// <returns>true if supported</returns>
        public bool IsPreheatingSupported()
        {
            return true;
        }

        /// <summary>
        /// query preheating state
        /// </summary>
        /// <returns>true if preheating enabled</returns>
        public bool IsPreheatingEnabled()
        {
            bool ret;

            lock (Synchronizer)
            {
                // Returns the flag cached by SetPreheating, not a device reading.
                ret = _preheatingEnabled;
            }

            return ret;
        }

        /// <summary>
        /// switch preheating feature
        /// </summary>
        /// <param name="enable">true if "on" state is wanted</param>
        public void SetPreheating(bool enable)
        {
            // check support
            if (!IsPreheatingSupported())
            {
                throw new NotSupportedException("preheating not supported");
            }

            byte[] command = new byte[2];
            command[0] = (byte)'a';
            command[1] = enable ? (byte)1 : (byte)0;

            lock (Synchronizer)
            {
                Command(command);

                // The flag changes only after the device accepted the command. On failure it keeps
                // its old value.
                _preheatingEnabled = enable;
            }
        }

        /// <summary>
        /// read preheat parameters for printer
        /// </summary>
        /// <returns>object containing parameters</returns>
        public PreheatOptions ReadPreheatOptions()
        {
            // check support
            if (!IsPreheatingSupported())
            {
                throw new NotSupportedException("preheating not supported");
            }

            PreheatOptions options = new PreheatOptions();

            byte[] request = new byte[1];
            request[0] = (byte)'y';

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(request);

                if (response[0] != request[0])
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
                if (response.Length < 5)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }

                // Reply is the echoed 'y', then preheat and hold temperatures as signed 16-bit
                // big-endian values. Bytes are swapped because BitConverter reads host order,
                // which is little-endian here. Example: 0x00 0x3C gives 60, 0xFF 0xF6 gives -10.
                byte[] temp = new byte[2];
                temp[0] = response[2];
                temp[1] = response[1];
                int preheatTemp = BitConverter.ToInt16(temp, 0);

                temp[0] = response[4];
                temp[1] = response[3];
                int hystereseTemp = BitConverter.ToInt16(temp, 0);

                options = new PreheatOptions(preheatTemp, hystereseTemp);
            }

            return options;
        }

        /// <summary>
        /// write preheat options
        /// </summary>
        /// <param name="options">proprietary object containing parameters</param>
        public void WritePreheatOptions(PreheatOptions options)
        {
            if (options == null)
            {
                throw new ArgumentNullException("options");
            }

            // check support
            if (!IsPreheatingSupported())
            {
                throw new NotSupportedException("preheating not supported");
            }

            byte[] command = new byte[5];
            command[0] = (byte)'x';
            // Sent big-endian, matching ReadPreheatOptions. The short cast truncates values
            // outside -32768..32767, so 70000 becomes 4464.
            byte[] data = BitConverter.GetBytes((short)options.PreheatTemp);
            command[1] = data[1];
            command[2] = data[0];
            data = BitConverter.GetBytes((short)options.HystereseTemp);
            command[3] = data[1];
            command[4] = data[0];

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// read current preheating state
        /// </summary>
        /// <returns>current state; true if thermo head is heated</returns>
        public PreheatState GetCurrentPreheatState()
        {

            if (!IsPreheatingSupported())
            {
                throw new NotSupportedException("preheating is not supported");
            }
            if (!IsPreheatStatusSupported())
            {
                throw new NotSupportedException("preheat status request is not supported");
            }

            PreheatState state = PreheatState.Preheating; // this is safe value

            // The 'c' reply is shared with GetCurrentPreheatTemp: echo, temperature in bytes 1 and
            // 2, state in byte 3.
            byte[] request = new byte[1];
            request[0] = (byte)'c';

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(request);

                if (response[0] != request[0])
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
                if (response.Length < 4)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }

                // Byte 3 equal to 1 means Ready; any other value keeps Preheating.
                if (response[3] == 1)
                {
                    state = PreheatState.Ready;
                }
            }

            return state;
        }

        /// <summary>
        /// read current preheating temperature
        /// </summary>
        /// <returns>temperature in C°</returns>
        public int GetCurrentPreheatTemp()
        {
            int preheatTemp = 0;

            byte[] request = new byte[1];
            request[0] = (byte)'c';

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(request);

                if (response[0] != request[0])
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
                if (response.Length < 3)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }

                // Bytes 1 and 2 form a signed big-endian 16-bit value, so 0x00 0x50 gives 80.
                preheatTemp = BitConverter.ToInt16(
                                          new byte[] { response[2], response[1] }, 0);
            }

            return preheatTemp;
        }

        /// <summary>
        /// wait for the defined timeout until the temperature rises to PreheatTemp
        /// </summary>
        /// <param name="timeout">timeout in ms</param>
        public void WaitUntilTemperatureStabilized(int timeout)
        {
            // Returns at once when the cached flag says warm-up is off, without asking the device.
            if (!IsPreheatingEnabled())
            {
                return;
            }

            // get setpoint
            float preheatTemperature = ReadPreheatOptions().PreheatTemp;

            // At least one reading is taken even with a timeout of 0. When the timeout expires the
            // method returns without an exception.
            DateTime start = DateTime.Now;

            do
            {
                float currentTemperature = GetCurrentPreheatTemp();
                // The wait ends as soon as the reading is at or below the setpoint. While it stays
                // above, the head is polled every 250 ms.
                if (currentTemperature <= preheatTemperature)
                {
                    break;
                }

                // wait
                System.Threading.Thread.Sleep(250);
            }
            while (!TorvoZo.Common.Time.TimeHelper.IsTimeExpired(start, timeout));
        }

        /// <summary>
        /// query ticket sensor state
        /// </summary>
        /// <returns>raw ticket sensor state</returns>
        public byte GetTicketStateRaw()
        {
            byte state = 0;

            byte[] request = new byte[1];
            request[0] = (byte)'T';

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(request);

                if (response[0] != request[0])
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
                if (response.Length < 2)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }

                state = response[1];
            }

            return state;
        }

        /// <summary>
        /// query ticket sensor state
        /// </summary>
        /// <returns>current state; true if ticket is inserted</returns>
        public TicketState GetTicketState()
        {
            TicketState state = TicketState.NoTicket;

            byte[] request = new byte[1];
            request[0] = (byte)'T';

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(request);

                if (response[0] != request[0])
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
                if (response.Length < 2)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }

                // Only bit 0 of the sensor byte decides. GetTicketStateRaw returns the full byte.
                if (DeviceHelper.TestBit(response[1], 0))
                {
                    state = TicketState.TicketInserted;
                }
            }

            return state;
        }

        /// <summary>
        /// read print intensity for the thermo head in percent
        /// with range 0..127
        /// </summary>
        /// <returns>print intensity in percent; range 0..127</returns>
        public int GetPrintIntensity()
        {
            int printIntensity = 100;

            byte[] request = new byte[2];
            request[0] = (byte)'+';
            request[1] = (byte)'l';

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(request);
                if (response.Length < 3)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }
                // Reading uses lower-case 'l', writing upper-case 'L', and the reply must echo
                // both bytes. The raw byte is returned without checking it against 0..127.
                if (response[0] != '+' || response[1] != 'l')
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }

                printIntensity = response[2];
            }
            return printIntensity;
        }

        /// <summary>
        /// set print intensity for the thermo head in percent
        /// with range 0..127
        /// </summary>
        /// <param name="printIntensity">print intensity in percent; range 0..127</param>
        public void SetPrintIntensity(int printIntensity)
        {
            byte[] command = new byte[3];
            command[0] = (byte)'+';
            command[1] = (byte)'L';
            // The byte cast keeps only the low 8 bits: 300 becomes 44 and -1 becomes 255.
            command[2] = (byte)printIntensity;

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// read erase intensity for the thermo head in percent
        /// with range 0..127
        /// </summary>
        /// <returns>erase intensity in percent; range 0..127</returns>
        public int GetEraseIntensity()
        {
            int printIntensity = 100;

            byte[] request = new byte[2];
            request[0] = (byte)'+';
            request[1] = (byte)'d';

            lock (Synchronizer)
            {
                byte[] response = CommandDirect(request);
                if (response.Length < 3)
                {
                    throw new DeviceException(DeviceErrorCode.MessageNotComplete);
                }
                // Same scheme as print intensity: lower-case 'd' reads, upper-case 'D' writes.
                if (response[0] != '+' || response[1] != 'd')
                {
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }

                printIntensity = response[2];
            }
            return printIntensity;
        }

        /// <summary>
        /// set erase intensity for the thermo head in percent
        /// with range 0..127
        /// </summary>
        /// <param name="eraseIntensity">erase intensity in percent; range 0..127</param>
        public void SetEraseIntensity(int eraseIntensity)
        {
            byte[] command = new byte[3];
            command[0] = (byte)'+';
            command[1] = (byte)'D';
            // Same truncation to 8 bits as SetPrintIntensity.
            command[2] = (byte)eraseIntensity;

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// get list of layout pixel bits for the bitmap given
        /// </summary>
        /// <param name="bitmap"></param>
        /// <returns></returns>
        public static BitArray GetLayoutBits(Bitmap bitmap)
        {
            // Converts the bitmap to one bit per pixel, row by row from the top and left to right
            // in each row, so bit index = line * width + column. Example: pixel x 5, y 2 in a
            // 384-wide image is bit 773.
            int width = bitmap.Width;
            int height = bitmap.Height;
            BitArray layout = new BitArray(width * height);

            BitmapData data = null;
            try
            {
                // Locking as Format24bppRgb gives 3 bytes per pixel in blue, green, red order
                // whatever the source format, so the loop reads each pixel's blue byte.
                data = bitmap.LockBits(
                     new Rectangle(0, 0, bitmap.Width, bitmap.Height),
                     ImageLockMode.ReadOnly,
                     System.Drawing.Imaging.PixelFormat.Format24bppRgb);

                int stride = data.Stride;
                // Stride includes row padding up to a multiple of 4 bytes, so the pixel step is
                // taken from the locked format: 3 bytes for Format24bppRgb.
                int bytesPerPixel = Image.GetPixelFormatSize(data.PixelFormat) / 8;
                IntPtr scan0 = data.Scan0;

                unsafe
                {
                    byte* pLine = (byte*)scan0.ToPointer();

                    for (int line = 0; line < height; line++)
                    {
                        for (int i = 0; i < width; i++)
                        {
                            // A pixel is set only when its blue byte is 0. Any colour without
                            // blue, such as pure red, is set too, and green and red are never
                            // examined.
                            layout.Add((*(pLine + i * bytesPerPixel)) == 0x00);
                        }

                        // Advancing by stride rather than by width * bytesPerPixel skips the row
                        // padding.
                        pLine += stride;
                    }
                }
            }
            finally
            {
                // UnlockBits runs even when reading fails. data stays null when LockBits itself
                // threw.
                if (data != null)
                {
                    bitmap.UnlockBits(data);
                }
            }

            return layout;
        }

        /// <summary>
        /// set timeout for print operation in ms
        /// after the timeout an erase is executed
        /// </summary>
        /// <param name="timeout">timeout in ms</param>
        public void SetPrintTimeout(int timeout)
        {
            byte[] command = new byte[5];
            command[0] = (byte)'t';
            // Sent as a 32-bit big-endian value: 5000 gives 0x00 0x00 0x13 0x88.
            byte[] data = BitConverter.GetBytes(timeout);
            command[1] = data[3];
            command[2] = data[2];
            command[3] = data[1];
            command[4] = data[0];

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// eject ticket
        /// </summary>
        public void EjectTicket()
        {
            // create '@O' command
            byte[] command = new byte[2];
            command[0] = (byte)'@';
            command[1] = (byte)'O';

            lock (Synchronizer)
            {
                Command(command);

                // The 1500 ms pause is held under the lock, so every other command on this device
                // waits at least that long.
                System.Threading.Thread.Sleep(1500);
            }
        }

        /// <summary>
        /// clear print buffer
        /// </summary>
        public void ClearBWBuffer()
        {
            // create '@F' command
            byte[] command = new byte[2];
            command[0] = (byte)'@';
            command[1] = (byte)'F';

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        internal void PrintBWBufferImpl()
        {
            // create '@I' command
            byte[] command = new byte[2];
            command[0] = (byte)'@';
            command[1] = (byte)'I';

            lock (Synchronizer)
            {
                // Printing gets a 30000 timeout instead of the 2500 default.
                Command(command, 30000);
            }
        }

        /// <summary>
        /// print buffer
        /// </summary>
        public void PrintBWBuffer()
        {
            // save preheat state
            bool enablePreheating = IsPreheatingEnabled();
            // The warm-up flag read before printing is restored in finally, because the handling
            // below may switch warm-up off to get the ticket out.
            try
            {
                bool bPrintItAgain = false;
                do
                {
                    try
                    {
                        // reset
                        bPrintItAgain = false;
                        // do printing
                        PrintBWBufferImpl();
                    }
                    catch (OposDeviceException exception)
                    {
                        // Only the warming-up error is handled. Every other device error leaves at
                        // once through the rethrow.
                        if (exception.OposErrorCode
                                == OposErrorCode.ThermoHeadWarmingUp)
                        {
                            DeviceException exceptionForPreheat
                                = HandlePreheatError2(
                                    new DeviceException(
                                            DeviceErrorCode.DeviceWarmingUp,
                                            exception),
                                    ref bPrintItAgain,
                                    MessageBoxButtons.RetryCancel);

                            if (exceptionForPreheat != null)
                            {
                                // got exception in return value, throw it!
                                throw exceptionForPreheat;
                            }

                            if (bPrintItAgain == true)
                            {
                                if (_printBufferCache != null)
                                {
                                    // Before the retry, the device buffer is reloaded from the
                                    // cached copy of the last image sent. With no cache, '@I' is
                                    // simply sent again.
                                    BitArray layout = GetLayoutBits(_printBufferCache);

                                    byte[] layoutAsArray = layout.Data;

                                    int height = _printBufferCache.Height;
                                    int width = _printBufferCache.Width;

                                    SetLogo(new Point(0,0),
                                            new Size(width, height),
                                            layoutAsArray);
                                }
                                // still warming up, disable it so "PrintBWBufferImpl" shouldn't end up here again!
                                EnablePrinterWarmUp(false);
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
                while (bPrintItAgain);
            }
            finally
            {
                // reset to previous setting
                EnablePrinterWarmUp(enablePreheating);
            }
        }

        /// <summary>
        /// erase ticket
        /// </summary>
        public void EraseTicket()
        {
            // save preheat state
            bool enablePreheating = IsPreheatingEnabled();
            try
            {
                // !!! ATTANTION: 'ERASING' can't be cancelled ('WarmUping' can be cancelled)
                // that's why there is the endless loop until preheating is done
                bool bEraseItAgain = false;
                do
                {
                    try
                    {
                        // reset
                        bEraseItAgain = false;
                        // do erasing
                        EraseTicketImpl();
                    }
                    catch (OposDeviceException exception)
                    {
                        if (exception.OposErrorCode == OposErrorCode.ThermoHeadWarmingUp)
                        {
                            // Unlike printing, nothing is reloaded before the retry; '@f' is sent
                            // again as is. The original flag is restored in finally as for
                            // printing.
                            DeviceException exceptionForPreheat
                                = HandlePreheatError2(
                                    new DeviceException(
                                            DeviceErrorCode.DeviceWarmingUp,
                                            exception),
                                    ref bEraseItAgain,
                                    MessageBoxButtons.OK);

                            if (exceptionForPreheat != null)
                            {
                                // got exception in return value, throw it!
                                throw exceptionForPreheat;
                            }

                            if (bEraseItAgain == false)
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
                while (bEraseItAgain == true);
            }
            finally
            {
                // reset to previous setting
                EnablePrinterWarmUp(enablePreheating);
            }
        }

        internal void EraseTicketImpl()
        {
            // check support
            if (!IsEraseSupported())
            {
                throw new NotSupportedException("Erasing of ticket is not supported");
            }

            // create '@f' command
            byte[] command = new byte[2];
            command[0] = (byte)'@';
            command[1] = (byte)'f';

            lock (Synchronizer)
            {
                // Lower-case '@f' erases, while upper-case '@F' clears the buffer. Erasing gets a
                // 10000 timeout.
                Command(command, 10000);
            }
        }

        /// <summary>
        /// set logo in device's memory
        /// </summary>
        /// <param name="position">position of logo</param>
        /// <param name="size">size of logo</param>
        /// <param name="logo">logo data</param>
        public void SetLogo(Point position, Size size, byte[] logo)
        {
            // The logo's bottom edge is passed, so a 380-high logo at Y 0 goes out with y 380.
            // This overload always asks for compression.
            DrawLogo(position.X,
                     position.Y + size.Height,
                     size.Width,
                     size.Height,
                     logo,
                     true);
        }

        /// <summary>
        /// set logo in device's memory
        /// </summary>
        /// <param name="position">position of logo</param>
        /// <param name="size">size of logo</param>
        /// <param name="logo">logo data</param>
        /// <param name="compression">true if compression should be used</param>
        public void SetLogo(Point position,
                            Size size,
                            byte[] logo,
                            bool compression)
        {
            // Same bottom-edge conversion as the overload above.
            DrawLogo(position.X,
                     position.Y + size.Height,
                     size.Width,
                     size.Height,
                     logo,
                     compression);
        }

        private void SetBWBufferCache(Bitmap imprint)
        {
            // clear old buffer
            ClearBWBufferCache();

            // A clone is kept so the caller may dispose or change its bitmap. The previous copy is
            // disposed first, and null just clears it.
            if (imprint != null)
            {
                // get a copy from parameter
                _printBufferCache = (Bitmap)imprint.Clone();
            }
        }

        private void ClearBWBufferCache()
        {
            if (_printBufferCache != null)
            {
                _printBufferCache.Dispose();
                _printBufferCache = null;
            }
        }

        /// <summary>
        /// send print data
        /// </summary>
        /// <param name="imprint">imprint image</param>
        public void SendPrintData(Bitmap imprint)
        {
            if (imprint == null)
            {
                throw new ArgumentNullException("imprint", "bitmap must not be null");
            }

            if (imprint.Width > _printableArea.Width)
            {
                throw new ArgumentException("bitmap width exceeds printable area!");
            }

            if (imprint.Height > _printableArea.Height)
            {
                throw new ArgumentException("bitmap height exceeds printable area!");
            }

            try
            {
                // The device buffer is cleared before drawing; UpdateBWBuffer skips this step.
                ClearBWBuffer();

                // translate to layout bits ...
                BitArray layout = GetLayoutBits(imprint);

                byte[] layoutAsArray = layout.Data;

                int height = imprint.Height;
                int width = imprint.Width;

                SetLogo(new Point(0, 0),
                        new Size(width, height), 
                        layoutAsArray,
                        true);

                // The local copy is replaced only after the device accepted the image. On any
                // failure it is dropped, so a print retry never reloads an image that failed to
                // load.
                SetBWBufferCache(imprint);
            }
            catch
            {
                ClearBWBufferCache();
                
                throw;
            }
        }


        /// <summary>
        /// update print buffer with current print data
        /// </summary>
        /// <param name="imprint">imprint image</param>
        public void UpdateBWBuffer(Bitmap imprint)
        {
            if (imprint == null)
            {
                throw new ArgumentNullException("imprint", "bitmap must not be null");
            }

            if (imprint.Width > _printableArea.Width)
            {
                throw new ArgumentException("bitmap width exceeds printable area!");
            }

            if (imprint.Height > _printableArea.Height)
            {
                throw new ArgumentException("bitmap height exceeds printable area!");
            }

            try
            {
                // translate to layout bits ...
                BitArray layout = GetLayoutBits(imprint);

                byte[] layoutAsArray = layout.Data;

                int height = imprint.Height;
                int width = imprint.Width;

                SetLogo(new Point(0, 0),
                        new Size(width, height),
                        layoutAsArray);

                SetBWBufferCache(imprint);
            }
            catch
            {
                ClearBWBufferCache();

                throw;
            }
        }

        /// <summary>
        ///
        /// </summary>
        /// <param name="enable"></param>
        public void EnablePrinterWarmUp(bool enable)
        {
            lock (Synchronizer)
            {
                // The device is contacted only when the requested value differs from the cached
                // flag.
                if (_preheatingEnabled != enable)
                {
                    SetPreheating(enable);
                }
            }
        }

        /// <summary>
        ///
        /// </summary>
        /// <returns></returns>
        public int GetPreheatState()
        {
            // preheating is off
            int iPreheatState = 1000;

            // check if preheating is on
            if (IsPreheatingEnabled())
            {
                // check preheating State
                PreheatState currentPreheatState = GetCurrentPreheatState();

                // Result is 0..1000. It is 0 when warm-up is off and 1000 when the head reports
                // Ready. It is also 1000 while preheating if the reading is not above the
                // setpoint.
                if (currentPreheatState == PreheatState.Preheating)
                {
                    // get current preheat temperature
                    float currentPreheatTemp = GetCurrentPreheatTemp();

                    // read preheat parameters for printer
                    PreheatOptions options = ReadPreheatOptions();
                    float preheatTemp = options.PreheatTemp;

                    // Progress falls linearly with how far the reading is above the setpoint.
                    // Setpoint 60 and reading 75 give 1000 - (15 / 60 * 1000) = 750. A reading of
                    // 120 or more gives 0 or less, which is clamped below.
                    if (currentPreheatTemp > preheatTemp)
                    {
                        // calculate warm up progress from the temperature offset
                        iPreheatState = 1000 - (int)(((currentPreheatTemp - preheatTemp)/ preheatTemp) * 1000.0);
                    }
                }
            }
            else
            {
                // Warm-up switched off reports 0, the same value as no progress.
                iPreheatState = 0;
            }

            // limit value to range 0..1000
            if (iPreheatState > 1000)
            {
                iPreheatState = 1000;
            }
            if (iPreheatState < 0)
            {
                iPreheatState = 0;
            }

            return iPreheatState;
        }

        /// <summary>
        ///
        /// </summary>
        /// <param name="data"></param>
        public void LoadBootData(byte[] data)
        {
            // The caller's array is changed in place: its last byte receives the checksum. An
            // empty array throws IndexOutOfRangeException when that byte is written.
            if (data == null)
                throw new ArgumentNullException("data");

            // calculate checksum
            byte checksum = 0;
            // The sum wraps modulo 256 and runs from index 2 to the end. It includes the last
            // byte, which is overwritten next, so that byte's incoming value counts too. Example:
            // bytes from index 2 on summing to 0x1F5 give 0xF5, stored as its complement 0x0A.
            for (int i = 2; i < data.Length; i++)
            {
                checksum += data[i];
            }

            // write it to message
            data[data.Length - 1] = (byte)~checksum;

            // communicate load-command directly via port
            _msgComm.WriteCommunication(data, data.Length, 3000);

            // Write and read go straight to the port, bypassing SendMessage and CheckResponse.
            // Success is a reply whose first byte is 0x06 within the 1500 timeout.
            byte[] response = _msgComm.ReadCommunication(1500);
            if (response.Length == 0)
            {
                throw new DeviceException(DeviceErrorCode.MessageNoResponse);
            }
            if (response.Length < 1)
            {
                throw new DeviceException(DeviceErrorCode.MessageNotComplete);
            }
            if (response[0] != 0x06) // ACK
            {
                throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
            }
        }

        /// <summary>
        /// Loops over a retry dialog. It returns null with bRestart true when the caller should try
        /// again. It returns the exception with bRestart false on None or Abort.
        /// </summary>
        private DeviceException HandlePreheatError2(DeviceException exception,
                                                    ref bool bRestart,
                                                    MessageBoxButtons buttons)
        {
            Trace.Write("Opos.HandlePreheatError2 entered", TraceLevel.Info, "Opos", "CDL");

            do
            {
                // show dialog with "Cancel" and "Retry"!

                IAsyncResult asyncResult = AsyncBeginRetryOnError(exception,
                                                                  "warming up",
                                                                  buttons);

                // With a null async result there is nothing to wait for. The exception goes back
                // to the caller with bRestart untouched.
                if (asyncResult == null)
                {
                    // do not handle it, pass it!
                    return exception;
                }

                // While the dialog is open, warm-up progress is polled once per second and sent as
                // a notification.
                while (!asyncResult.IsCompleted)
                {
                    Trace.Write(
                            "Opos.HandlePreheatError2: waiting for async result completing!",
                            TraceLevel.Info, "Opos", "CDL");

                    // ask printer for status
                    int preheatState = GetPreheatState();
                    // Progress 0..1000 becomes 0..100 by integer division, so 755 is sent as 75.
                    OnNotifySent(new PreheatNotifyEventArgs(this, preheatState/10));

                    Thread.Sleep(1000);
                }

                Trace.Write("Opos.HandlePreheatError: async result completed!", TraceLevel.Info, "Opos", "CDL");

                // check result
                DialogResult result = AsyncEndRetryOnError(asyncResult);

                // check result
                switch (result)
                {
                    case DialogResult.Cancel:
                    case DialogResult.Ignore:
                        // user says "Cancel"!
                        Trace.Write(
                            "Opos.HandlePreheatError: result 'Cancel wait for heating up' received",
                            TraceLevel.Info, "Opos", "CDL");

                        // Both branches end in a restart. Warm-up is switched off first only when
                        // progress is still below 1000.
                        if (GetPreheatState() < 1000)
                        {
                            // cancel heating up
                            EnablePrinterWarmUp(false);
                            // cause everything is set, restart!
                            bRestart = true;
                            // swallow exception
                            exception = null;
                        }
                        else
                        {
                            // repeat printing!
                            bRestart = true;
                            // swallow exception
                            exception = null;
                        }
                        break;

                    case DialogResult.Retry:
                        // user says "Retry"!
                        Trace.Write(
                            "Opos.HandlePreheatError: result 'Retry waiting for heating up' received",
                            TraceLevel.Info, "Opos", "CDL");

                        // Retry restarts only once progress reports 1000; otherwise the dialog is
                        // shown again.
                        if (GetPreheatState() >= 1000)
                        {
                            // repeat printing
                            bRestart = true;
                            // swallow exception
                            exception = null;

                            Trace.Write(
                                "Opos.HandlePreheatError: warm up finished completely!",
                                TraceLevel.Info, "Opos", "CDL");
                        }
                        break;

                    // None and Abort hand the exception back without a restart, and the caller
                    // throws it.
                    case DialogResult.None:
                    case DialogResult.Abort:
                        // user aborts!
                        Trace.Write(
                            "Opos.HandlePreheatError: result 'None' received",
                            TraceLevel.Info, "Opos", "CDL");
                        
                        // give exception a back ...
                        bRestart = false;
                        return exception;

                    // Any other dialog result shows the dialog again.
                    default:
                        // unsupported results: ask again
                        Trace.Write(
                            "Opos.HandlePreheatError: unknown result received",
                            TraceLevel.Info, "Opos", "CDL");
                        break;
                }
            }
            while (!bRestart);

            Trace.Write("Opos.HandlePreheatError: redo printing!", TraceLevel.Info, "Opos", "CDL");

            Trace.Write("Opos.HandlePreheatError finished", TraceLevel.Info, "Opos", "CDL");

            return exception;
        }

        /// <summary>
        /// draw pixel at given position
        /// </summary>
        /// <param name="xPos">horizontal pixel position</param>
        /// <param name="yPos">vertical pixel position</param>
        public void DrawPixel(int xPos, int yPos)
        {
            byte[] command = new byte[7];
            command[0] = (byte) '@';
            command[1] = (byte) 'P';
            // Coordinates go out as signed 16-bit big-endian: 300 becomes 0x01 0x2C.
            byte[] value = BitConverter.GetBytes((short)xPos);
            command[2] = value[1];
            command[3] = value[0];
            value = BitConverter.GetBytes((short)yPos);
            command[4] = value[1];
            command[5] = value[0];
            command[6] = 0x01; 

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// Draw barcode
        /// </summary>
        /// <param name="oposBarcodeBlock"></param>
        public void DrawBarcode(OposBarcodeBlock oposBarcodeBlock)
        {
            // BlockData is read as ASCII, and PrintDirection is passed on as the rotation byte.
            DrawBarcode(oposBarcodeBlock.PositionX,
                        oposBarcodeBlock.PositionY,
                        oposBarcodeBlock.Height,
                        (int)(oposBarcodeBlock.PrintDirection),
                        Encoding.ASCII.GetString(oposBarcodeBlock.BlockData));
        }

        /// <summary>
        /// draw barcode at given position
        /// </summary>
        /// <param name="xPos">horizontal position of barcode</param>
        /// <param name="yPos">vertical position of barcode</param>
        /// <param name="height">height of barcode</param>
        /// <param name="rotation">rotation of barcode (number between 0 and 3,
        ///                        representing the rotation clockwise in 90° steps.
        ///                        Where o = no rotation,
        ///                              1 = +90° rotation,
        ///                              2 = +180° rotation,
        ///                              3 = +270° rotation)</param>
        /// <param name="barcode">barcode string to be drawn</param>
        public void DrawBarcode(int xPos,
                                int yPos,
                                int height,
                                int rotation,
                                string barcode)
        {
            if (barcode == null)
            {
                throw new ArgumentNullException("barcode");
            }

            // Rotation is cast to byte; BarcodeDirection supplies 1 or 3.
            byte bRotation = (byte)rotation;

            // Encoding.ASCII gives one byte per character and turns non-ASCII characters into '?',
            // so barcode.Length bytes fit. Layout is a 14-byte header, the text, then CR.
            byte[] command = new byte[14 + barcode.Length + 1];
            command[0] = (byte)'@';
            command[1] = (byte)'B';
            // Position and height are signed 16-bit big-endian, truncated by the short cast.
            byte[] value = BitConverter.GetBytes((short)xPos);
            command[2] = value[1];
            command[3] = value[0];
            value = BitConverter.GetBytes((short)yPos);
            command[4] = value[1];
            command[5] = value[0];
            command[6] = bRotation;
            command[7] = 1;
            command[8] = 0;
            command[9] = 2; // set barcode mode to '2'
            value = BitConverter.GetBytes((short)height);
            command[10] = value[1];
            command[11] = value[0];
            command[12] = 0;
            command[13] = (byte)1;

            // copy barcode string
            byte[] bBarcode = Encoding.ASCII.GetBytes(barcode);
            for (int i = 0; i < bBarcode.Length; i++)
            {
                command[14 + i] = bBarcode[i];
            }

            command[14 + bBarcode.Length] = 0x0D; // CR termination

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// draw logo at given position
        /// </summary>
        /// <param name="xPos">horizontal position of logo</param>
        /// <param name="yPos">vertical position of logo</param>
        /// <param name="width">width of logo</param>
        /// <param name="height">height of logo</param>
        /// <param name="logo">logo data</param>
        /// <param name="compression">true if compression should be used</param>
        public void DrawLogo(int xPos,
                             int yPos,
                             int width,
                             int height,
                             byte[] logo,
                             bool compression)
        {
            // Only the right edge is checked against the width of 384. yPos is the bottom edge
            // because SetLogo passes Y + Height, so it may equal the full height of 380.
            int xPosToBe = xPos + width;
            if (xPosToBe > _printableArea.Width)
            {
                throw new ArgumentException(
                        "bitmap position and width exceeds printable area!");
            }

            int yPosToBe = yPos;
            if (yPosToBe > _printableArea.Height)
            {
                throw new ArgumentException(
                        "bitmap position and height exceeds printable area!");
            }

            // The data must hold at least one bit per pixel. Example: 384 x 380 pixels need 145920
            // bits, so at least 18240 bytes. A null logo throws NullReferenceException here.
            if (logo.Length * 8 < width * height)
            {
                throw new ArgumentException("data not long enough", "logo");
            }

            Trace.Write("Opos.DrawLogo() entered", TraceLevel.Info, "Opos", "CDL");

            DateTime startTime = DateTime.Now;

            byte bCompressionMode = 0;
            byte[] logoData = null;
            if (compression)
            {
                // try to compress
                byte[] compressedLogoData = OposDataCompression.CompressLogo(logo);
                // Compressed data is used only when strictly shorter than the raw bits. Mode 1 is
                // then sent and no checksum byte is appended here.
                if (compressedLogoData.Length < logo.Length)
                {
                    // compression seems to make sense
                    logoData = compressedLogoData;
                    bCompressionMode = 1;
                }
                else
                {
                    // don't beat about the bush and append checksum while indicate '0'
                    logoData = new byte[logo.Length + 1];
                    // The uncompressed payload is the raw bits plus one trailing checksum byte
                    // over them, sent with mode 0. The same layout is built when compression is
                    // off.
                    Array.Copy(logo, logoData, logo.Length);
                    byte bChecksum = DeviceHelper.CalculateChecksum(logo, 0, logo.Length);
                    logoData[logoData.Length - 1] = bChecksum;
                }
            }
            else
            {
                // don't beat about the bush and append checksum while indicate '0'
                logoData = new byte[logo.Length + 1];
                Array.Copy(logo, logoData, logo.Length);
                byte bChecksum = DeviceHelper.CalculateChecksum(logo, 0, logo.Length);
                logoData[logoData.Length - 1] = bChecksum;
            }

            // Header is '@G', mode, then x, y, width and height as signed 16-bit big-endian
            // values. The short cast truncates anything outside -32768..32767.
            byte[] command = new byte[11];
            command[0] = (byte)'@';
            command[1] = (byte)'G';
            command[2] = bCompressionMode;
            byte[] value = BitConverter.GetBytes((short)xPos);
            command[3] = value[1];
            command[4] = value[0];
            value = BitConverter.GetBytes((short)yPos);
            command[5] = value[1];
            command[6] = value[0];
            value = BitConverter.GetBytes((short)width);
            command[7] = value[1];
            command[8] = value[0];
            value = BitConverter.GetBytes((short)height);
            command[9] = value[1];
            command[10] = value[0];

            // The whole exchange runs under one lock, so no other command can slip in between
            // header and payload or between the two replies.
            lock (Synchronizer)
            {
                // send command header
                Command(command);

                // wait 10 msec before sending logoData
                Thread.Sleep(10);

                // send logoData
                _msgComm.WriteCommunication(logoData, // message
                                            logoData.Length, // bytes to send
                                            10000); // transfer timeout

                // give MsgComm a chance to send all commands properly
                System.Threading.Thread.Sleep(100);

                // The header was already answered inside Command. This read expects either a
                // single 'Q' acknowledge for the payload or an 'F' message. An 'F' carrying
                // NoError or PrintingNoError passes CheckResponse, and then no second message is
                // read.
                byte[] response1 = _msgComm.ReadMessage(3500);

                if (IsAckMessage(response1))
                {
                    // give MsgComm a chance to send all commands properly
                    // needed for 805 (flash lock),
                    // because it generates ACK before running the bit expansion
                    System.Threading.Thread.Sleep(200);

                    // read second response, caused by crc calculation over full logo
                    byte[] response2 = _msgComm.ReadMessage(3500);

                    // possible error response delivered within this messge
                    CheckResponse(response2);
                }
                else if (IsErrorMessage(response1))
                {
                    // possible error response delivered within this messge
                    CheckResponse(response1);
                }
                else
                {
                    // ACK or error response message expected!
                    throw new DeviceException(DeviceErrorCode.MessageUnexpectedResponse);
                }
            }

            // Elapsed time includes the fixed pauses: 10 + 100 + 200 = 310 ms on the acknowledge
            // path, 110 ms otherwise.
            TimeSpan elapsedTimeSpan = DateTime.Now - startTime;

            Trace.Write("Opos.DrawLogo() finished - elapsed time is " +
                         elapsedTimeSpan.TotalMilliseconds,
                         TraceLevel.Info, "Opos", "CDL");
        }

        /// <summary>
        /// draw frame at given position
        /// </summary>
        /// <param name="xPos">horizontal position of frame</param>
        /// <param name="yPos">vertical position of frame</param>
        /// <param name="width">width of frame</param>
        /// <param name="height">height of frame</param>
        /// <param name="thickness">thickness of frame</param>
        public void DrawFrame(int xPos,
                               int yPos,
                               int width,
                               int height,
                               int thickness)
        {
            byte[] command = new byte[13];
            command[0] = (byte)'@';
            command[1] = (byte)'D';
            // Position, size and thickness are signed 16-bit big-endian, truncated by the short
            // cast.
            byte[] value = BitConverter.GetBytes((short)xPos);
            command[2] = value[1];
            command[3] = value[0];
            value = BitConverter.GetBytes((short)yPos);
            command[4] = value[1];
            command[5] = value[0];
            value = BitConverter.GetBytes((short)width);
            command[6] = value[1];
            command[7] = value[0];
            value = BitConverter.GetBytes((short)height);
            command[8] = value[1];
            command[9] = value[0];
            value = BitConverter.GetBytes((short)thickness);
            command[10] = value[1];
            command[11] = value[0];
            command[12] = 0x01; 

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// draw line from one position to another position
        /// </summary>
        /// <param name="xPosFrom">horizontal position of start</param>
        /// <param name="yPosFrom">vertical position of start</param>
        /// <param name="xPosTo">horizontal end position</param>
        /// <param name="yPosTo">vertical end position</param>
        public void DrawLine(int xPosFrom, int yPosFrom, int xPosTo, int yPosTo)
        {
            byte[] command = new byte[11];
            command[0] = (byte)'@';
            command[1] = (byte)'L';
            // Both end points are signed 16-bit big-endian, truncated by the short cast.
            byte[] value = BitConverter.GetBytes((short)xPosFrom);
            command[2] = value[1];
            command[3] = value[0];
            value = BitConverter.GetBytes((short)yPosFrom);
            command[4] = value[1];
            command[5] = value[0];
            value = BitConverter.GetBytes((short)xPosTo);
            command[6] = value[1];
            command[7] = value[0];
            value = BitConverter.GetBytes((short)yPosTo);
            command[8] = value[1];
            command[9] = value[0];
            command[10] = 0x01; 

            lock (Synchronizer)
            {
                Command(command);
            }
        }

        /// <summary>
        /// draw circle with given radius at given position
        /// </summary>
        /// <param name="xPosCenter">horizontal center position of circle</param>
        /// <param name="yPosCenter">vertical center position of circle</param>
        /// <param name="radius">radius of circle</param>
        public void DrawCircle(int xPosCenter, int yPosCenter, int radius)
        {
            byte[] command = new byte[9];
            command[0] = (byte)'@';
            command[1] = (byte)'C';
            // Centre and radius are signed 16-bit big-endian, truncated by the short cast.
            byte[] value = BitConverter.GetBytes((short)xPosCenter);
            command[2] = value[1];
            command[3] = value[0];
            value = BitConverter.GetBytes((short)yPosCenter);
            command[4] = value[1];
            command[5] = value[0];
            value = BitConverter.GetBytes((short)radius);
            command[6] = value[1];
            command[7] = value[0];
            command[8] = 0x01; 

            lock (Synchronizer)
            {
                Command(command);
            }
        }
        #endregion

        #region must implemented 
        /// <summary>
        /// get printer type name
        /// </summary>
        /// <returns></returns>
        public abstract string GetPrinterTypeName();

        /// <summary>
        ///
        /// </summary>
        /// <param name="exit"></param>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1716:IdentifiersShouldNotMatchKeywords", MessageId = "Exit")]
        public abstract void SubdeviceBoot(bool exit);

        /// <summary>
        ///
        /// </summary>
        /// <param name="data"></param>
        public abstract void SubdeviceDownload(byte[] data);

        /// <summary>
        ///
        /// </summary>
        /// <returns></returns>
        protected abstract string GetBLLVersion();

        /// <summary>
        ///
        /// </summary>
        protected abstract void CheckOposDeviceType();

        /// <summary>
        /// reset connection and hold device in boot state; thus
        /// it waits for new firmware to be downloaded.
        /// FW update works only in this mode. Device is 
        /// booting from application otherwise.
        /// </summary>
        public abstract void EnterBoot();
        #endregion
    }
}
