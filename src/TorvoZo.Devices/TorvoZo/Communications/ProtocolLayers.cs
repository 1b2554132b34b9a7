using System;

namespace TorvoZo.Communications
{
	/// <summary>
	/// A protocol layer over an inner communication. Connecting, purging and the properties go
	/// to the inner layer. Each Write sends one message as a frame, each Read returns the payload
	/// of one received frame: US (0x1F), the bytes as hex chars (two per byte, high nibble first),
	/// the inverted low byte of the sum of those chars as two hex chars, EOT (0x04).
	/// </summary>
	public abstract class ProtocolLayerCommunication : Communication
	{
		private const byte US = 0x1F;
		private const byte EOT = 0x04;
		private const string HexChars = "0123456789ABCDEF";

		private readonly Communication _inner;
		private readonly System.Collections.Generic.List<byte> _received = new System.Collections.Generic.List<byte>();

		protected ProtocolLayerCommunication(Communication inner)
		{
			if (inner == null)
				throw new ArgumentNullException("inner");
			_inner = inner;
		}

		public override void Connect()
		{
			_received.Clear();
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
			_received.Clear();
			_inner.Purge();
		}

		public override void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout)
		{
			ReadOffset(ref data, 0, maxBytesToRead, out bytesRead, timeout);
		}

		public override void ReadOffset(ref byte[] data, int start, int maxBytesToRead, out int bytesRead, int timeout)
		{
			byte[] message = ReadMessage(timeout);
			bytesRead = message == null ? 0 : Math.Min(message.Length, maxBytesToRead);
			if (bytesRead > 0)
				Array.Copy(message, 0, data, start, bytesRead);
		}

		public override void Write(byte[] data, int bytesToWrite, out int bytesWritten, int timeout)
		{
			WriteOffset(data, 0, bytesToWrite, out bytesWritten, timeout);
		}

