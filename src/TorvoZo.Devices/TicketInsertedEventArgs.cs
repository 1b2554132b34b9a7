using System;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Arguments provided to event handlers for the event fired when a ticket has been inserted into the device by the user.
    /// </summary>
    public class TicketInsertedEventArgs : EventArgs
    {
        #region Construction and Destruction

        /// <summary>
        /// Constructs a new instance.
        /// </summary>
        public TicketInsertedEventArgs() { }

        /// <summary>
        /// Constructs a new instance with the specified <paramref name="position"/>.
        /// </summary>
        /// <param name="position">The position where the ticket was inserted.</param>
        public TicketInsertedEventArgs(TicketPosition position)
        {
            Position = position;
        }

        #endregion
 
        #region Properties

        /// <summary>
        /// Gets or sets the position where the ticket has been inserted by the user.
        /// </summary>
        /// <value>
        /// The position where the ticket has been inserted by the user.
        /// </value>
        public TicketPosition Position
        {
            // The setter is public, so handlers can change the position after the event is raised.
            get;
            set;
        }

        #endregion
    }
}
