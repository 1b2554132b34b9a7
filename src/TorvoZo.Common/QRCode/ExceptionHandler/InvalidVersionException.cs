using System;

namespace TorvoZo.Common.QRCode.ExceptionHandler
{
    /// <summary>
    /// Exception when the version of QRCode is invalid.
    /// </summary>
    [Serializable]
    public class InvalidVersionException : VersionInformationException
    {
        /// <summary>
        /// Message returns this field rather than the base message, so the text passed to the
        /// constructor is what callers read.
        /// </summary>
        internal string message;

        /// <summary>
        /// Gets the message of the exception.
        /// </summary>
        /// <value>The message.</value>
        public override string Message { get { return message; } }

        /// <summary>
        /// Initializes a new instance of the <see cref="InvalidVersionException"/> class.
        /// </summary>
        /// <param name="message">The message for the exception.</param>
        public InvalidVersionException(string message)
        {
            this.message = message;
        }
    }
}
