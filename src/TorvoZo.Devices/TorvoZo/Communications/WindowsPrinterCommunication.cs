using System;

namespace TorvoZo.Communications
{
    // ==============================================================================================
    #region >>>>> class WindowsPrinterCommunication <<<<<<<<

	/// <summary>
	/// Implements <see cref="TorvoZo.Communications.Communication"/> for The 
	/// <b>Windows Thermal Printer</b>.
	/// </summary>
	public class WindowsPrinterCommunication : Communication 
	{
		#region >>>>> private fields <<<<<<<

		/// <summary>
		/// Reference to connection status.
		/// </summary>
		private bool _connected;

        /// <summary>
        /// A reference to properties.
        /// </summary>
        private WindowsPrinterProperties _props;

        #endregion

        #region >>>>> constructor / destructor <<<<<

        /// <summary>
        /// Prevent default constructor from being used.
        /// </summary>
        private WindowsPrinterCommunication() { }

		/// <summary>
		/// Initializes a new Communication instance with the specified printer properties.
		/// </summary>
		/// <param name="properties"> Specified printer properties.</param>
		public WindowsPrinterCommunication(WindowsPrinterProperties properties)
		{
		    // Checked here so that _props is never null before Dispose. The private parameterless
		    // constructor keeps callers from skipping this check.
		    if (properties == null) throw new ArgumentNullException("properties");
            _props = properties;
        }

        #endregion

        #region >>>>> public methods <<<<<<<


        /// <summary>
        /// Gets string description of this object.
        /// </summary>
        /// <returns>Object descriptor as string</returns>
        public override string ToString()
        {
            Properties props = GetProperties();
            return props != null ? props.ToString() : base.ToString();
        }


		/// <summary>
		///  does not do anything in this implementation.
		/// </summary>
		public override void Connect()
		{
			// No printer is contacted; only the flag returned by IsConnected changes.
			_connected = true;
		}

		/// <summary>
		///  does not do anything in this implementation.
		/// </summary>
		public override void Disconnect()
		{
		    _connected = false;
		}

		/// <summary>
		/// Returns the connetion status.
		/// </summary>
		/// <returns>True if connected , false if not.</returns>
		public override bool IsConnected()
		{
			return _connected;
		}

        /// <summary>
        /// Does not do anything in this implementation.
        /// </summary>
        public override void Purge()
        {
            // nothing to do here
        }

		/// <summary>
		/// Does not do anything in this implementation.
		/// </summary>
        /// <param name="data">NA</param>
		/// <param name="maxBytesToRead">NA</param>
		/// <param name="bytesRead">bytes_read will be set to 0</param>
		/// <param name="timeout">NA</param>
		public override void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout)
		{
			// Nothing is read and data is left untouched, so callers always see zero bytes.
			bytesRead = 0;		
		}

		/// <summary>
		/// Does not do anything in this implementation.
		/// </summary>
		/// <param name="data">NA</param>
		/// <param name="start">NA</param>
		/// <param name="maxBytesToRead">NA</param>
		/// <param name="bytesRead">bytes_read will be set to 0</param>
		/// <param name="timeout">NA</param>
		public override void ReadOffset(ref byte[] data, int start,	int maxBytesToRead,	out int bytesRead, int timeout)
		{
			bytesRead = 0;
		}

		/// <summary>
		/// Does not do anything in this implementation
		/// </summary>
		/// <param name="data">NA</param>
		/// <param name="bytesToWrite">NA</param>
        /// <param name="timeout">NA</param>
		/// <param name="bytesWritten">Will be set to bytes_written</param>
		public override void Write(byte[] data,	int bytesToWrite, out int bytesWritten, int timeout)
		{
			// Every requested byte is reported as written without looking at data. For example,
			// bytesToWrite 10 gives bytesWritten 10 whatever the array holds.
			bytesWritten = bytesToWrite;
		}

		/// <summary>
		/// Returns the bytes_written without doing anything else.
		/// </summary>
		/// <param name="data">NA</param>
		/// <param name="start">NA</param>
		/// <param name="bytesToWrite">NA</param>
        /// <param name="timeout">NA</param>
        /// <param name="bytesWritten">Reference to output argument.</param>
		public override void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout)
		{
			bytesWritten = bytesToWrite;
		}

        /// <summary>
        /// Returns a unique id associated with this communication.
        /// </summary>
        public override int InternalID
        {
            get { return GetHashCode(); }
        }

        /// <summary>
        /// WindowsPrinter communication cannot wrap another communication so we'll always return null.
        /// </summary>
        public override Communication InnerCommunication
        {
            get { return null; }
        }

		/// <summary>
		/// Returns the properties of the windows printer communication (WindowsPrinterProperties) 
		/// </summary>
		/// <returns>Appropriate properties.</returns>
		public override Properties GetProperties()
		{
			return _props;
		}

		/// <summary>
		/// Applies new properties to the windows printer comm.
		/// </summary>
		/// <param name="props">Appropriate properties.</param>
		public override void ApplyProperties(Properties props)
		{
            // Only WindowsPrinterProperties or a derived type is accepted; any other Properties
            // type gets ArgumentException. The previous object is dropped, not disposed.
            if (props == null) throw new ArgumentNullException("props");
		    var wp = props as WindowsPrinterProperties;
            if (wp == null) throw new ArgumentException("props");
            _props = wp;                        
		}

        #endregion

        #region >>>>> dispose methods <<<<<<<<

        /// <summary>
        /// Called by <see cref="Dispose()"/> to release ressources.
        /// </summary>
        /// <param name="disposing">false if no unmanaged and managed ressources should be released.</param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                // release only reference here..
                if (!Disposed)
                {
                    // This communication owns its properties object. Whichever one came last
                    // through the constructor or ApplyProperties is disposed here, and
                    // GetProperties returns null afterwards.
                    if (_props != null)
                    {
                        _props.Dispose();
                        _props = null;
                    }
                }
            }
            finally 
            {
                base.Dispose(disposing);
            }
        }

        #endregion
    }
    #endregion
}
