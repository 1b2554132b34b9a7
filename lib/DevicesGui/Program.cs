// Start of the device maintenance GUI (057), which came without a Main: the command line
// parameters go to the maintenance form as its constructor describes them (device name, port
// name, optional culture name).
namespace DevicesGui
{
    using System;
    using System.Windows.Forms;

    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            Application.Run(new TorvoZo.Devices.Gui.DeviceMaintenanceForm(args));
        }
    }
}
