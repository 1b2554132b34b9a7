/*
 * Pairs an int with a name. ToString returns the name, so list controls display that text.
 */
namespace TorvoZo.Devices.Gui {
    using System;

    public class ListBoxItem {
        public int val;
        public String name;

        public ListBoxItem(int val, String name) {
            this.val = val;
            this.name = name;
        }

        public override String ToString() {
            return name;
        }
    }
}
