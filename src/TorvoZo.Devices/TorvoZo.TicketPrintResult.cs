using System;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Used to return diverse information by the print ticket process. 
    /// </summary>
    public class TicketPrintResult
    {
        /// <summary>
        /// Stays false unless the print process sets it, because the constructor leaves it
        /// unchanged.
        /// </summary>
        private Boolean _ejected;

        public TicketPrintResult()
        { }

        public Boolean Ejected
        {
            get { return _ejected; }
            set { _ejected = value; }
        }

    } // class TicketPrintResult
} // TorvoZo.Devices
