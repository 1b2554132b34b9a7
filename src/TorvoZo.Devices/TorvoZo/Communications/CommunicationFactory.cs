using System;
using System.Collections.ObjectModel;

namespace TorvoZo.Communications
{
	/// <summary>
	/// The communication layers of a device, listed from the transport up (e.g. serial port,
	/// then device protocol, then security layer).
	/// </summary>
	[Serializable]
	public class CommunicationConfigCollection : Collection<CommunicationConfig>
	{
	}

	/// <summary>
	/// Builds the communication stack of a device from its layer configurations.
	/// </summary>
	public static class CommunicationFactory
	{
		/// <summary>
		/// Creates the stack for the given layers, transport first. Returns null for no layers.
		/// </summary>
		public static Communication CreateCommunicationStack(CommunicationConfigCollection configs)
		{
			if (configs == null || configs.Count == 0)
			{
				return null;
			}
			CommunicationConfig[] layers = new CommunicationConfig[configs.Count];
			configs.CopyTo(layers, 0);
			return CreateCommunicationStack(layers);
		}

		/// <summary>
		/// Creates the stack for the given layers, transport first.
		/// </summary>
		public static Communication CreateCommunicationStack(params CommunicationConfig[] configs)
		{
			if (configs == null || configs.Length == 0)
			{
				return null;
			}
			Communication comm = CreateTransport(configs[0]);
			for (int i = 1; i < configs.Length; i++)
			{
				comm = CreateProtocolLayer(configs[i], comm);
			}
			return comm;
		}

		private static Communication CreateProtocolLayer(CommunicationConfig config, Communication inner)
		{
			if (config is TorvoZoSIO450SimpleProtocolConfig)
				return new TorvoZoSIO450SimpleProtocol(inner, (TorvoZoSIO450SimpleProtocolConfig)config);
			if (config is TorvoZoKeyDetectorProtocolConfig)
				return new TorvoZoKeyDetectorProtocol(inner);
			if (config is TorvoZoUsbDeviceProtocolConfig)
				return new TorvoZoUsbDeviceProtocol(inner);
			if (config is TorvoZoSecurityProtocolConfig)
				return new TorvoZoSecurityProtocol(inner);
			throw new CommunicationException("communication layer not available: " + config.GetType().Name);
		}

		private static Communication CreateTransport(CommunicationConfig config)
		{
			SerialCommunicationConfig serialConfig = config as SerialCommunicationConfig;
			if (serialConfig != null)
			{
				SerialProperties props = new SerialProperties();
				props.PortName = serialConfig.PortName;
				props.Baudrate = serialConfig.Baudrate;
				props.Parity = serialConfig.Parity;
				props.DataBits = serialConfig.DataBits;
				props.StopBits = serialConfig.StopBits;
				props.FlowControl = serialConfig.FlowControl;
				return new SerialCommunication(props);
			}
			TcpCommunicationConfig tcpConfig = config as TcpCommunicationConfig;
			if (tcpConfig != null)
			{
				TcpProperties props = new TcpProperties();
				props.Server = tcpConfig.Server;
				props.Port = tcpConfig.Port;
				props.ConnectTimeout = tcpConfig.ConnectTimeout;
				return new TcpCommunication(props);
			}
			ParallelCommunicationConfig parallelConfig = config as ParallelCommunicationConfig;
			if (parallelConfig != null)
			{
				ParallelProperties props = new ParallelProperties();
				props.PortName = parallelConfig.PortName;
				props.ReadTimeInterval = parallelConfig.ReadTimeInterval;
				return new ParallelCommunication(props);
			}
			// No USB driver of the devices can be had here: a device whose serial number is
			// host:port, or that PortMap places there (a stand-in for it), is reached over TCP.
			UsbCommunicationConfig usbConfig = config as UsbCommunicationConfig;
			if (usbConfig != null)
			{
				string address = PortMap.Resolve(usbConfig.DeviceSerialNumber) ?? "";
				int colon = address.LastIndexOf(':');
				int port;
				if (colon <= 0 || !int.TryParse(address.Substring(colon + 1), out port))
					throw new CommunicationException("USB device '" + address + "' can't be reached on this machine");
				TcpProperties props = new TcpProperties();
				props.Server = address.Substring(0, colon);
				props.Port = port;
				return new TcpCommunication(props);
			}
			DummyCommunicationConfig dummyConfig = config as DummyCommunicationConfig;
			if (dummyConfig != null)
			{
				return new DummyCommunication(new DummyProperties(dummyConfig.Identification));
			}
			EvolisCommunicationConfig evolisConfig = config as EvolisCommunicationConfig;
			if (evolisConfig != null)
			{
				return new EvolisCommunication(new EvolisProperties(evolisConfig.PrinterName));
			}
			WindowsPrinterCommunicationConfig printerConfig = config as WindowsPrinterCommunicationConfig;
			if (printerConfig != null)
			{
				return new WindowsPrinterCommunication(new WindowsPrinterProperties(printerConfig.PrinterName));
			}
			throw new CommunicationException("communication transport not available: " + config.GetType().Name);
		}
	}
}
