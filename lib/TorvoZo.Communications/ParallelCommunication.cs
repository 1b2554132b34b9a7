using System;
using System.IO;

namespace TorvoZo.Communications
{
	/// <summary>Status lines of a parallel port.</summary>
	[Flags]
	public enum EParallelPortStatus
	{
		None = 0x00,
		/// <summary>Set while the device still takes data.</summary>
		CommunicationEnd = 0x01
	}

	/// <summary>
	/// Settings of a parallel port.
	/// </summary>
	public class ParallelProperties : Properties
	{
		public string PortName { get; set; }
		public int ReadTimeInterval { get; set; }

		public override string ToString()
		{
			return "ParallelProperties/port=" + PortName;
		}
	}

	/// <summary>
	/// A parallel printer port (LPTx, /dev/lpX), written as a file. The port sends nothing back,
	/// so reads return no bytes; its status lines can't be read through a file. A PortName of the
	/// form host:port (or a port that PortMap places there) reaches a bidirectional device over TCP
	/// instead (a stand-in for the device).
	/// </summary>
	public class ParallelCommunication : Communication
	{
		private ParallelProperties _props;
		private FileStream _port;
		private TcpCommunication _tcp;

		public ParallelCommunication(ParallelProperties properties)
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
			if (IsConnected())
				return;
			string portName = PortMap.Resolve(_props.PortName);
			TcpProperties tcp = SerialCommunication.TcpAddress(portName);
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
			try
			{
				_port = new FileStream(portName, FileMode.Open, FileAccess.Write);
			}
			catch (Exception e)
			{
				_port = null;
				throw new CommunicationException("cannot open " + _props.PortName, e);
			}
		}

		public override void Disconnect()
		{
			if (_tcp != null)
			{
				_tcp.Dispose();
				_tcp = null;
			}
			if (_port != null)
			{
				_port.Close();
				_port = null;
			}
		}

		public override bool IsConnected()
		{
			return _tcp != null ? _tcp.IsConnected() : _port != null;
		}

		public override void Purge()
		{
			if (_tcp != null)
				_tcp.Purge();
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
			bytesRead = 0;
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
			_port.Write(data, start, bytesToWrite);
			_port.Flush();
			bytesWritten = bytesToWrite;
		}

		/// <summary>
		/// The status lines of the port; a port opened as a file has none to read. A device over TCP
		/// has taken what was written once the write has returned.
		/// </summary>
		public EParallelPortStatus GetPortStatus()
		{
			if (_tcp != null)
				return EParallelPortStatus.None;
			throw new CommunicationException("status lines of " + _props.PortName + " can't be read");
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
			ParallelProperties parallel = props as ParallelProperties;
			if (parallel == null)
				throw new ArgumentException("parallel properties expected", "props");
			bool reconnect = IsConnected();
			if (reconnect)
				Disconnect();
			_props = parallel;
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
