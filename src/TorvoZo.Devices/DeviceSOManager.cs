using System;
using System.Collections.Generic;

using TorvoZo.Communications;
using TorvoZo.Diagnostics;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Type used for managing the existing services objects and transitions
    /// from client device objects to existing and new services objects
    /// as well as the release of existing services objects.
    /// </summary>
    /// 
    public static class DeviceSOManager
    {
        /// <summary>
        /// Lists every service object in use. It may only be read or changed while
        /// _runningSOSynchronizer is locked.
        /// </summary>
        static List<DeviceSO> _runningSOs = new List<DeviceSO>();
        static Synchronizer _runningSOSynchronizer = new Synchronizer();
        /// <summary>
        /// Lists the running service objects that were opened exclusively. It may only be read or
        /// changed while _runningSOSynchronizer is locked.
        /// </summary>
        static List<DeviceSO> _exclusiveSOs = new List<DeviceSO>();

        /// <summary>
        /// Attaches the client device passed in <paramref name="clientDevice"/> either to a new service object
        /// or to an already existing one (if one that fulfills the necessary criteria already exists).
        /// The method throws an exception when the passed client device is already attached (device not in detached state).
        /// </summary>
        /// <param name="clientDevice"></param>
        /// <param name="deviceConfig"></param>
        /// <param name="exclusiveUsage"></param>
        /// 
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability", 
            "CA2000:Dispose objects before losing scope")]
        public static void AttachToServiceObject
            (
            ClientDevice clientDevice,
            DeviceConfig deviceConfig,
            bool exclusiveUsage
            )
        {
            if (clientDevice == null) throw new ArgumentNullException("clientDevice");
            if (deviceConfig == null) throw new ArgumentNullException("deviceConfig");

            DeviceSO deviceSO;

            Synchronizer synchronizer;
            // Creating and attaching happen under one lock, so no other attach or release can
            // interleave between them. The lock is reentrant, so the nested CreateServiceObject
            // can take it again.
            lock (synchronizer = _runningSOSynchronizer)
            {
                deviceSO = CreateServiceObject(
                               clientDevice,
                               deviceConfig,
                               exclusiveUsage
                               );

                clientDevice.AttachToDeviceSO(deviceSO);
            }
        }

        /// <summary>
        /// Detaches the passed client device from its attached service object and optionally 
        /// destroys the service object if no more clients are connected to it.
        /// </summary>
        /// <param name="clientDevice"></param>
        public static void DetachFromServiceObject(ClientDevice clientDevice)
        {
            if (clientDevice == null) throw new ArgumentNullException("clientDevice");

            DeviceSO deviceSO;

            Synchronizer synchronizer;
            lock (synchronizer = _runningSOSynchronizer)
            {
                // Get existing service object or null if no service object exists.
                deviceSO = clientDevice.DeviceSO;
                // A client that is already detached has no service object, and the call then does
                // nothing.
                if (deviceSO != null)
                {
                    // The client is detached first, so it no longer uses the service object when
                    // the release may dispose it.
                    clientDevice.DetachFromDeviceSO(deviceSO);

                    ReleaseServiceObject(clientDevice, deviceSO);
                }
            }
        }

        /// <summary>
        /// Creates a new service object for the passed client device object with the passed configuration.
        /// The created service object is not yet connected to its communication/physical device!!!
        /// </summary>
        /// <param name="clientDevice"></param>
        /// 
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Reliability",
            "CA2000:Dispose objects before losing scope")]

        public static DeviceSO CreateServiceObject
            (
            ClientDevice clientDevice,
            DeviceConfig deviceConfig,
            bool exclusiveUsage
            )
        {
            if (clientDevice == null) throw new ArgumentNullException("clientDevice", "device instance must not be a null instance");
            if (deviceConfig == null) throw new ArgumentNullException("deviceConfig", "device configuration instance must not be a null instance");

            // Test if a service object is already attached, a new one should be not already attached.
            if (clientDevice.DeviceSO != null) throw new InvalidOperationException();

            // Create new communication stack according the passed device configuration.
            if (deviceConfig.CommConfigs == null) throw new InvalidOperationException();
            // Both the primary and the secondary configuration sets are required here, even by
            // devices whose service object uses only the primary link.
            if (deviceConfig.SecondaryCommConfigs == null) throw new InvalidOperationException();

            // The communication stacks are built before any lookup; whether a service object is
            // shared is decided afterwards from the primary stack's text form.
            Communication primaryComm = CommunicationFactory.CreateCommunicationStack(deviceConfig.CommConfigs);
            Communication secondaryComm = CommunicationFactory.CreateCommunicationStack(deviceConfig.SecondaryCommConfigs);

            DeviceSO newDeviceSO = CreateServiceObject(clientDevice, primaryComm, secondaryComm, exclusiveUsage);
            
            return newDeviceSO;
        }

        /// <summary>
        /// Creates a DeviceSO with the passed primary communication object, find running SOs and
        /// returns a new DeviceSO or an already existing DeviceSO.
        /// The used primary communication object must not be already running (must be a stopped object).
        /// </summary>
        /// <param name="clientDevice">The client device that shall be attached to a new or existing DeviceSO.</param>
        /// <param name="primaryComm">The comm stack used by new created DeviceSOs for primary communication.</param>
        /// <param name="secondaryComm">The comm stack used by new created DeviceSOs for secondary communication or null if not secondary comm is present.</param>
        /// <param name="exclusiveUsage">Wether a service object is opened exclusively (true) or may be used as shared SO (false)</param>
        /// <returns></returns>
        private static DeviceSO CreateServiceObject
            (
            ClientDevice clientDevice,
            Communication primaryComm,
            Communication secondaryComm,
            bool exclusiveUsage
            )
        {
            if (clientDevice == null) throw new ArgumentNullException("clientDevice");
            if (primaryComm == null) throw new ArgumentNullException("comm");

            DeviceSO deviceSO = null;

            Synchronizer synchronizer;

            lock (synchronizer = _runningSOSynchronizer)
            {
                Trace.Write("DeviceSOManager.CreateServiceObject() " + primaryComm.ToString(),
                    TraceLevel.Verbose, 
                    "Device", 
                    "CDL");

                // Step 1: Test if a DeviceSO with comm is already existing, if yes then return the DeviceSO.

                if (!exclusiveUsage)
                {
                    foreach (DeviceSO so in _runningSOs)
                    {
                        // Links count as the same when their ToString texts match, ignoring case.
                        // The loop does not stop at a match, so the last matching entry in the
                        // list is used.
                        if (!_exclusiveSOs.Contains(so) &&
                            String.Compare(so.Communication.ToString(), primaryComm.ToString(), StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            Trace.Write("DeviceSOManager.CreateServiceObject() - existing service object found!", 
                                TraceLevel.Verbose, 
                                "Device", 
                                "CDL");

                            deviceSO = so;
                        }
                    }
                }

                // The passed stacks are not used by a reused service object.
                if (deviceSO != null)
                {
                    primaryComm.Dispose();
                    if (secondaryComm != null) secondaryComm.Dispose();
                }

                // Exclusive use skips the lookup, so it always gets a new service object.
                if (deviceSO == null)
                {
                    // The client device creates the service object, so the device type decides its
                    // class. Only a new object gets this client's configuration applied; a reused
                    // one keeps the configuration of the client that created it.
                    DeviceSO newDeviceSO = clientDevice.CreateServiceObject(primaryComm, secondaryComm);

                    // The created event is raised before the object is listed and configured.
                    newDeviceSO.RaiseDeviceCreatedEvent();

                    // Add newly created SO to management list, otherwise a new SO is created with every call.
                    _runningSOs.Add(newDeviceSO);
                    if (exclusiveUsage) _exclusiveSOs.Add(newDeviceSO);

                    // Apply the devices functionality configuration (offline or remote enrollment).
                    newDeviceSO.ApplyInitialDeviceConfig(clientDevice.Configuration);

                    Trace.Write("DeviceSOManager.CreateServiceObject() - new service object created!",
                        TraceLevel.Verbose,
                        "Device",
                        "CDL");

                    deviceSO = newDeviceSO;
                }

                // Reference the new device object from the manager object.
                deviceSO.AddToObjectTable(clientDevice);
            }

            // Whether new or reused, the returned object has this client in its object table, and
            // release removes it again.
            return deviceSO;
        }

        /// <summary>
        /// Release of DeviceSO.
        /// If no more active connections are present then the DeviceSO is
        /// brought down.
        /// </summary>
        public static void ReleaseServiceObject
            (
            IDevice clientDevice,
            DeviceSO deviceSO
            )
        {
            if (clientDevice == null) throw new ArgumentNullException("clientDevice");
            if (deviceSO == null) throw new ArgumentNullException("deviceSO");

            Synchronizer synchronizer;

            lock (synchronizer = _runningSOSynchronizer)
            {
                if (deviceSO != null)
                {
                    // Communication can be null at this point; that only changes the trace text.
                    if (deviceSO.Communication != null)
                    {
                        Trace.Write("DeviceSOManager.ReleaseServiceObject(): " + deviceSO.Communication.ToString(),
                            TraceLevel.Verbose,
                            "Device",
                            "CDL");
                    }
                    else
                    {
                        Trace.Write("DeviceSOManager.ReleaseServiceObject(): no communication",
                            TraceLevel.Verbose,
                            "Device",
                            "CDL");
                    }

                    // Remove existence of passed device object from service object.
                    deviceSO.RemoveFromObjectTable(clientDevice);

                    // Test wether the last reference of the DeviceSO was released.
                    if (deviceSO.ConnectedClients.Count < 1)
                    {
                        // Remove DeviceSO from management list.
                        _runningSOs.Remove(deviceSO);
                        _exclusiveSOs.Remove(deviceSO);

                        // Removal from the list, the destroying notice and Dispose all happen
                        // under the same lock, so no attach can pick up this object while it is
                        // being destroyed.
                        deviceSO.OnDeviceDestroying();

                        // Destroy service object now.
                        deviceSO.Dispose();
                    }
                }
            }
        }
    }
}
