using System;
using System.Collections.ObjectModel;

namespace TorvoZo.Devices
{
  /// <summary>
  /// Collection of device configurations that inherits the collection type
  /// of the framework's base class library.
  /// </summary>
  [Serializable]
  public class DeviceConfigCollection : Collection<DeviceConfig>
  {
    /// <summary>
    /// Creates a new instance.
    /// </summary>
    public DeviceConfigCollection()
    {
    }
  }
}
