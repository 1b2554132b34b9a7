/*
 * Device exception that also carries an OPOS error code. Constructors that take a code build the
 * message from it; the others keep NoError. The code survives serialization because GetObjectData
 * writes it under the key "OposErrorCode" and the serialization constructor reads the same key, so
 * renaming either side breaks deserialization.
 */
using System;
using System.Security.Permissions;
using System.Globalization;
using System.Runtime.Serialization;

namespace TorvoZo.Devices
{
    [Serializable]
    public class OposDeviceException : DeviceException
    {
        private OposErrorCode _oposErrorCode = OposErrorCode.NoError;

        private static string ConvertErrorNumberToString(OposErrorCode error)
        {
            // Formats with the invariant culture: the code's low byte as two hex digits, followed
            // by its enum name. A code with numeric value 5 gives "OposErrorCode 0x05 - '<name>'".
            // Values above 255 show only their low byte.
            string str = string.Format(
                CultureInfo.InvariantCulture,
                "OposErrorCode 0x{0:X2} - '{1}'",
                (byte)error,
                error.ToString());
            return str;
        }


        public OposErrorCode OposErrorCode
        {
            get
            {
                return _oposErrorCode;
            }
        }

        public OposDeviceException()
        {
        }

        public OposDeviceException(string message)
            : base(message)
        {
        }

        public OposDeviceException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        public OposDeviceException(OposErrorCode oposErrorCode)
            : base(ConvertErrorNumberToString(oposErrorCode))
        {
            _oposErrorCode = oposErrorCode;
        }


        public OposDeviceException(OposErrorCode oposErrorCode, Exception innerExc)
            : base(ConvertErrorNumberToString(oposErrorCode), innerExc)
        {
            _oposErrorCode = oposErrorCode;
        }

        protected OposDeviceException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            _oposErrorCode = (OposErrorCode)info.GetValue("OposErrorCode", typeof(OposErrorCode));
        }


        [SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }
            // Adds the code before calling the base, so both the derived field and the base
            // exception state are stored.
            info.AddValue("OposErrorCode", _oposErrorCode);
            base.GetObjectData(info, context);
        }
    }
}
