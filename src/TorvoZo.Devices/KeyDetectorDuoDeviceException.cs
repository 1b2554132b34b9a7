#region File Header

// KeyDetectorDuoDeviceException.cs//

#endregion

#region Includes

using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Globalization;
using TorvoZo.Devices;

#endregion

namespace TorvoZo.Devices
{
    #region Exceptions

    /// <summary>
    /// A DeviceException that also carries a KeyDetectorDuoErrorCode, which stays NoError unless a
    /// constructor that takes a code sets it. GetObjectData and the protected constructor keep the
    /// code across serialization.
    /// </summary>
    [Serializable]
    public class KeyDetectorDuoDeviceException : DeviceException
    {
        #region Exceptions

        #endregion

        #region Constructors

		public KeyDetectorDuoDeviceException()
		{
			_keyDetectorErrorCode = KeyDetectorDuoErrorCode.NoError;
        }

		/// <summary>
		/// Constructors that take only a message leave the error code at its initializer, NoError.
		/// </summary>
		public KeyDetectorDuoDeviceException(string message) : base(message)
		{}

		public KeyDetectorDuoDeviceException(string message, Exception innerException) : base(message, innerException)
		{}
		
		/// <summary>
		/// The exception message is built from the code by ConvertErrorNumberToString, and there is
		/// no inner exception.
		/// </summary>
		public KeyDetectorDuoDeviceException(KeyDetectorDuoErrorCode errorCode) : base(ConvertErrorNumberToString(errorCode), null)
		{
			_keyDetectorErrorCode = errorCode;
		}

		public KeyDetectorDuoDeviceException(KeyDetectorDuoErrorCode errorCode, Exception innerExc)
			: base(ConvertErrorNumberToString(errorCode), innerExc)
		{
			_keyDetectorErrorCode = errorCode;
		}
		
        /// <summary>
        /// Reads the code under the same key that GetObjectData writes; renaming one key without
        /// the other breaks deserialization.
        /// </summary>
        protected KeyDetectorDuoDeviceException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            if(info == null) 
                throw new ArgumentNullException("info");

            _keyDetectorErrorCode = (KeyDetectorDuoErrorCode)info.GetValue("KeyDetectorDuoErrorCode", typeof(KeyDetectorDuoErrorCode));	
        }

        [SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");

            // The code is stored before the base class adds its own data.
            info.AddValue("KeyDetectorDuoErrorCode", _keyDetectorErrorCode);

            base.GetObjectData(info, context);
        }

        #endregion

        #region Access and Helper Functions

        private KeyDetectorDuoErrorCode _keyDetectorErrorCode = KeyDetectorDuoErrorCode.NoError;

        public KeyDetectorDuoErrorCode KeyDetectorDuoErrorCode
		{
            get { return _keyDetectorErrorCode; }
        }

		/// <summary>
		/// Shows the code's low byte as two hex digits plus the enum member name; for example, a
		/// code with value 10 prints as "KeyDetectorErrorCode 0x0A - '&lt;name&gt;'". Values above
		/// 255 lose their upper bits in the hex part.
		/// </summary>
		public static string ConvertErrorNumberToString(KeyDetectorDuoErrorCode error)
		{
			string errText = string.Format
				(CultureInfo.InvariantCulture,
				"KeyDetectorErrorCode 0x{0:X2} - '{1}'",
				(byte)error,
				error.ToString());

			return errText;
		}
		
		#endregion
    }

    #endregion
}
