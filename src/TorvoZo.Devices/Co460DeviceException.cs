using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using TorvoZo.DataCarriers;


namespace TorvoZo.Devices
{
    /// <summary>
    /// Base class for exceptions thrown by Co460 device code
    /// </summary>
    [Serializable]
    public abstract class Co460DeviceException : DeviceException
    {
        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460DeviceException"/>
        /// </summary>
        public Co460DeviceException()
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460DeviceException"/>
        /// </summary>
        /// <param name="message">message describing the exception</param>
        public Co460DeviceException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460DeviceException"/>
        /// </summary>
        /// <param name="message">message describing the exception</param>
        /// <param name="innerException">the exception that is the cause of the current exception</param>
        public Co460DeviceException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Initializes a new instance of the class <see cref="Co460DeviceException"/>
        /// </summary>
        /// <param name="info">info</param>
        /// <param name="context">context</param>
        protected Co460DeviceException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
