using System;
using System.Runtime.Serialization;
using System.Globalization;
using System.Security.Permissions;
using TorvoZo.DataCarriers;


namespace TorvoZo.Devices
{
    /// <summary>
    /// Exception thrown by <see cref="Co460ReadDataCarrier"/> in case of reading errors
    /// </summary>
    [Serializable]
    public class Co460ReadDataCarrierException : Co460DeviceException
    {
        #region Private Fields

        /// <summary>
        /// error code reported by co 460
        /// </summary>
        private Co460ReadErrorCode _readErrorCode;

        /// <summary>
        /// antenna where read error occured
        /// </summary>
        private Co460.SensorFlags _antenna;

        /// <summary>
        /// transport position at time of read error
        /// </summary>
        private Co460.TransportPosition _sourcePos;
        #endregion

        #region Private Methods

        /// <summary>
        /// convert error number to string using a format
        /// </summary>
        /// <param name="error">error to convert</param>
        /// <returns>human readable string describing the error, includes hex representation of the errors byte value</returns>
        private static String ConvertErrorNumberToString(Co460ReadErrorCode error)
        {
            // The code is cast to byte so the hex part shows its numeric value in two digits next
            // to the enum name, e.g. a code of 10 gives "0x0A". InvariantCulture keeps the message
            // the same on every machine culture.
            String shortMsg = string.Format(CultureInfo.InvariantCulture,
                "Co460ReadErrorCode 0x{0:X2} - '{1}'", (byte)error, error.ToString());

            return shortMsg;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets the error code reported by Co460 device
        /// </summary>
        public Co460ReadErrorCode ReadErrorCode
        {
            get { return _readErrorCode; }
        }

        /// <summary>
        /// Gets the antenna where read error occured
        /// </summary>
        public Co460.SensorFlags Antenna
        {
            get { return _antenna; }
        }

        /// <summary>
        /// Gets the source position during read error
        /// </summary>
        public Co460.TransportPosition SourcePosition
        {
            get { return _sourcePos; }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460ReadDataCarrierException"/>
        /// </summary>
        public Co460ReadDataCarrierException()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460ReadDataCarrierException"/>
        /// </summary>
        /// <param name="message">message describing the exception</param>
        public Co460ReadDataCarrierException(String message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460ReadDataCarrierException"/>
        /// </summary>
        /// <param name="message">message describing the exception</param>
        /// <param name="innerException">the exception that is the cause of the current exception</param>
        public Co460ReadDataCarrierException(String message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460ReadDataCarrierException"/>
        /// </summary>
        /// <param name="readError">error code that was reported by the Co460 device</param>
        /// <param name="antenna">antenna where read error occured</param>
        /// <param name="sourcePos">source position at time of read error</param>
        public Co460ReadDataCarrierException(Co460ReadErrorCode readError, Co460.SensorFlags antenna, Co460.TransportPosition sourcePos)
            : base(ConvertErrorNumberToString(readError), null)
        {
            // Only this constructor sets the three fields. The message-only and default
            // constructors leave them at the enum default of zero.
            _readErrorCode = readError;
            _antenna = antenna;
            _sourcePos = sourcePos;
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460ReadDataCarrierException"/>
        /// </summary>
        /// <param name="info"><see cref="SerializationInfo"/></param>
        /// <param name="context">context</param>
        protected Co460ReadDataCarrierException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // This guard keeps a null info from reaching the GetValue calls below.
            if (info == null)
                throw new ArgumentNullException("info");

            // These key names must match the ones written in GetObjectData. Renaming a key on only
            // one side makes GetValue throw a SerializationException when an older or newer stream
            // is read.
            _readErrorCode = (Co460ReadErrorCode)info.GetValue("Co460ReadErrorCode", typeof(Co460ReadErrorCode));
            _sourcePos = (Co460.TransportPosition)info.GetValue("SourcePosition", typeof(Co460.TransportPosition));
            _antenna = (Co460.SensorFlags)info.GetValue("Antenna", typeof(Co460.SensorFlags));
        }

        /// <summary>
        /// information needed for serialization
        /// </summary>
        /// <param name="info"><see cref="SerializationInfo"/></param>
        /// <param name="context">context</param>
        [SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // This guard keeps a null info from reaching AddValue.
            if (info == null)
                throw new ArgumentNullException("info");

            // Values are looked up by name when read back, so the order of these AddValue calls
            // does not matter. The key strings do.
            info.AddValue("Co460ReadErrorCode", _readErrorCode, typeof(Co460ReadErrorCode));

            info.AddValue("SourcePosition", _sourcePos, typeof(Co460.TransportPosition));

            info.AddValue("Antenna", _antenna, typeof(Co460.SensorFlags));

            // The base call stores the message, the inner exception and the base state. Leaving it
            // out would lose them after a round trip.
            base.GetObjectData(info, context);
        }
        #endregion
    }
}
