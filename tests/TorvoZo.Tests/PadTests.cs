using System.Linq;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Xunit;

namespace TorvoZo.Tests
{
    public class PadTests
    {
        // The pad that the touch-screen extension shows for a tool strip's drop-down button.
        [Fact]
        public void AMenuWithASeparatorGetsAButtonForEachItem()
        {
            var menu = new ToolStripDropDownButton("Print");
            menu.DropDownItems.Add("List");
            menu.DropDownItems.Add(new ToolStripSeparator());
            menu.DropDownItems.Add("Sheet");
            using (var pad = new MenuItemPickerPad())
            {
                pad.ToolStripDropDownItem = menu;

                Assert.Equal(new[] { "List", "Sheet" }, pad.Controls.OfType<ActionButton>().Where(b => b.Text != "").Select(b => b.Text));
            }
        }
    }
}