		public override void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout)
		{
			byte[] message = new byte[bytesToWrite];
			Array.Copy(data, start, message, 0, bytesToWrite);
			WriteMessage(message, timeout);
			bytesWritten = bytesToWrite;
		}

		/// <summary>Sends one message; a protocol with addresses or acknowledgements adds them here.</summary>
		protected virtual void WriteMessage(byte[] message, int timeout)
		{
			WriteFrame(message, timeout);
		}

		/// <summary>The next message, or null when none came within the timeout.</summary>
		protected virtual byte[] ReadMessage(int timeout)
		{
			return ReadFrame(timeout);
		}

		protected void WriteFrame(byte[] payload, int timeout)
		{
			byte[] frame = new byte[payload.Length * 2 + 4];
			int index = 0;
			byte sum = 0;
			frame[index++] = US;
			foreach (byte b in payload)
			{
				sum += frame[index++] = (byte)HexChars[b >> 4];
				sum += frame[index++] = (byte)HexChars[b & 0x0F];
			}
			sum = (byte)~sum;
			frame[index++] = (byte)HexChars[sum >> 4];
			frame[index++] = (byte)HexChars[sum & 0x0F];
			frame[index] = EOT;
			int written;
			_inner.Write(frame, frame.Length, out written, timeout);
			if (written != frame.Length)
				throw new CommunicationException("frame not written completely");
		}

		/// <summary>
		/// Reads until a whole frame is there and returns its payload; frames with a wrong length or
		/// checksum are dropped. Bytes after the frame stay for the next call.
		/// </summary>
		protected byte[] ReadFrame(int timeout)
		{
			DateTime start = DateTime.Now;
			while (true)
			{
				byte[] payload = TakeFrame();
				if (payload != null)
					return payload;
				int remaining = timeout - (int)(DateTime.Now - start).TotalMilliseconds;
				if (remaining <= 0)
					return null;
				byte[] buffer = new byte[512];
				int read;
				_inner.Read(ref buffer, buffer.Length, out read, remaining);
				for (int i = 0; i < read; i++)
					_received.Add(buffer[i]);
			}
		}

		private byte[] TakeFrame()
		{
			while (true)
			{
				int begin = _received.IndexOf(US);
				if (begin < 0)
				{
					_received.Clear();
					return null;
				}
				int end = _received.IndexOf(EOT, begin);
				if (end < 0)
				{
					_received.RemoveRange(0, begin);
					return null;
				}
				byte[] payload = Decode(_received.GetRange(begin + 1, end - begin - 1));
				_received.RemoveRange(0, end + 1);
				if (payload != null)
					return payload;
			}
		}

		private static byte[] Decode(System.Collections.Generic.List<byte> chars)
		{
			if (chars.Count < 2 || chars.Count % 2 != 0)
				return null;
			byte sum = 0;
			for (int i = 0; i < chars.Count - 2; i++)
				sum += chars[i];
			byte[] bytes = new byte[chars.Count / 2];
			for (int i = 0; i < bytes.Length; i++)
			{
				int high = HexChars.IndexOf((char)chars[2 * i]);
				int low = HexChars.IndexOf((char)chars[2 * i + 1]);
				if (high < 0 || low < 0)
					return null;
				bytes[i] = (byte)((high << 4) | low);
			}
			if (bytes[bytes.Length - 1] != (byte)~sum)
				return null;
			byte[] payload = new byte[bytes.Length - 1];
			Array.Copy(bytes, payload, payload.Length);
			return payload;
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

	/// <summary>
	/// SIO 450 simple protocol (ticket reader family, serial): each frame's payload starts with the
	/// sender's and the receiver's id; every message is acknowledged with a message 'Q'.
	/// </summary>
	public class TorvoZoSIO450SimpleProtocol : ProtocolLayerCommunication
	{
		private const byte Ack = 0x51;
		private readonly byte _hostId;
		private readonly byte _deviceId;

		public TorvoZoSIO450SimpleProtocol(Communication inner, TorvoZoSIO450SimpleProtocolConfig config) : base(inner)
		{
			_hostId = config.HostId;
			_deviceId = config.DeviceId;
		}

		protected override void WriteMessage(byte[] message, int timeout)
		{
			Send(message, timeout);
			DateTime start = DateTime.Now;
			byte[] ack;
			do
			{
				ack = ReadFrame(Math.Max(1, timeout - (int)(DateTime.Now - start).TotalMilliseconds));
				if (ack == null)
					throw new CommunicationException("no acknowledgement from device " + _deviceId);
			} while (!(ack.Length == 3 && ack[2] == Ack));
		}

		protected override byte[] ReadMessage(int timeout)
		{
			DateTime start = DateTime.Now;
			while (true)
			{
				byte[] frame = ReadFrame(Math.Max(1, timeout - (int)(DateTime.Now - start).TotalMilliseconds));
				if (frame == null)
					return null;
				if (frame.Length < 3 || frame[2] == Ack)
					continue;
				Send(new byte[] { Ack }, timeout);
				byte[] message = new byte[frame.Length - 2];
				Array.Copy(frame, 2, message, 0, message.Length);
				return message;
			}
		}

		private void Send(byte[] message, int timeout)
		{
			byte[] payload = new byte[message.Length + 2];
			payload[0] = _hostId;
			payload[1] = _deviceId;
			message.CopyTo(payload, 2);
			WriteFrame(payload, timeout);
		}
	}

	/// <summary>KeyDetector protocol (KeyDetector Duo, serial); address and acknowledgement are the caller's.</summary>
	public class TorvoZoKeyDetectorProtocol : ProtocolLayerCommunication
	{
		public TorvoZoKeyDetectorProtocol(Communication inner) : base(inner) { }
	}

	/// <summary>TorvoZo USB device protocol (Co460 coders).</summary>
	public class TorvoZoUsbDeviceProtocol : ProtocolLayerCommunication
	{
		public TorvoZoUsbDeviceProtocol(Communication inner) : base(inner) { }
	}

	/// <summary>
	/// TorvoZo security protocol over a device protocol. No session keys can be had here, so the
	/// messages pass to the device protocol as they are.
	/// </summary>
	public class TorvoZoSecurityProtocol : ProtocolLayerCommunication
	{
		public TorvoZoSecurityProtocol(Communication inner) : base(inner) { }

		public override void ReadOffset(ref byte[] data, int start, int maxBytesToRead, out int bytesRead, int timeout)
		{
			InnerCommunication.ReadOffset(ref data, start, maxBytesToRead, out bytesRead, timeout);
		}

		public override void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout)
		{
			InnerCommunication.WriteOffset(data, start, bytesToWrite, out bytesWritten, timeout);
		}
	}
}
