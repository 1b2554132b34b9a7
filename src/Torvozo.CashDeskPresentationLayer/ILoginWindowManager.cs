using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the login window manager</summary>
    public interface ILoginWindowManager : Torvozo.PresentationLayer.ILoginWindowManager, ISecondaryWindowManager
    {
        /// <summary>gets or sets available login modes</summary>
        OneToOneRelationStruct[] AvailableLoginModes { get; set; }

        /// <summary>gets or sets the login mode</summary>
        OneToOneRelationStruct LoginMode { get; set; }

        /// <summary>gets or sets available sale profile id's</summary>
        ListItem[] AvailableSaleProfiles { get; set; }

        /// <summary>gets or sets the sale profile id</summary>
        string SaleProfileId { get; set; }

        /// <summary>gets or sets the sale profile password</summary>
        string SaleProfilePassword { get; set; }

        /// <summary>gets or sets the required message</summary>
        string RequiredMessage { get; set; }

        /// <summary>true to allow detail informations</summary>
        bool AllowDetails { get; set; }
        
        /// <summary>gets or sets hidden controls</summary>
        Controls4LoginWindowEnum HiddenControls { get; set; }

        /// <summary>gets or sets enabled controls</summary>
        Controls4LoginWindowEnum EnabledControls { get; set; }

        /// <summary>gets or sets a enum value of a control which should be focued on</summary>
        Controls4LoginWindowEnum FocusedControl { get; set; }

        /// <summary>checks the validity of the current display</summary>
        /// <returns>input error enum</returns>
        LoginValidityEnum IsLoginValid();
    }
}
