using System;
using System.IO.Ports;

namespace TorvoZo.Communications
{
	/// <summary>
	/// Settings of a serial port.
	/// </summary>
	public class SerialProperties : Properties
	{
		public string PortName { get; set; }
		public EBaudrate Baudrate { get; set; }
		public EParity Parity { get; set; }
		public EDataBits DataBits { get; set; }
		public EStopBits StopBits { get; set; }
		public EFlowControl FlowControl { get; set; }

		public override string ToString()
		{
			return "SerialProperties/port=" + PortName + "/" + (int)Baudrate;
		}
	}

	/// <summary>
	/// A serial port (COMx, /dev/ttyX), read and written through System.IO.Ports.
	/// </summary>
	public class SerialCommunication : Communication
	{
		private SerialProperties _props;
		private SerialPort _port;

		public SerialCommunication(SerialProperties properties)
		{
			if (properties == null)
				throw new ArgumentNullException("properties");
			_props = properties;
		}

		public override string ToString()
		{
			return _props.ToString();
		}

		public override void Connect()
		{
			lock (this)
			{
				if (_port != null && _port.IsOpen)
					throw new CommunicationException("port already connected");
				_port = new SerialPort(_props.PortName, (int)_props.Baudrate,
					_props.Parity == EParity.Odd ? System.IO.Ports.Parity.Odd : _props.Parity == EParity.Even ? System.IO.Ports.Parity.Even : System.IO.Ports.Parity.None,
					(int)_props.DataBits,
					_props.StopBits == EStopBits.StopBits2 ? System.IO.Ports.StopBits.Two : System.IO.Ports.StopBits.One);
				_port.Handshake = _props.FlowControl == EFlowControl.HardwareFlowControl ? Handshake.RequestToSend
					: _props.FlowControl == EFlowControl.eFlowXonXoff ? Handshake.XOnXOff : Handshake.None;
				try
				{
					_port.Open();
				}
				catch (Exception e)
				{
					_port.Dispose();
					_port = null;
					throw new CommunicationException("cannot open " + _props.PortName, e);
				}
			}
		}

		public override void Disconnect()
		{
			lock (this)
			{
				if (_port != null)
				{
					_port.Close();
					_port.Dispose();
					_port = null;
				}
			}
		}

		public override bool IsConnected()
		{
			return _port != null && _port.IsOpen;
		}

		public override void Purge()
		{
			if (IsConnected())
			{
				_port.DiscardInBuffer();
				_port.DiscardOutBuffer();
			}
		}

		public override void Read(ref byte[] data, int maxBytesToRead, out int bytesRead, int timeout)
		{
			ReadOffset(ref data, 0, maxBytesToRead, out bytesRead, timeout);
		}

		public override void ReadOffset(ref byte[] data, int start, int maxBytesToRead, out int bytesRead, int timeout)
		{
			if (!IsConnected())
				throw new CommunicationException("not connected");
			_port.ReadTimeout = timeout <= 0 ? 1 : timeout;
			try
			{
				bytesRead = _port.Read(data, start, maxBytesToRead);
			}
			catch (TimeoutException)
			{
				bytesRead = 0;
			}
		}

		public override void Write(byte[] data, int bytesToWrite, out int bytesWritten, int timeout)
		{
			WriteOffset(data, 0, bytesToWrite, out bytesWritten, timeout);
		}

		public override void WriteOffset(byte[] data, int start, int bytesToWrite, out int bytesWritten, int timeout)
		{
			if (!IsConnected())
				throw new CommunicationException("not connected");
			_port.WriteTimeout = timeout <= 0 ? SerialPort.InfiniteTimeout : timeout;
			try
			{
				_port.Write(data, start, bytesToWrite);
			}
			catch (TimeoutException e)
			{
				throw new CommunicationException("write timeout on " + _props.PortName, e);
			}
			bytesWritten = bytesToWrite;
		}

		public override int InternalID
		{
			get { return GetHashCode(); }
		}

		public override Communication InnerCommunication
		{
			get { return null; }
		}

		public override Properties GetProperties()
		{
			return _props;
		}

		public override void ApplyProperties(Properties props)
		{
			SerialProperties serial = props as SerialProperties;
			if (serial == null)
				throw new ArgumentException("serial properties expected", "props");
			bool reconnect = IsConnected();
			if (reconnect)
				Disconnect();
			_props = serial;
			if (reconnect)
				Connect();
		}

		protected override void Dispose(bool disposing)
		{
			if (!Disposed)
				Disconnect();
			base.Dispose(disposing);
		}
	}
}
