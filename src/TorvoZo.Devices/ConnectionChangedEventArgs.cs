using System;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Event arguments type for ConnectionChanged Event.
    /// </summary>
    /// 
    public class ConnectionChangedEventArgs
            : EventArgs
    {
        //=========================================================================================
        #region Fields

        readonly ConnectionState _connectionState;
        /// <summary>
        /// Unlike the connection state, this can be set after construction, so a failure cause can
        /// be attached to an existing instance.
        /// </summary>
        Exception _exception;

        #endregion

        //=========================================================================================
        #region Construction

        /// <summary>
        /// Creates a new instance of the ConnectionChangedEventArgs object with the passed
        /// connection state.
        /// </summary>
        /// <param name="connectionState"></param>
        /// 
        public ConnectionChangedEventArgs
            (
            ConnectionState connectionState
            )
        {
            // The state is fixed at construction and cannot be changed later.
            _connectionState = connectionState;
        }

        #endregion

        //=========================================================================================
        #region Properties
        //=========================================================================================
        #region public ConnectionState ConnectionState

        /// <summary>
        /// Gets the current connection state.
        /// Changes of the connection state are reported by the ConnectionChanged
        /// event of the device object.
        /// </summary>
        /// 
        public ConnectionState ConnectionState
        {
            get { return _connectionState; }
        }

        #endregion
        #region public Exception Exception

        /// <summary>
        /// Contains the exception that was the root cause if the connection state
        /// is changed to ConnectionState.Failed, otherwise it is null.
        /// </summary>
        /// 
        public Exception Exception
        {
            // Null unless the code raising the event sets it.
            get { return _exception; }
            set { _exception = value; }
        }

        #endregion
        #endregion





        #region public override string ToString()

        public override string ToString()
        {
            // Only the state name is returned; any exception is left out of the text.
            return _connectionState.ToString();
        }

        #endregion

    }
}
