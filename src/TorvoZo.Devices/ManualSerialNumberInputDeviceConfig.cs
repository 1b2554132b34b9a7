using System;
using System.Windows.Forms;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Konfigurationsklasse für ManualSerialNumberInputDevice.
    /// </summary>
    [Serializable]
    public class ManualSerialNumberInputDeviceConfig : CoderSimulatorConfig
    {
        /// <summary>
        /// A Form cannot be serialized, so it is excluded. After deserialization DialogForm is
        /// null.
        /// </summary>
        [NonSerialized] private Form _dialogForm = null;

        /// <summary>
        /// Gibt den zugehörigen Dialog der Simulation zurück.
        /// Über den Dialog wird der Fake der Seriennummer implementiert.
        /// </summary>
        public Form DialogForm => _dialogForm;

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="ManualSerialNumberInputDeviceConfig"/> Klasse.
        /// </summary>
        /// <param name="name">Name der neuen Instanz.</param>
        /// <param name="description">Die Beschreibung der neuen Instanz.</param>
        public ManualSerialNumberInputDeviceConfig(string name, string description)
            : base(name, description)
        {
        }

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="ManualSerialNumberInputDeviceConfig"/> Klasse
        /// mit dem standard Bezeichner.
        /// </summary>
        public ManualSerialNumberInputDeviceConfig()
            : base("Coder Simulator")
        {
        }

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="ManualSerialNumberInputDeviceConfig"/> Klasse.
        /// </summary>
        /// <param name="name">Name der neuen Instanz.</param>
        /// <param name="description">Die Beschreibung der neuen Instanz.</param>
        /// <param name="dialogForm">Der Dialog der Simulation.</param>
        public ManualSerialNumberInputDeviceConfig(string name, string description, Form dialogForm)
            : base(name, description)
        {
            // Only this constructor sets the dialog. The other two leave DialogForm null, so
            // callers must handle a missing dialog.
            _dialogForm = dialogForm;
        }
    }
}
