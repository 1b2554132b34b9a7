using System;

namespace TorvoZo.Devices
{
    /// <summary>Operating state of a device.</summary>
    public enum DeviceState
    {
        Unknown,
        Normal,
        Download,
        Application
    }

    /// <summary>Whether a device is working on a request.</summary>
    public enum DeviceBusyState
    {
        Unknown,
        Idle,
        Busy
    }

    /// <summary>State of the link to a device.</summary>
    public enum ConnectionState
    {
        Unknown,
        Connected,
        Disconnected,
        Failed
    }

    /// <summary>A job a device can do with a ticket medium.</summary>
    public enum DeviceFunction
    {
        ReadTicket,
        ProduceTicket,
        EraseTicket
    }

    /// <summary>Error codes carried by a DeviceException.</summary>
    public enum DeviceErrorCode
    {
        ErrorCodeUnknown = 0,
        DeviceError,
        DeviceFatalError,
        DeviceNoFactory,
        DeviceNotFound,
        InvalidDevice,
        InvalidDevicePort,
        DeviceAlreadyInitialized,
        DeviceNotInitialized,
        DeviceInitializationError,
        DeviceConnectError,
        DeviceNotConnected,
        DeviceClaimError,
        DeviceNotClaimed,
        DeviceNotReady,
        DeviceBusy,
        DeviceWarmingUp,
        DeviceMechanicalError,
        DeviceThermoHeadError,
        DeviceOutOfPaper,
        DeviceUnknownData,
        AbortedByUser,
        InputTimeOut,
        SessionTimeOut,
        InvalidNumber,
        ReadOnly,
        DataCarrierReadError,
        NoDataCarrierRead,
        NoTicket,
        ErrorTicketEmpty,
        ErrorCardStuck,
        TicketWithoutCoding,
        TicketFeedError,
        TicketEjectError,
        TicketPrintError,
        PrintNoPaper,
        TicketTransportError,
        TicketProductionInterference,
        FirmwareDownloadFailed,
        FirmwareDownloadInvalidFileName,
        FirmwareDownloadInvalidSubDevice,
        MessageError,
        MessageInvalidCommand,
        MessageInvalidParameter,
        MessageNoAcknowledge,
        MessageNoResponse,
        MessageNotComplete,
        MessageReadError,
        MessageWriteError,
        MessageUnexpectedResponse
    }

    /// <summary>What a claim reserves.</summary>
    [Flags]
    public enum DeviceClaimOptions
    {
        None = 0,
        All = 1
    }

    /// <summary>Options of the device initialisation.</summary>
    [Flags]
    public enum DeviceInitializeOptions
    {
        None = 0,
        ExclusiveAccess = 1,
        EnableKeepAlive = 2
    }

    /// <summary>Optional units a device is fitted with.</summary>
    [Flags]
    public enum DeviceEquipment
    {
        None = 0,
        PrintHead = 0x0001,
        Cutter = 0x0002,
        Tray = 0x0004,
        Leporello = 0x0008,
        Diverter = 0x0010,
        ParkPosition = 0x0020,
        KeycardReader = 0x0040,
        MagnetReader = 0x0080,
        SwatchReader = 0x0100,
        CrosswiseBarcodeReader = 0x0200,
        LengthwiseBarcodeReader = 0x0400,
        ValidationHoleDetector = 0x0800,
        Light = 0x1000,
        Sound = 0x2000
    }

    /// <summary>State of a cash drawer.</summary>
    public enum DrawerState
    {
        Closed,
        Open
    }

    /// <summary>Options of a ticket feed.</summary>
    [Flags]
    public enum FeedOptions
    {
        None = 0,
        FastRetract = 1,
        PrepareNextCard = 2
    }

    /// <summary>Data layouts of a data carrier to read or write; none set means unspecified.</summary>
    [Flags]
    public enum DataCarrierTechnology
    {
        None = 0x00,
        Unspecified = None,
        TorvoZo = 0x01,
        FreeSpace = 0x02,
        OnCardCompatibility = 0x04
    }

    /// <summary>How much of a data carrier is read.</summary>
    public enum DataCarrierReadOption
    {
        None,
        Standard,
        SerialNumberOnly
    }

    /// <summary>Manufacturer of an RFID ticket, as in the card flags: its name and code.</summary>
    [Serializable]
    public class RfidTicketManufacturer
    {
        public string Name { get; set; }
        public int Code { get; set; }
    }

    /// <summary>Whether a firmware update is running.</summary>
    public enum FirmwareUpdateState
    {
        Inactive,
        Active
    }

    /// <summary>How the chip id whitelist of a device is changed.</summary>
    public enum ChipIdsUpdateOption
    {
        None,
        Update,
        Clear
    }

    /// <summary>How the configuration records of a device are changed.</summary>
    public enum ConfigRecordsUpdateOption
    {
        None,
        Update,
        Clear
    }
}

namespace TorvoZo.Communications
{
    /// <summary>Function level of the key detector protocol.</summary>
    public enum EKeyDetectorFunctionLevel
    {
        Standard,
        ExtendedKeyActions
    }
}
