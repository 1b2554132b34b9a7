using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Globalization;
using System.Text;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Defines a DeviceException. 
    /// </summary>
    [Serializable]
	public class DeviceException : Exception
	{
        /// <summary>
        /// Constructors that take no error code leave this at the enum's default value.
        /// </summary>
        private DeviceErrorCode _errorCode;

		/// <summary>
		/// convert an Errorcode into a printable string
		/// </summary>
		private static string ConvertErrorNumberToString(DeviceErrorCode error)
		{
            // The code is cast to Byte and printed as two hex digits followed by its enum name.
            // For example, a code with value 10 gives "DeviceErrorCode 0x0A - 'Name'".
            string _error = string.Format(
                CultureInfo.InvariantCulture,
                "DeviceErrorCode 0x{0:X2} - '{1}'", 
                (Byte)error, 
                error.ToString());
			
			return _error;
		}

        /// <summary>
        /// Create an Error Message from the given arguments
        /// </summary>
        private static string CreateErrorMessage(DeviceErrorCode error, String message)
        {
            StringBuilder msg = new StringBuilder();

            //only add error code to message if it was set by the user
            if (error != DeviceErrorCode.ErrorCodeUnknown)
            {
                // ErrorCodeUnknown adds no prefix. If the message is also null or empty, the
                // result is an empty string.
                msg.Append(
                    string.Format(
                        CultureInfo.InvariantCulture,
                        "DeviceErrorCode 0x{0:X2} - \"{1}\"",
                        (Byte)error,
                        error.ToString()));
            }
            //only add message if its not empty
            if (!string.IsNullOrEmpty(message))
            {
                //if errorcode was previously used add a linebreak
                if (msg.Length > 0)
                {
                    // The line break appears only when both the code prefix and the text are
                    // present, so neither part alone ever starts or ends with one.
                    msg.Append("\r\n"); 
                }

                msg.Append(message);
            }

            return msg.ToString();
        }


		#region Properties
    
		/// <summary>
		/// propery for access the DeviceErrorCode
		/// </summary>
		public DeviceErrorCode Error
		{
			get
			{
				return _errorCode; 
			}
		}
        #endregion

        #region methods

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the DeviceException class
        /// </summary>
        public DeviceException() : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the DeviceException class with a specified error
        /// message and a reference to the inner exception that is the cause of this
        /// exception.
        /// </summary>
        /// <param name="message">A string that describes the error.</param>
        /// <param name="innerException">
        /// The exception that is the cause of the current exception. If the innerException
        /// parameter is not a null reference (Nothing in Visual Basic), the current exception
        /// is raised in a catch block that handles the inner exception.
        /// </param>
        public DeviceException(string message, Exception innerException) : base(message, innerException)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceException"/> class.
        /// </summary>
        /// <param name="errorCode">The error code.</param>
        public DeviceException(DeviceErrorCode errorCode)
            : base(ConvertErrorNumberToString(errorCode))
        {
            _errorCode = errorCode;		
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceException"/> class.
        /// </summary>
        /// <param name="errorCode">The error code.</param>
        /// <param name="innerException">The inner exception.</param>
        public DeviceException(DeviceErrorCode errorCode, Exception innerException)
            : base(ConvertErrorNumberToString(errorCode), innerException)
        {
            _errorCode = errorCode;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceException"/> class.
        /// </summary>
        /// <param name="errorCode">The error code.</param>
        /// <param name="message">The message.</param>
        public DeviceException(DeviceErrorCode errorCode, string message)
            : base(CreateErrorMessage(errorCode, message))
        {
            _errorCode = errorCode;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceException"/> class.
        /// </summary>
        /// <param name="errorCode">The error code.</param>
        /// <param name="message">The message.</param>
        /// <param name="innerException">The inner exception.</param>
        public DeviceException(DeviceErrorCode errorCode, string message, Exception innerException)
            : base(message, innerException)
        {
            // Unlike the (errorCode, message) constructor, this one passes the text unchanged,
            // with no code prefix. The code can be read only through Error.
            _errorCode = errorCode;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceException"/> class.
        /// </summary>
        /// <param name="message">The message.</param>
        public DeviceException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DeviceException"/> class.
        /// </summary>
        /// <param name="info">The information.</param>
        /// <param name="context">The context.</param>
        protected DeviceException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            if( info == null )
            {
                throw new ArgumentNullException("info");
            }

            // The key must match the one written in GetObjectData. If it is renamed on only one
            // side, GetValue throws a SerializationException when deserializing.
            _errorCode = (DeviceErrorCode)info.GetValue("ErrorCode", typeof(DeviceErrorCode));
        }
        #endregion

        #region serialization process 
        /// <summary>
        /// Also serialize all member variables of the class
        /// </summary>
        [SecurityPermissionAttribute(SecurityAction.Demand,SerializationFormatter=true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			if( info == null )
			{
				throw new ArgumentNullException("info");
			}

            // Stores the code under the key the serialization constructor reads back, so the code
            // survives a round trip together with the base Exception fields.
            info.AddValue("ErrorCode", _errorCode);
			base.GetObjectData(info, context);
		}
		#endregion

		#endregion

    }
}
