#region using statements

using System;
using System.Collections.Generic;
using System.IO.Ports;
using TorvoZo.Diagnostics;

#endregion

namespace TorvoZo.Devices
{
  #region DeviceDetector

  /// <summary>
  /// Provides helpers for auto-detecting devices.
  /// </summary> 
  public static class DeviceDetector
  {
    #region DetectKeyDetectorDuoDevicePort

    /// <summary>
    /// Try to detect a KeyDetector DUO device, which can be attached to one
    /// of the serial ports supplied by the caller. If a KeyDetector
    /// DUO is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectKeyDetectorDuoDevicePort()
    {
      // Get all the port names
      string[] portNames = SerialPort.GetPortNames();

      // Delegate
      return DetectKeyDetectorDuoDevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a KeyDetector DUO device, which can be attached to one
    /// of the serial ports supplied by the caller. If a KeyDetector
    /// DUO is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectKeyDetectorDuoDevicePort(
      string[] portNames)
    {
      // Delegate
      return DetectKeyDetectorDuoDevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a KeyDetector DUO device, which can be attached to one
    /// of the serial ports supplied by the caller. If a KeyDetector
    /// DUO is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <param name="preferredPortName">
    /// The preferredPort is tried before the others, even when the 
    /// others are listed first in the parameter portNames.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectKeyDetectorDuoDevicePort(
      string[] portNames,
      string preferredPortName)
    {
      #region Preconditions
      // A null list throws; an empty list still tries the preferred port, and then returns null.
      if (portNames == null)
      {
        throw new ArgumentNullException("portNames");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectKeyDetectorDuoDevicePort() entered: " +
        "looking for any attached KeydetectorDUO devices ...",
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // Measure time
      DateTime time = DateTime.Now;

      // Try the preferred port first
      if (!string.IsNullOrEmpty(preferredPortName))
      {
        // The preferred port is probed first. If it fails and also appears in portNames, the loop
        // probes it a second time.
        foundAt = DetectKeyDetectorDuoDevicePortImpl(preferredPortName);
      }

      // Did not find it yet?
      if (string.IsNullOrEmpty(foundAt))
      {
        // Iterate all available port names
        foreach (var portName in portNames)
        {
          // Test port for KeyDetector device
          foundAt = DetectKeyDetectorDuoDevicePortImpl(portName);

          // Check if device was found
          if (!string.IsNullOrEmpty(foundAt))
          {
            // The first port that connects wins and later ports are never opened. With two
            // devices, only the earlier one in array order is reported.
            break;
          }
        }
      }

      // Trace elapsed time
      TimeSpan elapsed = DateTime.Now - time;
      // The elapsed time covers every probe made, including the preferred port, and each probe
      // opens and closes a port.
      Trace.Write("DeviceDetector.DetectKeyDetectorDuoDevicePort() " +
        "finished: elapsed time is " + elapsed.TotalMilliseconds,
        TraceLevel.Verbose,
        "Device", "CDL");

      // foundAt is either null or one of the given names, returned unchanged.
      if (string.IsNullOrEmpty(foundAt))
      {
        Trace.Write("DeviceDetector.DetectKeyDetectorDuoDevicePort() " +
          "finished: no device detected",
          TraceLevel.API, "Device", "CDL");
      }
      else
      {
        Trace.Write("DeviceDetector.DetectKeyDetectorDuoDevicePort() " +
          "finished: KeyDetector DUO detected at " + foundAt,
          TraceLevel.API, "Device", "CDL");
      }

      // Return result
      return foundAt;
    }


    /// <summary>
    /// Detect a KeyDetector DUO device, which can be attached to one
    /// of the serial ports supplied by the caller. If the KeyDetector
    /// DUO is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portName">
    /// Defines port name to check for KeyDetector DUO device.
    /// </param>
    /// <returns>
    /// Returns the port name, if expected device was found, null otherwise.
    /// </returns>
    private static string DetectKeyDetectorDuoDevicePortImpl(string portName)
    {
      #region Preconditions
      // A null entry in portNames throws here. The caller does not catch it, so the whole scan
      // stops instead of skipping that entry.
      if (portName == null)
      {
        throw new ArgumentNullException("portName");
      }
      #endregion

      Trace.Write(
        "DeviceDetector.DetectKeyDetectorDuoDevicePort(): " +
        "testing port " + portName,
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // NOTE: documentation says BaseDevice class implements IDisposable  so dispose it after we're done with it
      BaseDevice device = BaseDeviceFactory.CreateKeyDetectorDuoDevice(portName);

      // The device is created before this try, so an exception from the factory escapes to the
      // caller. A completed Connect at the default 19200 baud is the only check made.
      try
      {
        // Connection to device
        device.Connect();

        // Found usable device
        foundAt = portName;
      }
      catch (DeviceException)
      {
        // Ignore: Device not supported: do NOT trace this exception since
        // it is expected for most serial ports!
      }
      catch (Exception deviceException)
      {
        // Any other failure is logged but still means no device on this port, so the scan goes on
        // with the next one.
        Trace.WriteException(
          "Unexpected exception on " + portName,
          deviceException,
          "Device", "CDL");
      }
      finally
      {
        // This runs on every path, so the port is free again before the next probe. The caller
        // gets a port name, not an open connection.
        device.Dispose();
        device = null;
      }

      // Return result
      return foundAt;
    }
    #endregion

    #region DetectMobileReaderGateDevicePort

    /// <summary>
    /// Try to detect a Mobile Reader device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Mobile Reader
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectMobileReaderGateDevicePort()
    {
      // Get all the port names
      string[] portNames = SerialPort.GetPortNames();

      // Delegate
      return DetectMobileReaderGateDevicePort(portNames, null);
    }


    /// <summary>
    /// Try to detect a Mobile Reader device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Mobile Reader
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectMobileReaderGateDevicePort(
      string[] portNames)
    {
      // Delegate
      return DetectMobileReaderGateDevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a Mobile Reader device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Mobile Reader
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <param name="preferredPortName">
    /// The preferredPort is tried before the others, even when the 
    /// others are listed first in the parameter portNames.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectMobileReaderGateDevicePort(
      string[] portNames,
      string preferredPortName)
    {
      #region Preconditions
      // A null list throws; an empty list still tries the preferred port, and then returns null.
      if (portNames == null)
      {
        throw new ArgumentNullException("portNames");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectMobileReaderGateDevicePort(): " +
        "looking for any attached MobileReader.Gate devices ...",
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // Try the preferred port first
      if (!string.IsNullOrEmpty(preferredPortName))
      {
        // Probed ahead of the list. If it fails and also appears in portNames, it is opened again
        // in the loop.
        foundAt = DetectMobileReaderGateDevicePortImpl(preferredPortName);
      }

      // Did not find it yet? (lousy layout of the 2 nested ifs below)
      if (string.IsNullOrEmpty(foundAt))
      {
        // Iterate all available port names
        foreach (var portName in portNames)
        {
          // Test port for Mobile Reader device
          foundAt = DetectMobileReaderGateDevicePortImpl(portName);

          // Check if device was found
          if (!string.IsNullOrEmpty(foundAt))
          {
            // Ports are probed in the array's order, with no sorting here; the first one that
            // connects is returned and the rest are skipped.
            break;
          }
        }
      }

      if (string.IsNullOrEmpty(foundAt))
      {
        Trace.Write("DeviceDetector.DetectMobileReaderGateDevicePort(): " +
          "no device detected",
          TraceLevel.API, "Device", "CDL");
      }
      else
      {
        Trace.Write("DeviceDetector.DetectMobileReaderGateDevicePort(): " +
          "MobileReader.Gate detected at " + foundAt,
          TraceLevel.API, "Device", "CDL");
      }

      // Return result
      return foundAt;
    }


    /// <summary>
    /// Detect a Mobile Reader device, which can be attached to one
    /// of the serial ports supplied by the caller. If the Mobile Reader
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portName">
    /// Defines port name to check for Mobile Reader device.
    /// </param>
    /// <returns>
    /// Returns the port name, if expected device was found, null otherwise.
    /// </returns>
    private static string DetectMobileReaderGateDevicePortImpl(string portName)
    {
      #region Preconditions
      // A null entry in portNames throws here and ends the whole scan, because the caller does not
      // catch it.
      if (portName == null)
      {
        throw new ArgumentNullException("portName");
      }
      #endregion

      Trace.Write(
        "DeviceDetector.DetectMobileReaderGateDevicePortImpl(): " +
        "testing port " + portName,
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // BaseDevice implements IDisposable (so we dispose it when we are done with it)
      var device = BaseDeviceFactory.CreateMobileReaderGateDevice(portName);

      // The factory call sits outside this try, so its exceptions are not caught here. Only a
      // completed Connect at the fixed 115200 baud is tested.
      try
      {
        // Connection to device
        device.Connect();

        // Found usable device
        foundAt = portName;
      }
      catch (DeviceException)
      {
        // Ignore: Device not supported: do NOT trace this exception since
        // it is expected for most serial ports!
      }
      catch (Exception deviceException)
      {
        // Unexpected failures are traced but still count as no device, and the scan continues.
        Trace.WriteException(
          "Unexpected exception on " + portName,
          deviceException,
          "Device", "CDL");
      }
      finally
      {
        // Dispose runs whether or not the device was found, releasing the port for the next probe
        // and for the caller.
        device.Dispose();
        device = null;
      }

      // Return result
      return foundAt;
    }
    #endregion

    #region DetectKeyDetectorGateDevicePort

    /// <summary>
    /// Try to detect a Key Detector Gate device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Key Detector Gate
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectKeyDetectorGateDevicePort()
    {
      // Get all the port names
      string[] portNames = SerialPort.GetPortNames();

      // Delegate
      return DetectKeyDetectorGateDevicePort(portNames, null);
    }


    /// <summary>
    /// Try to detect a Key Detector Gate device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Key Detector Gate
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectKeyDetectorGateDevicePort(
      string[] portNames)
    {
      // Delegate
      return DetectKeyDetectorGateDevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a Key Detector Gate device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Key Detector Gate
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <param name="preferredPortName">
    /// The preferredPort is tried before the others, even when the 
    /// others are listed first in the parameter portNames.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectKeyDetectorGateDevicePort(
      string[] portNames,
      string preferredPortName)
    {
      #region Preconditions
      // A null list throws; an empty list still tries the preferred port, and then returns null.
      if (portNames == null)
      {
        throw new ArgumentNullException("portNames");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectKeyDetectorGateDevicePort(): " +
        "looking for any attached Keydetector.Gate devices ...",
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // Try the preferred port first
      if (!string.IsNullOrEmpty(preferredPortName))
      {
        // Probed ahead of the list. If it fails and is also in portNames, it gets a second
        // connection attempt in the loop.
        foundAt = DetectKeyDetectorGateDevicePortImpl(preferredPortName);
      }

      // Did not find it yet? (lousy layout of the 2 nested ifs below)
      if (string.IsNullOrEmpty(foundAt))
      {
        // Iterate all available port names
        foreach (var portName in portNames)
        {
          // Test port for KeyDetector device
          foundAt = DetectKeyDetectorGateDevicePortImpl(portName);

          // Check if device was found
          if (!string.IsNullOrEmpty(foundAt))
          {
            // The first match stops the loop, so only one Key Detector Gate is ever reported.
            break;
          }
        }
      }

      if (string.IsNullOrEmpty(foundAt))
      {
        Trace.Write("DeviceDetector.DetectKeyDetectorGateDevicePort(): " +
          "no device detected",
          TraceLevel.API, "Device", "CDL");
      }
      else
      {
        Trace.Write("DeviceDetector.DetectKeyDetectorGateDevicePort(): " +
          "Keydetector.Gate detected at " + foundAt,
          TraceLevel.API, "Device", "CDL");
      }

      // Return result
      return foundAt;
    }


    /// <summary>
    /// Detect a Key Detector Gate device, which can be attached to one
    /// of the serial ports supplied by the caller. If the Key Detector Gate
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portName">
    /// Defines port name to check for Key Detector Gate device.
    /// </param>
    /// <returns>
    /// Returns the port name, if expected device was found, null otherwise.
    /// </returns>
    private static string DetectKeyDetectorGateDevicePortImpl(string portName)
    {
      #region Preconditions
      // A null entry in portNames throws here, and the exception ends the whole scan.
      if (portName == null)
      {
        throw new ArgumentNullException("portName");
      }
      #endregion

      Trace.Write(
        "DeviceDetector.DetectKeyDetectorGateDevicePortImpl(): " +
        "testing port " + portName,
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // BaseDevice implements IDisposable (so we dispose it when we are done with it)
      var device = BaseDeviceFactory.CreateKeyDetectorGateDevice(portName);

      // Creation happens before this try, so a factory exception propagates. A completed Connect
      // at the fixed 115200 baud is taken as proof of the device.
      try
      {
        // Connection to device
        device.Connect();

        // Found usable device
        foundAt = portName;
      }
      catch (DeviceException)
      {
        // Ignore: Device not supported: do NOT trace this exception since
        // it is expected for most serial ports!
      }
      catch (Exception deviceException)
      {
        // Anything other than a DeviceException is traced but is still treated as no device, and
        // the scan goes on.
        Trace.WriteException(
          "Unexpected exception on " + portName,
          deviceException,
          "Device",
          "CDL");
      }
      finally
      {
        // The device is disposed on every path, so no probe leaves a port open; the caller
        // reconnects using the returned name.
        device.Dispose();
        device = null;
      }

      // Return result
      return foundAt;
    }
    #endregion


    #region DetectSD705DevicePort

    /// <summary>
    /// Try to detect a SD705 device, which can be attached to one
    /// of the serial ports supplied by the caller. If a SD705
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectSD705DevicePort()
    {
      // Get all the port names
      var portNames = SerialPort.GetPortNames();

      // Delegate
      return DetectSD705DevicePort(portNames);
    }

    /// <summary>
    /// Try to detect a SD705 device, which can be attached to one
    /// of the serial ports supplied by the caller. If a SD705
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectSD705DevicePort(
      string[] portNames)
    {
      // Delegate
      return DetectSD705DevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a SD705 device, which can be attached to one
    /// of the serial ports supplied by the caller. If a SD705
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <param name="preferredPortName">
    /// The preferredPort is tried before the others, even when the 
    /// others are listed first in the parameter portNames.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectSD705DevicePort(
      string[] portNames,
      string preferredPortName)
    {
      #region Preconditions
      // A null list throws; an empty list still tries the preferred port, and then returns null.
      if (portNames == null)
      {
        throw new ArgumentNullException("portNames");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectSD705DevicePort(): " +
        "looking for any attached Keydetector.Gate devices ...",
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // Try the preferred port first
      if (!string.IsNullOrEmpty(preferredPortName))
      {
        // Probed ahead of the list. If it fails and is listed again in portNames, it is opened a
        // second time.
        foundAt = DetectSD705DevicePortImpl(preferredPortName);
      }

      // Did not find it yet? (lousy layout of the 2 nested ifs below)
      if (string.IsNullOrEmpty(foundAt))
      {
        // Iterate all available port names
        foreach (var portName in portNames)
        {
          // Test port for SD705 device
          foundAt = DetectSD705DevicePortImpl(portName);

          // Check if device was found
          if (!string.IsNullOrEmpty(foundAt))
          {
            // The first port that connects ends the scan; the remaining ports are not opened.
            break;
          }
        }
      }

      if (string.IsNullOrEmpty(foundAt))
      {
        Trace.Write("DeviceDetector.DetectSD705DevicePort(): " +
          "no device detected",
          TraceLevel.API, "Device", "CDL");
      }
      else
      {
        Trace.Write("DeviceDetector.DetectSD705DevicePort(): " +
          "SD705 detected at " + foundAt,
          TraceLevel.API, "Device", "CDL");
      }

      // Return result
      return foundAt;
    }


    /// <summary>
    /// Detect a SD705 device, which can be attached to one
    /// of the serial ports supplied by the caller. If the SD705
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portName">
    /// Defines port name to check for SD705 device.
    /// </param>
    /// <returns>
    /// Returns the port name, if expected device was found, null otherwise.
    /// </returns>
    private static string DetectSD705DevicePortImpl(string portName)
    {
      #region Preconditions
      // A null entry in portNames throws here and ends the whole scan.
      if (portName == null)
      {
        throw new ArgumentNullException("portName");
      }
      #endregion

      Trace.Write(
        "DeviceDetector.DetectSD705DevicePortImpl(): " +
        "testing port " + portName,
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // BaseDevice implements IDisposable (so dispose it when we are done with it)
      BaseDevice device = BaseDeviceFactory.CreateSD705Device(portName);

      // The factory call is outside this try, so its exceptions are not caught. The probe uses
      // only the factory default of 19200 baud, so an SD705 set to another rate is not found.
      try
      {
        // Connection to device
        device.Connect();

        // Found usable device
        foundAt = portName;
      }
      catch (DeviceException)
      {
        // Ignore: Device not supported: do NOT trace this exception since
        // it is expected for most serial ports!
      }
      catch (Exception deviceException)
      {
        // Unexpected failures are logged but still count as no device on this port.
        Trace.WriteException(
          "Unexpected exception on " + portName,
          deviceException,
          "Device", "CDL");
      }
      finally
      {
        // The port is released on every path before the next probe; only the name is returned.
        device.Dispose();
        device = null;
      }

      // Return result
      return foundAt;
    }
    #endregion

    #region DetectSD805DevicePort

    /// <summary>
    /// Try to detect a SD805 device, which can be attached to one
    /// of the serial ports supplied by the caller. If a SD805
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectSD805DevicePort()
    {
      // Get all the port names
      var portNames = SerialPort.GetPortNames();

      // Delegate
      return DetectSD805DevicePort(portNames);
    }

    /// <summary>
    /// Try to detect a SD805 device, which can be attached to one
    /// of the serial ports supplied by the caller. If a SD805
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectSD805DevicePort(
      string[] portNames)
    {
      // Delegate
      return DetectSD805DevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a SD805 device, which can be attached to one
    /// of the serial ports supplied by the caller. If a SD805
    /// device is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <param name="preferredPortName">
    /// The preferredPort is tried before the others, even when the 
    /// others are listed first in the parameter portNames.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectSD805DevicePort(
      string[] portNames,
      string preferredPortName)
    {
      #region Preconditions
      // A null list throws; an empty list still tries the preferred port, and then returns null.
      if (portNames == null)
      {
        throw new ArgumentNullException("portNames");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectSD805DevicePort(): " +
        "looking for any attached Keydetector.Gate devices ...",
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // Try the preferred port first
      if (!string.IsNullOrEmpty(preferredPortName))
      {
        // Probed ahead of the list. If it fails and also appears in portNames, it is opened again
        // in the loop.
        foundAt = DetectSD805DevicePortImpl(preferredPortName);
      }

      // Did not find it yet? (lousy layout of the 2 nested ifs below)
      if (string.IsNullOrEmpty(foundAt))
      {
        // Iterate all available port names
        foreach (string portName in portNames)
        {
          // Test port for SD805 device
          foundAt = DetectSD805DevicePortImpl(portName);

          // Check if device was found
          if (!string.IsNullOrEmpty(foundAt))
          {
            // Ports are probed in array order, and the first one that connects is returned.
            break;
          }
        }
      }

      if (string.IsNullOrEmpty(foundAt))
      {
        Trace.Write("DeviceDetector.DetectSD805DevicePort(): " +
          "no device detected",
          TraceLevel.API, "Device", "CDL");
      }
      else
      {
        Trace.Write("DeviceDetector.DetectSD805DevicePort(): " +
          "SD805 detected at " + foundAt,
          TraceLevel.API, "Device", "CDL");
      }

      // Return result
      return foundAt;
    }


    /// <summary>
    /// Detect a SD805 device, which can be attached to one
    /// of the serial ports supplied by the caller. If the SD805
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portName">
    /// Defines port name to check for SD805 device.
    /// </param>
    /// <returns>
    /// Returns the port name, if expected device was found, null otherwise.
    /// </returns>
    private static string DetectSD805DevicePortImpl(string portName)
    {
      #region Preconditions
      // A null entry in portNames throws here, and the exception ends the whole scan.
      if (portName == null)
      {
        throw new ArgumentNullException("portName");
      }
      #endregion

      Trace.Write(
        "DeviceDetector.DetectSD805DevicePortImpl(): " +
        "testing port " + portName,
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // BaseDevice implements IDisposable (so dispose it when we are done with it)
      var device = BaseDeviceFactory.CreateSD805Device(portName);

      // The factory call is outside this try, so its exceptions propagate. A completed Connect at
      // the fixed 115200 baud is the only test applied.
      try
      {
        // Connection to device
        device.Connect();

        // Found usable device
        foundAt = portName;
      }
      catch (DeviceException)
      {
        // Ignore: Device not supported: do NOT trace this exception since
        // it is expected for most serial ports!
      }
      catch (Exception deviceException)
      {
        // Unexpected failures are traced, but the port is still reported as holding no device.
        Trace.WriteException(
          "Unexpected exception on " + portName,
          deviceException,
          "Device", "CDL");
      }
      finally
      {
        // Disposed whether found or not, so the port is free for the next probe and for the
        // caller.
        device.Dispose();
        device = null;
      }

      // Return result
      return foundAt;
    }
    #endregion


    #region DetectCoderLightDevicePort

    /// <summary>
    /// Try to detect a CoderLight device, which can be attached to one
    /// of the serial ports supplied by the caller. If a CoderLight
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <returns>
    /// Port name where device is attached to or null if no device
    /// was found
    /// </returns>
    public static string DetectCoderLightDevicePort()
    {
      // Get all the port names
      var portNames = SerialPort.GetPortNames();

      // Delegate
      return DetectCoderLightDevicePort(portNames);
    }

    /// <summary>
    /// Try to detect a CoderLight device, which can be attached to one
    /// of the serial ports supplied by the caller. If a CoderLight
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <returns>
    /// Port name where CoderLight device is attached to or null if no device
    /// was found.
    /// </returns>
    public static string DetectCoderLightDevicePort(
      string[] portNames)
    {
      // Delegate
      return DetectCoderLightDevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a CoderLight device, which can be attached to one
    /// of the serial ports supplied by the caller. If a CoderLight device
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <param name="preferredPortName">
    /// The preferredPort is tried before the others, even when the 
    /// others are listed first in the parameter portNames.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device was found
    /// </returns>
    public static string DetectCoderLightDevicePort(
      string[] portNames,
      string preferredPortName)
    {
      #region Preconditions
      // A null list throws; an empty list still tries the preferred port, and then returns null.
      if (portNames == null)
      {
        throw new ArgumentNullException("portNames");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectCoderLightDevicePort(): " +
        "looking for any attached Keydetector.Gate devices ...",
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // Try the preferred port first
      if (!string.IsNullOrEmpty(preferredPortName))
      {
        // Probed ahead of the list. If it fails and is also in portNames, it gets a second attempt
        // in the loop.
        foundAt = DetectCoderLightDevicePortImpl(preferredPortName);
      }

      // Did not find it yet? (lousy layout of the 2 nested ifs below)
      if (string.IsNullOrEmpty(foundAt))
      {
        // Iterate all available port names
        foreach (string portName in portNames)
        {
          // Test port for CoderLight device
          foundAt = DetectCoderLightDevicePortImpl(portName);

          // Check if device was found
          if (!string.IsNullOrEmpty(foundAt))
          {
            // The first port that connects wins; later ports are left unopened.
            break;
          }
        }
      }

      if (string.IsNullOrEmpty(foundAt))
      {
        Trace.Write("DeviceDetector.DetectCoderLightDevicePort(): " +
          "no device detected",
          TraceLevel.API, "Device", "CDL");
      }
      else
      {
        Trace.Write("DeviceDetector.DetectCoderLightDevicePort(): " +
          "CoderLight detected at " + foundAt,
          TraceLevel.API, "Device", "CDL");
      }

      // Return result
      return foundAt;
    }


    /// <summary>
    /// Detect a CoderLight device, which can be attached to one
    /// of the serial ports supplied by the caller. If the CoderLight
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portName">
    /// Defines port name to check for CoderLight device.
    /// </param>
    /// <returns>
    /// Returns the port name, if expected device was found, null otherwise.
    /// </returns>
    private static string DetectCoderLightDevicePortImpl(string portName)
    {
      #region Preconditions
      // A null entry in portNames throws here and stops the whole scan.
      if (portName == null)
      {
        throw new ArgumentNullException("portName");
      }
      #endregion

      Trace.Write(
        "DeviceDetector.DetectCoderLightDevicePortImpl(): " +
        "testing port " + portName,
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // BaseDevice implements IDisposable (so we dispose it when we are done with it)
      var device = BaseDeviceFactory.CreateCoderLightDevice(portName);

      // Creation is outside this try, so a factory exception escapes. The probe uses the default
      // of 38400 baud, and Connect alone decides the match.
      try
      {
        // Connection to device
        device.Connect();

        // Found usable device
        foundAt = portName;
      }
      catch (DeviceException)
      {
        // Ignore: Device not supported: do NOT trace this exception since
        // it is expected for most serial ports!
      }
      catch (Exception deviceException)
      {
        // Unexpected failures are logged, but the scan still moves on to the next port.
        Trace.WriteException(
          "Unexpected exception on " + portName,
          deviceException,
          "Device", "CDL");
      }
      finally
      {
        // Runs on every path, so every probe closes its port before the next one opens.
        device.Dispose();
        device = null;
      }

      // Return result
      return foundAt;
    }
    #endregion

    #region DetectCox70TDMDevicePort

    /// <summary>
    /// Try to detect a Cox70TDM device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Cox70TDM
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <returns>
    /// Port name where device is attached to or null if no device was found.
    /// </returns>
    public static string DetectCox70TDMDevicePort()
    {
      // Get all the port names
      string[] portNames = SerialPort.GetPortNames();

      // Delegate
      return DetectCox70TDMDevicePort(portNames);
    }

    /// <summary>
    /// Try to detect a Cox70TDM device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Cox70TDM
    /// is found, return the port name, otherwise return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device was found.
    /// </returns>
    public static string DetectCox70TDMDevicePort(string[] portNames)
    {
      // Delegate
      return DetectCox70TDMDevicePort(portNames, null);
    }

    /// <summary>
    /// Try to detect a Cox70TDM device, which can be attached to one
    /// of the serial ports supplied by the caller. If a Cox70TDM
    /// is found, return the port name, otherwise return null.
    /// </summary>
    /// <param name="portNames">
    /// List of port names connected to system/machine.
    /// </param>
    /// <param name="preferredPortName">
    /// The preferredPort is tried before the others, even when the 
    /// others are listed first in the parameter portNames.
    /// </param>
    /// <returns>
    /// Port name where device is attached to or null if no device found.
    /// </returns>
    public static string DetectCox70TDMDevicePort(string[] portNames, string preferredPortName)
    {
      #region Preconditions
      // A null list throws; an empty list still tries the preferred port, and then returns null.
      if (portNames == null)
      {
        throw new ArgumentNullException("portNames");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectCox70TDMDevicePort(): " +
        "looking for any attached Keydetector.Gate devices ...",
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // Try the preferred port first
      if (!string.IsNullOrEmpty(preferredPortName))
      {
        // Probed ahead of the list. If it fails and also appears in portNames, it is probed again
        // in the loop.
        foundAt = DetectCox70TDMDevicePortImpl(preferredPortName);
      }

      // Did not find it yet? (lousy layout of the 2 nested ifs below)
      if (string.IsNullOrEmpty(foundAt))
      {
        // Iterate all available port names
        foreach (var portName in portNames)
        {
          // Test port for device
          foundAt = DetectCox70TDMDevicePortImpl(portName);

          // Check if device was found
          if (!string.IsNullOrEmpty(foundAt))
          {
            // The first port that connects ends the scan; with several devices, only the earliest
            // in array order is returned.
            break;
          }
        }
      }

      if (string.IsNullOrEmpty(foundAt))
      {
        Trace.Write("DeviceDetector.DetectCox70TDMDevicePort(): no device detected",
          TraceLevel.API, "Device", "CDL");
      }
      else
      {
        Trace.Write("DeviceDetector.DetectCox70TDMDevicePort(): Cox70TDM detected at " + foundAt,
          TraceLevel.API, "Device", "CDL");
      }

      // Return result
      return foundAt;
    }


    /// <summary>
    /// Detect a Cox70TDM device, which can be attached to one
    /// of the serial ports supplied by the caller. If the Cox70TDM
    /// is found, return the port name, otherwise
    /// return null.
    /// </summary>
    /// <param name="portName">
    /// Defines port name to check for device.
    /// </param>
    /// <returns>
    /// Returns the port name, if expected device was found, null otherwise.
    /// </returns>
    private static string DetectCox70TDMDevicePortImpl(string portName)
    {
      #region Preconditions
      // A null entry in portNames throws here, and the exception ends the whole scan.
      if (portName == null)
      {
        throw new ArgumentNullException("portName");
      }
      #endregion

      Trace.Write("DeviceDetector.DetectCox70TDMDevicePortImpl(): testing port " + portName,
        TraceLevel.API, "Device", "CDL");

      // Declare variable to return (pessimistic default is null)
      string foundAt = null;

      // BaseDevice implements IDisposable (so we dispose it when we are done with it)
      var device = BaseDeviceFactory.CreateCox70TDMDevice(portName);

      // The factory call is outside this try, so its exceptions are not caught. Only a completed
      // Connect at the default 38400 baud is tested.
      try
      {
        // Connection to device
        device.Connect();

        // Found usable device
        foundAt = portName;
      }
      catch (DeviceException)
      {
        // Ignore: Device not supported: do NOT trace this exception since
        // it is expected for most serial ports!
      }
      catch (Exception deviceException)
      {
        // Unexpected failures are traced but still count as no device, so the scan continues.
        Trace.WriteException("Unexpected exception on " + portName, deviceException,
          "Device", "CDL");
      }
      finally
      {
        // Disposed on every path so the port is released; the caller receives only the name.
        device.Dispose();
        device = null;
      }

      // Return result
      return foundAt;
    }
    #endregion
  }
  #endregion
}
