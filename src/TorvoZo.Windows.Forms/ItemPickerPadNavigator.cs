/*
 * Lays out three stacked 48-pixel buttons and a 300 ms timer, then sets AllowActivation false.
 */
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms {
    partial class ItemPickerPadNavigator : ActionPadGui {

        public ItemPickerPadNavigator() {
            InitializeComponent();
            this.AllowActivation = false;
        }

    }
}
