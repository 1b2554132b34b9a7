/*
 * Presents an installed Windows printer as a device. Connect resolves the printer named in the
 * communication's WindowsPrinterProperties, records identity and version data, and checks through
 * WMI that the printer is online; only then does it mark the device connected. Connect,
 * Disconnect, IsAlive and the instance online check all lock Synchronizer, so they don't
 * interleave on one instance. Any failure inside Connect's try block resets the instance through
 * Disconnect before a DeviceConnectError is thrown, so a failed connect there leaves the same
 * state as a disconnect.
 */
using System;
using System.Reflection;
using System.Text;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Management;

using TorvoZo.Communications;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    public class WindowsPrinter : BaseDevice
    {
        private string _windowsPrinterName = string.Empty;

        public string WindowsPrinterName
        {
            get
            {
                return _windowsPrinterName;
            }
        }

        private WindowsPrinter()
        {
        }

        public WindowsPrinter(Communication comm)
            : base(comm)
        {
        }

        public override void Connect()
        {
            lock (Synchronizer)
            {
                // Calling Connect on a connected instance returns at once without re-checking the
                // printer.
                if (ConnectionState == ConnectionState.Connected)
                {
                    return;
                }

                // This check sits outside the try block, so a wrong properties type surfaces as
                // InvalidOperationException rather than DeviceConnectError, and Disconnect is not
                // called.
                var props = Communication.GetProperties() as WindowsPrinterProperties;
                if (props == null)
                {
                    throw new InvalidOperationException("WindowsPrinter.Connect() - properties type mismatch");
                }

                Trace.Write("WindowsPrinter.Connect() entered", TraceLevel.Call, "WindowsPrinter", "CDL");

                try
                {
                    var printerSettings = WindowsPrinterHelper.CreatePrinterSettings(props.PrinterName);
                    if (printerSettings == null)
                    {
                        throw new DeviceException(DeviceErrorCode.DeviceConnectError, "unknown printer name");
                    }

                    // The name is taken from the resolved settings, not from the properties, so it
                    // is the name that later online checks compare against.
                    string printerName = printerSettings.PrinterName;
                    WindowsPrinterHelper.CheckPrinterName(printerName);

                    _windowsPrinterName = printerName;

                    // The serial number is the CRC16 of the ASCII printer name in decimal, so the
                    // same name always yields the same serial number.
                    uint printerChecksum = CRC16.Compute(Encoding.ASCII.GetBytes(printerName));
                    string serialNumber = printerChecksum.ToString();
                    // Reports the version of the executing assembly, not of the printer.
                    Version deviceVersion = Assembly.GetExecutingAssembly().GetName().Version;

                    string description =
                        "\"" + printerName + "\"" +
                        " " +
                        "(" + "SKI370 Equivalent: " + props.Ski370EquivalentType + ")";

                    var diInfo = CreateTypeInformation();
                    ApplyVersionInformation(
                        printerName,
                        "WindowsPrinter",
                        string.Empty,
                        serialNumber,
                        deviceVersion,
                        DateTime.Now,
                        description,
                        diInfo,
                        false);

                    // The online check runs after version information is applied. If the printer
                    // is offline, the catch below calls Disconnect, which resets that information
                    // again.
                    bool online = IsPrinterOnline(printerName);

                    if (!online)
                    {
                        throw new DeviceException(DeviceErrorCode.DeviceError, "printer is off or offline");
                    }

                    SetDeviceState(DeviceState.Normal);
                    SetConnectionState(ConnectionState.Connected);
                }
                catch (Exception exc)
                {
                    Trace.WriteException("WindowsPrinter.Connect(): Error when trying to connect", exc, "WindowsPrinter", "CDL");

                    Disconnect();

                    // Every failure in the try block, including the DeviceExceptions thrown above,
                    // is rethrown as a new DeviceException with DeviceConnectError, with the
                    // caught exception passed along.
                    throw new DeviceException(DeviceErrorCode.DeviceConnectError, exc);
                }

                Trace.Write("WindowsPrinter.Connect() finished", TraceLevel.Call, "WindowsPrinter", "CDL");
            }
        }

        public override void Disconnect()
        {
            lock (Synchronizer)
            {
                Trace.Write("WindowsPrinter.Disconnect() entered", TraceLevel.Call, "WindowsPrinter", "CDL");

                // Exceptions during the reset are swallowed, so Connect's error path can call
                // Disconnect without replacing the original error.
                try
                {
                    _windowsPrinterName = string.Empty;

                    ResetVersionInformation();

                    SetDeviceState(DeviceState.Unknown);
                    SetConnectionState(ConnectionState.Disconnected);
                }
                catch (Exception)
                {
                }

                Trace.Write("WindowsPrinter.Disconnect() finished", TraceLevel.Call, "WindowsPrinter", "CDL");
            }
        }

        public override bool IsAlive()
        {
            bool alive = false;

            lock (Synchronizer)
            {
                // Without a serial number, the WMI query is skipped and the device reports not
                // alive.
                if (string.IsNullOrEmpty(this.SerialNumber) == false)
                {
                    alive = IsPrinterOnline(this.WindowsPrinterName);
                }
            }

            return alive;
        }

        public bool IsPrinterOnline()
        {
            bool isOnline;

            lock (Synchronizer)
            {
                isOnline = IsPrinterOnline(this.WindowsPrinterName);
            }

            return isOnline;
        }

        public static bool IsPrinterOnline(string printerName)
        {
            bool result = false;

            // A null or empty name returns false without a WMI query.
            if (!string.IsNullOrEmpty(printerName))
            {
                using (ManagementClass managementCls = new ManagementClass("Win32_Printer"))
                {
                    using (ManagementObjectCollection objCol = managementCls.GetInstances())
                    {
                        // Scans the Win32_Printer instances and stops at the first whose Name
                        // matches, ignoring case; if none matches, the result stays false.
                        foreach (ManagementObject mo in objCol)
                        {
                            // Each enumerated management object is disposed after it is inspected.
                            using (mo)
                            if (mo != null)
                            {
                                string name = mo["Name"].ToString();

                                // A matching printer counts as online only when WorkOffline is not
                                // "true" (compared case-insensitively) and PrinterStatus is not 7.
                                if (name.Equals(printerName, StringComparison.OrdinalIgnoreCase))
                                {
                                    // check if printer is not printing and it is online (=not offline)
                                    // printer status 7 = stopped printing
                                    if (mo["WorkOffline"].ToString().ToLower().Equals("true") || Convert.ToInt32(mo["PrinterStatus"], CultureInfo.InvariantCulture) == 7)
                                    {
                                        result = false;

                                        break;
                                    }
                                    else
                                    {
                                        result = true;

                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return result;
        }

        #region Overrides
        protected override DeviceTypeInformation CreateTypeInformation()
        {
            var props = Communication.GetProperties() as WindowsPrinterProperties;
            if (props == null)
            {
                throw new InvalidOperationException("properties type mismatch");
            }

            // The SKI370 equivalent type from the properties becomes the type description.
            string description = props.Ski370EquivalentType;

            return new DeviceTypeInformation("WindowsPrinter", "Main", description);
        }

        protected override IList<SerialNumberInfo> CreateSerialNumberInfoCollection()
        {
            List<SerialNumberInfo> list = new List<SerialNumberInfo>();

            list.Add(new SerialNumberInfo("WindowsPrinter", "Main", this.SerialNumber));

            return list;
        }

        protected override IList<VersionInfo> CreateVersionInfoCollection()
        {
            List<VersionInfo> list = new List<VersionInfo>();

            // With no DeviceType set, the version list is returned empty.
            if (!string.IsNullOrEmpty(this.DeviceType))
            {
                list.Add(new VersionInfo(this.DeviceType, "Main", string.Empty, "Appl", this.Version));
            }

            return list;
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (Disposed == false)
                {
                }
            }
            finally
            {
                // The base Dispose runs in finally, so it is reached even if the derived part
                // throws.
                base.Dispose(disposing);
            }
        }
        #endregion
    }
}
