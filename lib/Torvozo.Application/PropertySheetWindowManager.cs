using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// Window of a property sheet opened on behalf of one login; title, header, image and
    /// definition are those of the given secondary window of the sheet's type.
    /// </summary>
    public class PropertySheetWindowManager : Torvozo.PresentationLayer.PropertySheetWindowManager
    {
        public PropertySheetWindowManager(LoginView login, SecondaryWindowManager secondaryWindowManager)
            : base(secondaryWindowManager.TitleIcon, secondaryWindowManager.TitleText, secondaryWindowManager.ControlHeader,
                secondaryWindowManager.DefinitionImage, secondaryWindowManager.DefinitionText)
        {
        }
    }
}
