using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the customized window manager</summary>
    public interface ICustomizedWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets accept button text</summary>
        string AcceptButtonText { get; set; }

        /// <summary>checks the validity of the current display</summary>
        /// <returns>true if valid, false otherwise</returns>
        bool IsValid();
    }
}
