/*
 * Declares the value types used by the device interfaces: light color and mode, power state,
 * ticket positions and handling options, test patterns, serial-number input errors, verification
 * and read options, and two sets of device error codes. The [Flags] enums hold mostly single bits
 * meant to be combined with |, each has a zero member meaning no flag, and some add an All mask.
 * The plain enums number their members from 0 in order, so the first member is what an unset field
 * holds, except the two error-code enums, which start at 0x80.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace TorvoZo.Devices
{
    [Serializable]
    public enum LightColor
    {
        /// <summary>
        /// Zero, so a LightColor field that is never set reads as None.
        /// </summary>
        None,
        Red,
        Green,
        Yellow
    }

    [Serializable]
    public enum LightMode
    {
        /// <summary>
        /// Zero, so the default mode is Off.
        /// </summary>
        Off,
        Continous,
        Blink,
        BlinkAlternate,
        BlinkSynchronous
    }

    /// <summary>
    /// Unknown is 0, so an unset PowerState reads as Unknown rather than Off.
    /// </summary>
    public enum PowerState
    {
        /// <summary>
        /// Permitted for Readonly-Status inmplementation.
        /// </summary>
        Unknown,
        /// <summary>
        /// Power is on and data exchange is possible
        /// </summary>
        Online,
        /// <summary>
        /// Power is on but no data exchange is possible
        /// </summary>
        Offline,
        /// <summary>
        /// Power is off
        /// </summary>
        Off,
        /// <summary>
        /// Permitted for Readonly-Status inmplementation.
        /// </summary>
        OffOrOffline,
    }

    public enum TicketEraseMode
    {
        None,
        Standard,
        Fast
    }

    /// <summary>
    /// Implicitly numbered: Unknown is 0 and the default, Manual 1, FrontTray 2, Tray1 3 and so on
    /// to Retract 13, so inserting a member renumbers every later one.
    /// </summary>
    public enum TicketPosition
    {
        Unknown,
    
        Manual,
            
        FrontTray,
        Tray1,
        Tray2,
            
        Tray3,

        Internal,
        External,

        ParkPosition1,
        ParkPosition2,

        Leporello1,
        Leporello2,

        Front,

        Retract
    }

    /// <summary>
    /// Combinable bits; for example ClearPrintBuffer | PrintTicket is 0x5, and All is 0x7, every
    /// defined bit.
    /// </summary>
    [Flags]
    public enum TicketPrintAction
    {
        None =              0x00000000,
        ClearPrintBuffer =  0x00000001,
        UpdatePrintBuffer = 0x00000002,
        PrintTicket =       0x00000004,
        
        All = 
            ClearPrintBuffer |
            UpdatePrintBuffer |
            PrintTicket
    }

    /// <summary>
    /// Independent bits; CutOneCard | PrepareNextCard is 0x5. FastRetract is 0x80, and no member
    /// uses 0x10 to 0x40.
    /// </summary>
    [Flags]
    public enum TransportOptions
    {
        None =          0x00000000,
        CutOneCard =    0x00000001,
        CutTwoCards =   0x00000002,
        PrepareNextCard=0x00000004,
        DelayedTransport=0x00000008,
        FastRetract =   0x00000080
    }

    /// <summary>
    /// One bit per tray or Leporello source, so equipment with Tray1, Tray2 and Leporello1 is 0x1 |
    /// 0x2 | 0x8 = 0xB.
    /// </summary>
    [Flags]
    [SuppressMessage("Microsoft.Naming", "CA1714:FlagsEnumsShouldHavePluralNames")]
    public enum TrayEquipment
    {
        None =  0x00000000,
        Tray1 = 0x00000001,
        Tray2 = 0x00000002,
        Tray3 = 0x00000004,
        Leporello1 = 0x00000008,
        Leporello2 = 0x00000010
    }

    /// <summary>
    /// Triangles is 0, the value of an unset field.
    /// </summary>
    public enum TestCardPattern
    {
        Triangles,
        Eye,
        NarrowGrid,
        Black,
        Grid,
        VerticalLines,
        Text
    }

    /// <summary>
    /// As bits, NoEject may be combined with the other two and nothing in the enum forbids that, so
    /// a single bit is tested with &amp; rather than ==.
    /// </summary>
    [Flags]
    public enum TicketEjectOptions
    {
        None            = 0x00000000, 
        NoEject         = 0x00000001,    // Disable eject
        DuringPrint     = 0x00000002,    // Eject during printing
        AfterProduction = 0x00000004     // Eject after printing
    }

    /// <summary>
    /// None is 0 and means no error; values of this type are what
    /// ISerialNumberInputUIProvider.ShowErrorMessage takes.
    /// </summary>
    public enum SerialNumberInputError
    {
        None,

        MissingData,          // indicates that not all fields were filled
        InvalidSerialNumber,  // indicates that the serial number was NULL or empty
        SerialNumberRangeExceeded,
        WrongLuhn             // indicates, that the serial number has the 0-suffix and the LUHN digit has not the value '0'
    }

    /// <summary>
    /// All is 0x7, that is Barcode | RFID | Magnetic.
    /// </summary>
    [Flags]
    [SuppressMessage("Microsoft.Naming","CA1711:IdentifiersShouldNotHaveIncorrectSuffix")]
    public enum VerifyFlags
    {
        None        = 0x0000,
        Barcode     = 0x0001,
        [SuppressMessage("Microsoft.Naming", "CA1705:LongAcronymsShouldBePascalCased", MessageId = "Member")]
        RFID        = 0x0002,
        [SuppressMessage("Microsoft.Naming", "CA1705:LongAcronymsShouldBePascalCased", MessageId = "Member")]
        [Obsolete("use value 'RFID' instead!")]
        BLL     = 0x0002,
        Magnetic    = 0x0004,
        All = Barcode | RFID | Magnetic
    }

    /// <summary>
    /// NoChange is 0; Update and Clear are separate bits, so Update | Clear is 0x6.
    /// </summary>
    [Flags]
    [SuppressMessage("Microsoft.Naming", "CA1714:FlagsEnumsShouldHavePluralNames")]
    public enum PermissionTableUpdateOption
    {
        NoChange            = 0x0000,
        Update              = 0x0002,

        /// <summary>
        /// Its value 0x0001 differs from Update's 0x0002, so replacing it with Update changes the
        /// number passed on.
        /// </summary>
        [Obsolete("use value 'Update' instead!")]
        UpdateStandard      = 0x0001,
        /// <summary>
        /// Shares 0x0002 with Update, so the two are equal at run time.
        /// </summary>
        [Obsolete("use value 'Update' instead!")]
        UpdateUnconditional = 0x0002,

        Clear               = 0x0004
    }

    /// <summary>
    /// All is 0x3, both read modes.
    /// </summary>
    [Flags]
    public enum SecureReadOptions
    {
        None        = 0x0000,
        Convenient  = 0x0001,
        Secure      = 0x0002,
        All         = Convenient | Secure
    }

    /// <summary>
    /// Codes start at NoError = 0x80, so default(KeyDetectorDuoErrorCode), which is 0, names no
    /// member; that is why CA1008 is suppressed.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")]
    public enum KeyDetectorDuoErrorCode
    {
        NoError                   = 0x0080,
        WriteError                = 0x0081,
        InvalidApplicationNumber  = 0x0082,
        InvalidCompanyNumber      = 0x0083,
        ReadWriteTimeout          = 0x0084,
        OutOfMemory               = 0x0085,
        InvalidWriteData          = 0x0086,
        InvalidLayer              = 0x0087,
        ReadDeleteTimeout         = 0x0088,
        InvalidPassword           = 0x0089,
        InvalidCommand2           = 0x008A,
        SaveConfigurationError    = 0x008B,
        ReadError                 = 0x008D,
        InvalidParam              = 0x008E,
        InvalidSetupParam         = 0x008F,
        InvalidSetupValue         = 0x0090,
        AccessDenied              = 0x0091,
        FlashMemoryError          = 0x0092,
        InvalidLayerNumber        = 0x0093,
        /// <summary>
        /// The only value below 0x80 in this enum.
        /// </summary>
        ReadLayerAccessDenied     = 0x5e,
        CodingModuleError         = 0x0096,
        CodingModuleError2        = 0x0097,
        CodingModuleError3        = 0x0098,
        InvalidDate               = 0x0099,
        InvalidLayerNumber2       = 0x009A,
        LayerDataExpected         = 0x009B,
        InvalidLayerData          = 0x009C,
        LayerWriteError           = 0x009D,
        InvalidCommand            = 0x009E,
        WriteLayerAccessDenied    = 0x009F,
        DirectoryCreateLayerError = 0x00A0,
        DeleteLayerAccessDenied   = 0x00A1,
        DeleteLayerAccessDenied2  = 0x00A2,
        DirectoryDeleteLayerError = 0x00A3,
        InvalidLayerData2         = 0x00A4,
        InvalidTimeInWCommand     = 0x00A5,
        InvalidDateInWCommand     = 0x00A6,
        LayerAlreadyExists        = 0x00a8,
        PermissionTableDamaged    = 0x00AC,
        DataVerificationError     = 0x00AF,
        InvalidExpirationDate     = 0x00B0
    }

    /// <summary>
    /// NoError through LayerAlreadyExists repeat KeyDetectorDuoErrorCode name for name and value
    /// for value, so casting such a code between the two by number keeps its name. Codes from 0xBE
    /// on exist only here, and 0xAC, 0xAF and 0xB0 only in the other.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")]
    public enum OposErrorCode
    {
        NoError                   = 0x0080,
        WriteError                = 0x0081,
        InvalidApplicationNumber  = 0x0082,
        InvalidCompanyNumber      = 0x0083,
        ReadWriteTimeout          = 0x0084,
        OutOfMemory               = 0x0085,
        InvalidWriteData          = 0x0086,
        InvalidLayer              = 0x0087,
        ReadDeleteTimeout         = 0x0088,
        InvalidPassword           = 0x0089,
        InvalidCommand2           = 0x008A,
        SaveConfigurationError    = 0x008B,
        ReadError                 = 0x008D,
        InvalidParam              = 0x008E,
        InvalidSetupParam         = 0x008F,
        InvalidSetupValue         = 0x0090,
        AccessDenied              = 0x0091,
        FlashMemoryError          = 0x0092,
        InvalidLayerNumber        = 0x0093,
        /// <summary>
        /// As in KeyDetectorDuoErrorCode, the only value below 0x80 here.
        /// </summary>
        ReadLayerAccessDenied     = 0x5e,
        CodingModuleError         = 0x0096,
        CodingModuleError2        = 0x0097,
        CodingModuleError3        = 0x0098,
        InvalidDate               = 0x0099,
        InvalidLayerNumber2       = 0x009A,
        LayerDataExpected         = 0x009B,
        InvalidLayerData          = 0x009C,
        LayerWriteError           = 0x009D,
        InvalidCommand            = 0x009E,
        WriteLayerAccessDenied    = 0x009F,
        DirectoryCreateLayerError = 0x00A0,
        DeleteLayerAccessDenied   = 0x00A1,
        DeleteLayerAccessDenied2  = 0x00A2,
        DirectoryDeleteLayerError = 0x00A3,
        InvalidLayerData2         = 0x00A4,
        InvalidTimeInWCommand     = 0x00A5,
        InvalidDateInWCommand     = 0x00A6,
        LayerAlreadyExists        = 0x00a8,
        InvalidReaderUnit         = 0x00be,
        InvalidPrintingCommand    = 0x00c0,
        InvalidPrintingParam      = 0x00c1,
        PrintingModuleError       = 0x00c2,
        NoTicketInserted          = 0x00c3,
        /// <summary>
        /// Printing results form a second block from 0xE0; PrintingNoError (0xE0) is a different
        /// value from NoError (0x80), so the two success codes are not equal.
        /// </summary>
        PrintingNoError           = 0xe0,
        PrintingError             = 0xe1,
        ThermoHeadOverheated      = 0xe2,
        WrongLcaVersion           = 0xe3,
        ThermoHeadWarmingUp       = 0xe4,
        PrintingNoTicketInserted  = 0xe5,
    }
}
