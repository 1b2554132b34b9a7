using System;
using System.Collections.Generic;

namespace TorvoZo.Communications
{
	/// <summary>
	/// Dummy implementation for testing purposes. Read or write operations will not succeed.
	/// </summary>
	public class DummyCommunication : Communication {
		#region Private member variables
		/// <summary>
		/// Static list of connections.
		/// </summary>
		private static List<string> _connections = new List<string>();
		/// <summary>
		/// Internal use of properties.
		/// </summary>
		private DummyProperties _props;
		/// <summary>
		/// The physical device to connect with.
		/// </summary>
		private string _identification = String.Empty;
		#endregion

		/// <summary>
		/// Disable default constructor.
		/// </summary>
		private DummyCommunication()
		{
		}
		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="properties">An instance of <see cref="DummyProperties"/>.</param>
		public DummyCommunication(DummyProperties properties)
		{
			if (properties == null)
			{
				throw new ArgumentNullException("properties");
			}

			// The identification is copied now. Changing it on the properties later doesn't change
			// the connection key.
			_identification = properties.Identification;
			// The properties instance is kept and disposed together with this object.
			_props = properties;
		}
		/// <summary>
		/// Returns a string representation.
		/// </summary>
		/// <returns>A string.</returns>
		public override string ToString()
		{
			// Shows the properties' text, e.g. "DummyProperties/identification=COM1".
			Properties props = this.GetProperties();
			return props != null ? props.ToString() : base.ToString();
		}

		/// <summary>
		/// A connection will be added to collection.
		/// </summary>
		/// <exception cref="CommunicationException">If already connected an exception will be thrown.</exception>
		public override void Connect()
		{
			lock (_connections)
			{
				// The list is static and shared, so two instances with the same identification
				// can't be connected at once; the second Connect throws CommunicationException.
				if (_connections.Contains(_identification))
				{
					throw new CommunicationException("port already connected");
				}
				_connections.Add(_identification);
			}
		}
		/// <summary>
		/// A connection will be removed from collection.
		/// </summary>
		public override void Disconnect()
		{
			lock (_connections)
			{
				// Disconnecting when not connected does nothing.
				if (_connections.Contains(_identification))
				{
					_connections.Remove(_identification);
				}
			}
		}
		/// <summary>
		/// Test connection keyed with identification.
		/// </summary>
		/// <returns>True when connected; otherwise false.</returns>
		public override bool IsConnected()
		{
			bool ret;
			lock (_connections)
			{
				ret = _connections.Contains(_identification);
			}
			return ret;
		}
		/// <summary>
		/// Does nothing.
		/// </summary>
		public override void Purge()
		{
		}
		/// <summary>
		/// Does nothing.
		/// </summary>
		public override void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout)
		{
			// Reads always report zero bytes and leave data untouched.
			bytesRead = 0;
		}
		/// <summary>
		/// Does nothing.
		/// </summary>
		public override void ReadOffset(ref byte[] data, int start, int maxBytesToRead, out int bytesRead, int timeout)
		{
			bytesRead = 0;
		}
		/// <summary>
		/// Does nothing.
		/// </summary>
		public override void Write(byte[] data, int bytesToWrite, out int bytesWritten, int timeout)
		{
			// Writes report every byte as written but send nothing.
			bytesWritten = bytesToWrite;
		}
		/// <summary>
		/// Does nothing.
		/// </summary>
		public override void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout)
		{
			bytesWritten = bytesToWrite;
		}

		/// <summary>
		/// Identify with this instances hashcode.
		/// </summary>
		public override int InternalID
		{
			get
			{
				// Based on GetHashCode, which is not guaranteed to be unique between instances.
				return this.GetHashCode();
			}
		}
		/// <summary>
		/// The innermost is null!
		/// </summary>
		public override Communication InnerCommunication
		{
			get
			{
				// A null here ends walks down the inner chain, such as the one in
				// IsWirelessConnection.
				return null;
			}
		}
		/// <summary>
		/// Returns current properties.
		/// </summary>
		/// <returns>A properties instance related to underlying communication.</returns>
		public override Properties GetProperties()
		{
			return _props;
		}
		/// <summary>
		/// Does nothing.
		/// </summary>
		public override void ApplyProperties(Properties props)
		{
		}
		/// <summary>
		/// See <see cref="Communication.Dispose"/> for more details.
		/// </summary>
		/// <param name="disposing">True when called from Dispose; otherwise false.</param>
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (!base.Disposed)
				{
					// Disposes the properties passed to the constructor, so the caller must not
					// use them afterwards.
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
	}
}
