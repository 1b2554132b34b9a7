using System.Drawing;
using System.Windows.Forms;
using Xunit;

namespace Configurator.Tests
{
    public partial class ConfiguratorTests
    {
        // The configurator's login window (006's FormLogin at the login's small size): the object's
        // definition beside the validation buttons lies over neither OK nor Cancel.
        [Fact]
        public void TheLoginsDefinitionCoversNeitherOKNorCancel()
        {
            Assert.True(Started.Value, Started.Message);
            using (var manager = new Torvozo.PresentationLayer.LoginWindowManager())
            using (var window = new Torvozo.PresentationLayer.FormLogin(manager))
            {
                window.Show();
                Application.DoEvents();

                Control definition = window.Controls.Find("labelGlossaryDefinition", false)[0];
                foreach (string name in new[] { "buttonOK", "buttonCancel" })
                {
                    Control button = window.Controls.Find(name, true)[0];
                    Assert.True(button.Visible, name);
                    var onWindow = new Rectangle(button.Parent.Left + button.Left, button.Parent.Top + button.Top, button.Width, button.Height);
                    Assert.False(definition.Bounds.IntersectsWith(onWindow), name);
                }
                window.Close();
            }
        }
    }
}
