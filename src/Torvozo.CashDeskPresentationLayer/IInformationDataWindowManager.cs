using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the information data window manager</summary>
    public interface IInformationDataWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets an information text</summary>
        string InformationText { get; set; }
    }
}
