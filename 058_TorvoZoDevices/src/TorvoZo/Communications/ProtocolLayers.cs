using System;

namespace TorvoZo.Communications
{
	/// <summary>
	/// A protocol layer over an inner communication. Connecting, purging and the properties go
	/// to the inner layer. The frame formats of these protocols are not part of this build, so
	/// reading and writing through the layer fail with a CommunicationException.
	/// </summary>
	public abstract class ProtocolLayerCommunication : Communication
	{
		private readonly Communication _inner;

		protected ProtocolLayerCommunication(Communication inner)
		{
			if (inner == null)
				throw new ArgumentNullException("inner");
			_inner = inner;
		}

		public override void Connect()
		{
			_inner.Connect();
		}

		public override void Disconnect()
		{
			_inner.Disconnect();
		}

		public override bool IsConnected()
		{
			return _inner.IsConnected();
		}

		public override void Purge()
		{
			_inner.Purge();
		}

		public override void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout)
		{
			throw new CommunicationException(GetType().Name + " framing not available");
		}

		public override void ReadOffset(ref byte[] data, int start, int maxBytesToRead, out int bytesRead, int timeout)
		{
			throw new CommunicationException(GetType().Name + " framing not available");
		}

		public override void Write(byte[] data, int bytesToWrite, out int bytesWritten, int timeout)
		{
			throw new CommunicationException(GetType().Name + " framing not available");
		}

		public override void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout)
		{
			throw new CommunicationException(GetType().Name + " framing not available");
		}

		public override int InternalID
		{
			get { return GetHashCode(); }
		}

		public override Communication InnerCommunication
		{
			get { return _inner; }
		}

		public override Properties GetProperties()
		{
			return _inner.GetProperties();
		}

		public override void ApplyProperties(Properties props)
		{
			_inner.ApplyProperties(props);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && !Disposed)
				_inner.Dispose();
			base.Dispose(disposing);
		}
	}

	/// <summary>SIO 450 simple protocol (ticket reader family, serial).</summary>
	public class TorvoZoSIO450SimpleProtocol : ProtocolLayerCommunication
	{
		public TorvoZoSIO450SimpleProtocol(Communication inner) : base(inner) { }
	}

	/// <summary>KeyDetector protocol (KeyDetector Duo, serial).</summary>
	public class TorvoZoKeyDetectorProtocol : ProtocolLayerCommunication
	{
		public TorvoZoKeyDetectorProtocol(Communication inner) : base(inner) { }
	}

	/// <summary>TorvoZo USB device protocol (Co460 coders).</summary>
	public class TorvoZoUsbDeviceProtocol : ProtocolLayerCommunication
	{
		public TorvoZoUsbDeviceProtocol(Communication inner) : base(inner) { }
	}

	/// <summary>TorvoZo security protocol over a device protocol.</summary>
	public class TorvoZoSecurityProtocol : ProtocolLayerCommunication
	{
		public TorvoZoSecurityProtocol(Communication inner) : base(inner) { }
	}
}
