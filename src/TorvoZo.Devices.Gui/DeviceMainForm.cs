/*
 * Shows a window with a toolbar of two combo boxes and a button, and a status label.
 */
namespace TorvoZo.Devices.Gui {
    public partial class DeviceMainForm : System.Windows.Forms.Form {
        #region Constructors

        public DeviceMainForm() {
            InitializeComponent();
        }

        #endregion
    }
}
