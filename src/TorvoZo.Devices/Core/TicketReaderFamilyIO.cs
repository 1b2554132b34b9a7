using System;
using TorvoZo.Communications;

namespace TorvoZo.Devices
{
	/// <summary>
	/// Message channel of the ticket reader family (and of the Co460 coders). The protocol layer
	/// of the communication stack (SIO 450, USB device protocol) frames each message, and
	/// addresses and acknowledges it where the protocol does, so a message here is the bare
	/// command or response.
	/// </summary>
	public class TicketReaderFamilyIO : IBll4MessageCommunication
	{
		private Communication _comm;

		public TicketReaderFamilyIO(Communication comm)
		{
			if (comm == null)
				throw new ArgumentNullException("comm", "The specified communication instance must not be null!");
			_comm = comm;
		}

		public byte[] SendMessage(byte[] message, int length, int timeout)
		{
			WriteMessage(message, length, 2500);
			return ReadMessage(timeout);
		}

		public void WriteMessage(byte[] message, int length, int timeout)
		{
			int writeLength = 0;
			_comm.Write(message, length, out writeLength, timeout);
			if (writeLength != length)
				throw new DeviceException(DeviceErrorCode.MessageWriteError);
		}

		public byte[] ReadMessage(int timeout)
		{
			int readLength = 0;
			byte[] buffer = new byte[512];
			_comm.Read(ref buffer, buffer.Length, out readLength, timeout);
			if (readLength == 0)
				throw new DeviceException(DeviceErrorCode.MessageReadError);
			byte[] resp = new byte[readLength];
			Array.Copy(buffer, 0, resp, 0, readLength);
			return resp;
		}

		/// <summary>The protocol layer has acknowledged the message already.</summary>
		public void ReadAck()
		{
		}

		/// <summary>The protocol layer has acknowledged the message already.</summary>
		public void ReadAck(int retryMax, int timeout)
		{
		}

		/// <summary>The protocol layer acknowledges each message itself.</summary>
		public void WriteAck()
		{
		}
	}
}
