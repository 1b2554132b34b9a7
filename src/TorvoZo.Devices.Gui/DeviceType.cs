/*
 * Device kinds that DeviceConfigFactory switches on. Undefined and SerialNumberInputGui have no
 * case there and so yield null.
 */
namespace TorvoZo.Devices.Gui {
    public enum DeviceType {
        Undefined,
        Cox70Tx,
        CoderBasic,
        CoderLight,
        CoderUnlimited,
        KeyDetectorDuo,
        Cox70TDM,
        KeyDetectorGate,
        MobileReaderGate,
        WindowsPrinter,
        CoderSimulatorGui,
        SerialNumberInputGui,
        SD805,
        SD705
    }
}
