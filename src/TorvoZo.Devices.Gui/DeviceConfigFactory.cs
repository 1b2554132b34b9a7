/*
 * Builds a device configuration object for a chosen device type, filled with a fixed display name
 * and description. The single static method maps each handled DeviceType to its own config
 * subclass and returns it as the shared DeviceConfig base. For most types the caller's port name
 * goes into PortName. The Windows printer case puts it into PrinterName instead, and three coder
 * types ignore it.
 */
namespace TorvoZo.Devices.Gui {
    using System;

    public class DeviceConfigFactory {
        /// <summary>
        /// The private constructor stops callers from creating instances, so the factory is used
        /// only through its static method.
        /// </summary>
        private DeviceConfigFactory() {
        }

        /// <summary>
        /// Creates a new config object on each call and returns it typed as the base class. Callers
        /// needing type-specific settings must cast the result to the subclass that matches the
        /// deviceType they passed in.
        /// </summary>
        public static DeviceConfig CreateDeviceConfig(DeviceType deviceType, String portName) {
            // Stays null when no case matches, as for DeviceType.Undefined and
            // DeviceType.SerialNumberInputGui. Callers must check the result for null before using
            // it.
            DeviceConfig deviceConfig = null;

            switch (deviceType) {
            case DeviceType.Cox70Tx: {
                    Cox70TxConfig cox70TxConfig = new Cox70TxConfig();
                    cox70TxConfig.Name = "Cox70TX";
                    cox70TxConfig.Description = "Cox70TX Coding Device";
                    cox70TxConfig.PortName = portName;
                    deviceConfig = cox70TxConfig;
                    break;
                }

            case DeviceType.KeyDetectorDuo: {
                    KeyDetectorDuoConfig keyDecoderDuoConfig = new KeyDetectorDuoConfig();
                    keyDecoderDuoConfig.Name = "KeyDetector DUO";
                    keyDecoderDuoConfig.Description = "KeyDetector DUO Coding Device";
                    keyDecoderDuoConfig.PortName = portName;
                    deviceConfig = keyDecoderDuoConfig;
                    break;
                }

            // The portName argument is not applied here, and the same holds for CoderBasic and
            // CoderSimulatorGui, so their configs leave PortName at whatever the subclass defaults
            // to.
            case DeviceType.CoderUnlimited: {
                    CoderUnlimitedConfig coderUnlimitedConfig = new CoderUnlimitedConfig();
                    coderUnlimitedConfig.Name = "Coder Unlimited";
                    coderUnlimitedConfig.Description = "Coder Unlimited Coding Device";
                    deviceConfig = coderUnlimitedConfig;
                    break;
                }

            case DeviceType.CoderBasic: {
                    CoderBasicConfig coderBasicConfig = new CoderBasicConfig();
                    coderBasicConfig.Name = "Coder Basic";
                    coderBasicConfig.Description = "Coder Basic Coding Device";
                    deviceConfig = coderBasicConfig;
                    break;
                }

            case DeviceType.CoderLight: {
                    CoderLightConfig coderLightConfig = new CoderLightConfig();
                    coderLightConfig.Name = "Coder Light";
                    coderLightConfig.Description = "Coder Light Coding Device";
                    coderLightConfig.PortName = portName;
                    deviceConfig = coderLightConfig;
                    break;
                }

            case DeviceType.Cox70TDM: {
                    Cox70TDMConfig cox70tdmConfig = new Cox70TDMConfig();
                    cox70tdmConfig.Name = "Cox70TDM";
                    cox70tdmConfig.Description = "Cox70TDM Coding Device";
                    cox70tdmConfig.PortName = portName;
                    deviceConfig = cox70tdmConfig;
                    break;
                }

            case DeviceType.KeyDetectorGate: {
                    KeyDetectorGateConfig keyDetectorGateConfig = new KeyDetectorGateConfig();
                    keyDetectorGateConfig.Name = "KeyDetector.Gate";
                    keyDetectorGateConfig.Description = "KeyDetector.Gate Coding Device";
                    keyDetectorGateConfig.PortName = portName;
                    deviceConfig = keyDetectorGateConfig;
                    break;
                }

            case DeviceType.MobileReaderGate: {
                    MobileReaderGateConfig mobileReaderGateConfig = new MobileReaderGateConfig();
                    mobileReaderGateConfig.Name = "MobileReader.Gate";
                    mobileReaderGateConfig.Description = "MobileReader.Gate Coding Device";
                    mobileReaderGateConfig.PortName = portName;
                    deviceConfig = mobileReaderGateConfig;
                    break;
                }

            // Here the second argument is treated as a printer name rather than a port. For
            // example, passing WindowsPrinter with "Office" sets PrinterName to "Office".
            case DeviceType.WindowsPrinter: {
                    WindowsPrinterConfig windowsPrinterConfig = new WindowsPrinterConfig();
                    windowsPrinterConfig.Name = "Windows Printer";
                    windowsPrinterConfig.Description = "Windows Printer Coding Device";
                    windowsPrinterConfig.PrinterName = portName;
                    deviceConfig = windowsPrinterConfig;
                    break;
                }

            case DeviceType.CoderSimulatorGui: {
                    CoderSimulatorGuiConfig simConfig = new CoderSimulatorGuiConfig();
                    simConfig.Name = "Coder Simulator with GUI";
                    simConfig.Description = "Coder Simulator Coding Device";
                    deviceConfig = simConfig;
                    break;
                }

            // For example, CreateDeviceConfig(DeviceType.SD805, "COM3") returns an SD805Config
            // with Name "SD805" and PortName "COM3".
            case DeviceType.SD805: {
                    SD805Config sd = new SD805Config();
                    sd.Name = "SD805";
                    sd.Description = "SD805 Device";
                    sd.PortName = portName;
                    deviceConfig = sd;
                    break;
                }

            case DeviceType.SD705: {
                    SD705Config sd = new SD705Config();
                    sd.Name = "SD705";
                    sd.Description = "SD705 Device";
                    sd.PortName = portName;
                    deviceConfig = sd;
                    break;
                }
            }

            // The switch has no default case, so an unhandled enum value returns null here rather
            // than throwing.
            return deviceConfig;
        }
    }
}
