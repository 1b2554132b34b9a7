using System;

namespace TorvoZo.Communications
{
	/// <summary>
	/// One layer of a communication stack: a port (serial, TCP, ...) or a protocol layer that
	/// frames the data of the layer beneath it (InnerCommunication).
	/// </summary>
	public abstract class Communication : IDisposable
	{
		private bool _disposed;

		protected bool Disposed
		{
			get { return _disposed; }
			set { _disposed = value; }
		}

		public abstract void Connect();
		public abstract void Disconnect();
		public abstract bool IsConnected();
		public abstract void Purge();
		public abstract void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout);
		public abstract void ReadOffset(ref byte[] data, int start, int maxBytesToRead, out int bytesRead, int timeout);
		public abstract void Write(byte[] data, int bytesToWrite, out int bytesWritten, int timeout);
		public abstract void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout);
		public abstract int InternalID { get; }
		public abstract Communication InnerCommunication { get; }
		public abstract Properties GetProperties();
		public abstract void ApplyProperties(Properties props);

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
			_disposed = true;
		}
	}

	/// <summary>
	/// Settings of a communication layer.
	/// </summary>
	public abstract class Properties : IDisposable
	{
		private bool _disposed;

		protected bool Disposed
		{
			get { return _disposed; }
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
			_disposed = true;
		}
	}

	/// <summary>
	/// A communication layer failed (port not there, time out, broken frame ...).
	/// </summary>
	[Serializable]
	public class CommunicationException : Exception
	{
		public CommunicationException()
		{
		}

		public CommunicationException(string message) : base(message)
		{
		}

		public CommunicationException(string message, Exception innerException) : base(message, innerException)
		{
		}
	}

	public enum EBaudrate
	{
		Baud9600 = 9600,
		x9600 = Baud9600,
		Baud19200 = 19200,
		BAUD_19200 = Baud19200,
		BD19200 = Baud19200,
		Baud38400 = 38400,
		b38400 = Baud38400,
		Baud57600 = 57600,
		Baud115200 = 115200,
		BR_115200 = Baud115200,
		eBaudrate115200 = Baud115200
	}

	public enum EParity
	{
		None = 0,
		PA_NoParity = None,
		eParityNo = None,
		Odd = 1,
		Even = 2
	}

	public enum EDataBits
	{
		Bits7 = 7,
		Bits8 = 8,
		DB_8 = Bits8,
		DataBits8 = Bits8,
		b8 = Bits8,
		eDataBits8 = Bits8,
		x8 = Bits8
	}

	public enum EStopBits
	{
		StopBits1 = 0,
		One = StopBits1,
		SB_One = StopBits1,
		eStopBits1 = StopBits1,
		StopBits2 = 1
	}

	public enum EFlowControl
	{
		NoFlowControl = 0,
		HardwareFlowControl = 1,
		FC_Hardware = HardwareFlowControl,
		Rts = HardwareFlowControl,
		RS232 = HardwareFlowControl,
		eFlowXonXoff = 2
	}

	public enum ETorvoZoTcpProtocolShutdownMode
	{
		Never = 0,
		AfterAnswer = 1
	}
}
