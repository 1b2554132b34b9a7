// Enumerations of the key-card reader library.
using System;

namespace GKDLibCS
{
    /// <summary>Antenna or reader of a coding unit; 0 means none.</summary>
    public enum ReadingUnit
    {
        None = 0,
        Coder = 1,
        Duo = 2,
        ReadingUnitFront = 3,
        RFReader = 4,
        CAMReader = 5,
        eCadenceMonetique = 6,
        RdgDU_KeyCard = 7
    }

    [Flags]
    public enum ReadFlags
    {
        None = 0,
        IsChecksumValid = 1
    }

    /// <summary>Serial ports: COM1 is 0, so COM n is COM1 + n - 1.</summary>
    public enum KDLibPort
    {
        COM1 = 0, COM2, COM3, COM4, COM5, COM6, COM7, COM8,
        RS422_1 = 16, RS422_2
    }

    public enum KDVersionEnum
    {
        Firmware = 0,
        Hardware = 1
    }

    public enum TicketReaderFamilyEnum
    {
        Duo,
        KDLibro,
        MiTW63,
        CR95HFSIO
    }

    /// <summary>Errors of the reader; 141 (no data carrier found) is the one that polling retries.</summary>
    public enum BLLError
    {
        None = 0,
        ReaderNotConnected = 1,
        NoCardAvailable = 2,
        StackerStackFull = 3,
        InvalidSetParameter = 4,
        AlreadyInitialized = 5,
        ReaderInvalidCard = 6,
        ReaderTearOffSocket = 7,
        WrongDataCarrier = 8,
        NoRFDataCarrierFound = 141
    }

    /// <summary>Error codes of the Co370 coders.</summary>
    public enum CO_ERROR
    {
        NO_ERR = 0,
        INIT_FAILED = 1,
        INITCOM_FAILED = 2,
        INIT_TIMEOUT = 3,
        COMM_ERROR = 4,
        DEV_FAILED = 5,
        DEV_TIMEOUT = 6,
        RD_COMM_TIMEOUT = 7,
        RD_DATA_INVALID = 8,
        GKD_SCD_NODEVICE = 20,
        GKD_SCD_BADPARAM = 21,
        GKD_SCD_BADCMD = 22
    }

    public class BLLException : Exception
    {
        public BLLError BllError { get; private set; }

        public BLLException(BLLError error, string message) : base(message)
        {
            BllError = error;
        }
    }
}
