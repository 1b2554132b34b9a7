using TorvoZo.Windows.Forms;

namespace Torvozo.Application
{
    /// <summary>
    /// List window of one type of object: title, header, image and definition come from the
    /// type's display.
    /// </summary>
    public class ListWindowManager : Torvozo.PresentationLayer.ListWindowManager
    {
        public ListWindowManager(TypeDisplay typeDisplay, object[] items)
            : base(typeDisplay.Icon, typeDisplay.PluralText, typeDisplay.SingularText, typeDisplay.Image, typeDisplay.GlossaryDefinition, items)
        {
        }
    }
}
