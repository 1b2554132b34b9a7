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
		/// <summary>Size of the driver's receive buffer (SerialPort.ReadBufferSize); 0 keeps the default.</summary>
		public int InputBufferSize { get; set; }

		public override string ToString()
		{
			return "SerialProperties/port=" + PortName + "/" + (int)Baudrate;
		}
	}

	/// <summary>
	/// A serial port (COMx, /dev/ttyX), read and written through System.IO.Ports, where
	/// PortMap says it is on this machine. A PortName (or its place) of the form host:port reaches
	/// the device over TCP instead (a terminal server or a stand-in for the device).
	/// </summary>
	public class SerialCommunication : Communication
	{
		private SerialProperties _props;
		private SerialPort _port;
		private TcpCommunication _tcp;

		/// <summary>The TCP address in a PortName host:port, or null for a serial port.</summary>
		internal static TcpProperties TcpAddress(string portName)
		{
			int colon = portName == null ? -1 : portName.LastIndexOf(':');
			int port;
			if (colon <= 0 || !int.TryParse(portName.Substring(colon + 1), out port))
				return null;
			TcpProperties tcp = new TcpProperties();
			tcp.Server = portName.Substring(0, colon);
			tcp.Port = port;
			return tcp;
		}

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
				if (IsConnected())
					throw new CommunicationException("port already connected");
				string portName = PortMap.Resolve(_props.PortName);
				TcpProperties tcp = TcpAddress(portName);
				if (tcp != null)
				{
					_tcp = new TcpCommunication(tcp);
					try
					{
						_tcp.Connect();
					}
					catch (CommunicationException)
					{
						_tcp = null;
						throw;
					}
					return;
				}
				_port = new SerialPort(portName, (int)_props.Baudrate,
					_props.Parity == EParity.Odd ? System.IO.Ports.Parity.Odd : _props.Parity == EParity.Even ? System.IO.Ports.Parity.Even : System.IO.Ports.Parity.None,
					(int)_props.DataBits,
					_props.StopBits == EStopBits.StopBits2 ? System.IO.Ports.StopBits.Two : System.IO.Ports.StopBits.One);
				_port.Handshake = _props.FlowControl == EFlowControl.HardwareFlowControl ? Handshake.RequestToSend
					: _props.FlowControl == EFlowControl.eFlowXonXoff ? Handshake.XOnXOff : Handshake.None;
				if (_props.InputBufferSize > 0)
					_port.ReadBufferSize = _props.InputBufferSize;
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
				if (_tcp != null)
				{
					_tcp.Dispose();
					_tcp = null;
				}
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
			return _tcp != null ? _tcp.IsConnected() : _port != null && _port.IsOpen;
		}

		public override void Purge()
		{
			if (_tcp != null)
				_tcp.Purge();
			else if (IsConnected())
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
			if (_tcp != null)
			{
				_tcp.ReadOffset(ref data, start, maxBytesToRead, out bytesRead, timeout);
				return;
			}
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
			if (_tcp != null)
			{
				_tcp.WriteOffset(data, start, bytesToWrite, out bytesWritten, timeout);
				return;
			}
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
