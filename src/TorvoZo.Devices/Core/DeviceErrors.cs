using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Error class of a Cox70Tx status code (the status code divided by 100). The printer
    /// manual's class numbers are not part of this build; these are numbered in the order the
    /// status check lists them.
    /// </summary>
    public enum Cox70TxErrorCode
    {
        NoError = 0,
        InvalidCommand,
        InvalidParam,
        FeedError,
        ReverseFeedError,
        PrintError,
        TransportError,
        BarcodeScannerError,
        BarcodeData,
        ThermoHeadError,
        WrongTicketLength,
        PrinterWarmingUp,
        ObjectNotEntirelyOnTicket,
        PrintPressureLowError,
        PrintPressureHighError,
        PrintIntensityError
    }

    /// <summary>Response type of a Cox70Tx status code (the status code modulo 100).</summary>
    public enum Cox70TxResponseType
    {
        Message = 4,
        NoTicket = 1,
        MechanicalError = 2,
        OtherError = 3
    }

    /// <summary>A Cox70Tx status the caller tells apart (barcode, ticket length, placement).</summary>
    [Serializable]
    public class Cox70TxDeviceException : DeviceException
    {
        private Cox70TxErrorCode _cox70TxErrorCode = Cox70TxErrorCode.NoError;

        public Cox70TxDeviceException()
        {
        }

        public Cox70TxDeviceException(Cox70TxErrorCode errorCode)
            : base(string.Format(CultureInfo.InvariantCulture, "Cox70TxErrorCode {0} - '{1}'", (int)errorCode, errorCode))
        {
            _cox70TxErrorCode = errorCode;
        }

        protected Cox70TxDeviceException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            _cox70TxErrorCode = (Cox70TxErrorCode)info.GetValue("Cox70TxErrorCode", typeof(Cox70TxErrorCode));
        }

        public Cox70TxErrorCode Cox70TxErrorCode
        {
            get { return _cox70TxErrorCode; }
        }

        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("Cox70TxErrorCode", _cox70TxErrorCode);
            base.GetObjectData(info, context);
        }
    }

    /// <summary>Error replies of an Evolis printer, named as the printer sends them (blanks as underscores).</summary>
    public enum EvolisPrinterError
    {
        OK,
        ERROR_TIME_OUT,
        FEEDER_EMPTY,
        CARD_JAM
    }

    /// <summary>An error reply of an Evolis printer.</summary>
    [Serializable]
    public class EvolisPrinterException : DeviceException
    {
        private EvolisPrinterError _evolisPrinterError = EvolisPrinterError.OK;

        public EvolisPrinterException(string message)
            : base(message)
        {
        }

        public EvolisPrinterException(EvolisPrinterError error, string response)
            : base(error.ToString() + ": " + response)
        {
            _evolisPrinterError = error;
        }

        protected EvolisPrinterException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            _evolisPrinterError = (EvolisPrinterError)info.GetValue("EvolisPrinterError", typeof(EvolisPrinterError));
        }

        public EvolisPrinterError EvolisPrinterError
        {
            get { return _evolisPrinterError; }
        }

        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("EvolisPrinterError", _evolisPrinterError);
            base.GetObjectData(info, context);
        }
    }
}
