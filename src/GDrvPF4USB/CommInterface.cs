using System;
using System.IO;
using System.IO.Ports;
using System.Net.Sockets;
using System.Threading;
using GDevice;

namespace GDrvPF4USB
{
  internal delegate void ConnectedEventHandler();

  internal delegate bool DelegatePrintImage(PrintImageParam param);

  /// <summary>
  /// The link to the printer. It opens on the first send or read and raises Connected each time it
  /// has (re)opened; a failed send closes it, so the next call opens it again.
  /// </summary>
  internal abstract class CommInterface : IDisposable {
    public event ConnectedEventHandler Connected;

    protected abstract Stream Open();
    /// <summary>Reads what has come within the timeout (ms) into the buffer; 0 when nothing came.</summary>
    protected abstract int ReadSome(byte[] buffer,int timeout);
    Stream _stream;

    Stream Link {
      get {
        if(_stream == null) {
          _stream = Open();
          if(Connected != null)
            Connected();
        }
        return _stream;
      }
    }

    public void SendData(byte[] data) {
      try {
        Link.Write(data,0,data.Length);
        Link.Flush();
      }
      catch {
        Close();
        throw;
      }
    }

    /// <summary>
    /// The bytes that came within the timeout (ms), the wait ending once some have come and no more
    /// follow; empty when none came.
    /// </summary>
    public byte[] ReadData(int timeout) {
      Stream link = Link;
      MemoryStream received = new MemoryStream();
      byte[] buffer = new byte[1024];
      int n = ReadSome(buffer,timeout);
      while(n > 0) {
        received.Write(buffer,0,n);
        n = ReadSome(buffer,50);
      }
      return received.ToArray();
    }

    public void Purge() {
      byte[] buffer = new byte[1024];
      if(_stream != null)
        while(ReadSome(buffer,0) > 0) {
        }
    }

    protected virtual void Close() {
      if(_stream != null)
        _stream.Dispose();
      _stream = null;
    }

    public void Dispose() {
      Close();
    }
  }

  /// <summary>
  /// A USB printer, through its printer device (/dev/usb/lpN): the path given, or else the one
  /// whose USB vendor and product ids match.
  /// </summary>
  internal class USBComm : CommInterface {
    readonly ushort _vendorId, _productId;
    readonly string _devicePath;
    FileStream _device;

    public USBComm(ushort vendorId,ushort productId,string devicePath) {
      _vendorId = vendorId;
      _productId = productId;
      _devicePath = devicePath;
    }

    protected override Stream Open() {
      string path = _devicePath;
      if(string.IsNullOrEmpty(path))
        foreach(string lp in Directory.GetDirectories("/sys/class/usbmisc","lp*")) {
          string usb = Path.Combine(lp,"device/..");
          if(File.Exists(Path.Combine(usb,"idVendor"))
              && Convert.ToUInt16(File.ReadAllText(Path.Combine(usb,"idVendor")).Trim(),16) == _vendorId
              && Convert.ToUInt16(File.ReadAllText(Path.Combine(usb,"idProduct")).Trim(),16) == _productId)
            path = "/dev/usb/" + Path.GetFileName(lp);
        }
      if(path == null)
        throw new IOException(string.Format("no USB printer {0:X4}:{1:X4}",_vendorId,_productId));
      _device = new FileStream(path,FileMode.Open,FileAccess.ReadWrite);
      return _device;
    }

    // A printer device tells no count of waiting bytes and its read waits for data, so a read is
    // left pending across calls until something comes.
    IAsyncResult _pending;
    readonly byte[] _pendingBuffer = new byte[1024];

    protected override int ReadSome(byte[] buffer,int timeout) {
      if(_pending == null)
        _pending = _device.BeginRead(_pendingBuffer,0,_pendingBuffer.Length,null,null);
      if(!_pending.AsyncWaitHandle.WaitOne(timeout))
        return 0;
      int n = _device.EndRead(_pending);
      _pending = null;
      Array.Copy(_pendingBuffer,buffer,n);
      return n;
    }

    protected override void Close() {
      base.Close();
      _pending = null;
    }
  }

  /// <summary>
  /// A printer on a serial port (COMn, /dev/ttyX) or on a TCP port ("host:port"), as its Param
  /// says, the port where the port settings place it (TorvoZo.Communications.PortMap).
  /// </summary>
  internal class SerialComm : CommInterface {
    readonly string _portName;
    readonly GSerialPortSettings _settings;
    SerialPort _port;
    TcpClient _client;

    public SerialComm(string portName,GSerialPortSettings settings) {
      _portName = portName;
      _settings = settings;
    }

    protected override Stream Open() {
      string portName = TorvoZo.Communications.PortMap.Resolve(_portName);
      int colon = portName.LastIndexOf(':');
      int tcpPort;
      if(colon > 0 && int.TryParse(portName.Substring(colon + 1),out tcpPort)) {
        _client = new TcpClient(portName.Substring(0,colon),tcpPort);
        return _client.GetStream();
      }
      _port = new SerialPort(portName,_settings.BaudRate,_settings.Parity,_settings.DataBits,_settings.StopBits);
      _port.Open();
      return _port.BaseStream;
    }

    protected override int ReadSome(byte[] buffer,int timeout) {
      DateTime end = DateTime.Now.AddMilliseconds(timeout);
      int available;
      while((available = _client != null ? _client.Available : _port.BytesToRead) == 0 && DateTime.Now < end)
        Thread.Sleep(10);
      if(available == 0)
        return 0;
      return (_client != null ? (Stream)_client.GetStream() : _port.BaseStream).Read(buffer,0,Math.Min(buffer.Length,available));
    }

    protected override void Close() {
      base.Close();
      if(_client != null)
        _client.Close();
      if(_port != null)
        _port.Close();
      _client = null;
      _port = null;
    }
  }
}
