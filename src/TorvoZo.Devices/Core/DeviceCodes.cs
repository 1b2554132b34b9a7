using System;

namespace TorvoZo.Devices
{
    /// <summary>Error codes reported by a BLL4 module (byte values as the module sends them).</summary>
    public enum Bll4ErrorCode : byte
    {
        NoError = 0x80,
        ReadError = 0x8D,
        LayerNotFound = 0x8D,
        LayoutNotDecodable = 0xB1,
        NoApplicationNumber = 0xB2,
        FreeSpaceMemoryErrorOrNoFreeSpaceDirectory = 0xB3,
        ProtocolNotSupported = 0x9F,
        Timeout = 0xFF
    }

    /// <summary>Transport error byte reported by a Co460 coder.</summary>
    public enum Co460TransportErrorCode : byte
    {
        NoError = 0x00
    }

    /// <summary>Read error byte reported by a Co460 coder.</summary>
    public enum Co460ReadErrorCode : byte
    {
        NoError = 0x00
    }

    /// <summary>Warnings of an Evolis printer with its KeyDetector Duo encoder.</summary>
    public enum EvolisPrinterWarningCode
    {
        Feeder1Low = 1,
        Feeder2Low = 2
    }

    /// <summary>Faults of an Evolis printer with its KeyDetector Duo encoder.</summary>
    public enum EvolisPrinterFaultCode
    {
        Feeder1Empty = 1,
        Feeder2Empty = 2,
        EvolisPrinterOffline = 3,
        KeyDetectorDuoOffline = 4
    }

    /// <summary>Former name of <see cref="ChipIdsUpdateOption"/>, same numbering.</summary>
    public enum ChipIdUpdateOptions
    {
        None,
        Update,
        Clear
    }
}
