using System.Xml.Serialization;

namespace TorvoZo.Common
{
    /// <summary>
    /// A PluginExceptionDetails instance describes an exception that is related 
    /// to problems of a SDOC plugin. A SDOC instance throws a generic SOAP fault
    /// containing a PluginExceptionDetails if the SDOC plugin raises this kind
    /// of exception.
    /// <seealso cref="ServerExceptionDetails"/>
    /// </summary>
    public class PluginExceptionDetails : ServerExceptionDetails
    {
        #region Constructors

        /// <summary>
        /// This class adds no state. It only passes the three texts to ServerExceptionDetails, so
        /// the type itself is what marks a plugin-related cause.
        /// </summary>
        public PluginExceptionDetails(string exceptionName,
                                      string errorMessage,
                                      string errorNumber)
            : base(exceptionName, errorMessage, errorNumber)
        { }
        #endregion Constructors

    }
}
