namespace TorvoZo.Common.QRCode.ExceptionHandler
{
    using System;

    [Serializable]
    public class InvalidVersionInfoException : VersionInformationException
    {
        internal string message;

        /// <summary>
        /// Message is overridden to return exactly the text passed to this constructor.
        /// </summary>
        public InvalidVersionInfoException(string message)
        {
            this.message = message;
        }

        public override string Message
        {
            get
            {
                return this.message;
            }
        }
    }
}
