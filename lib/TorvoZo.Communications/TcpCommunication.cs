using System;
using System.IO;
using System.Net.Sockets;

namespace TorvoZo.Communications
{
	/// <summary>
	/// Address of a TCP peer.
	/// </summary>
	public class TcpProperties : Properties
	{
		public string Server { get; set; }
		public int Port { get; set; }
		public int ConnectTimeout { get; set; }

		public override string ToString()
		{
			return "TcpProperties/" + Server + ":" + Port;
		}
	}

	/// <summary>
	/// A TCP client connection.
	/// </summary>
	public class TcpCommunication : Communication
	{
		private TcpProperties _props;
		private TcpClient _client;
		private NetworkStream _stream;

		public TcpCommunication(TcpProperties properties)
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
				if (_client != null)
					throw new CommunicationException("port already connected");
				TcpClient client = new TcpClient();
				try
				{
					IAsyncResult ar = client.BeginConnect(_props.Server, _props.Port, null, null);
					if (!ar.AsyncWaitHandle.WaitOne(_props.ConnectTimeout > 0 ? _props.ConnectTimeout : 5000))
						throw new CommunicationException("connect timeout " + _props.Server + ":" + _props.Port);
					client.EndConnect(ar);
				}
				catch (SocketException e)
				{
					client.Close();
					throw new CommunicationException("cannot connect " + _props.Server + ":" + _props.Port, e);
				}
				_client = client;
				_stream = client.GetStream();
			}
		}

		public override void Disconnect()
		{
			lock (this)
			{
				if (_client != null)
				{
					_client.Close();
					_client = null;
					_stream = null;
				}
			}
		}

		public override bool IsConnected()
		{
			return _client != null && _client.Connected;
		}

		public override void Purge()
		{
			if (IsConnected())
			{
				byte[] buffer = new byte[256];
				while (_stream.DataAvailable)
					_stream.Read(buffer, 0, buffer.Length);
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
			_stream.ReadTimeout = timeout <= 0 ? 1 : timeout;
			try
			{
				bytesRead = _stream.Read(data, start, maxBytesToRead);
			}
			catch (IOException)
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
			try
			{
				_stream.Write(data, start, bytesToWrite);
			}
			catch (IOException e)
			{
				throw new CommunicationException("write failed on " + _props, e);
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
			TcpProperties tcp = props as TcpProperties;
			if (tcp == null)
				throw new ArgumentException("tcp properties expected", "props");
			_props = tcp;
		}

		protected override void Dispose(bool disposing)
		{
			if (!Disposed)
				Disconnect();
			base.Dispose(disposing);
		}
	}
}
