using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the additional product window manager</summary>
    public interface IAdditionalProductWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets a value indicating whether or not the quantity is displayed</summary>
        bool DisplayQuantity { get; }

        /// <summary>gets a minimal quantity</summary>
        int MinQuantity { get; }

        /// <summary>gets a maximal quantity</summary>
        int MaxQuantity { get; }

        /// <summary>gets or sets a quantity</summary>
        int Quantity { get; set; }

        /// <summary>gets a minimal additional product quantity</summary>
        int MinAdditionalProductQuantity { get; }

        /// <summary>gets a maximal additional product quantity</summary>
        int MaxAdditionalProductQuantity { get; }

        /// <summary>gets or sets an additional product quantity</summary>
        int AdditionalProductQuantity { get; set; }

        /// <summary>gets a minimal unit price</summary>
        decimal MinUnitPrice { get; }

        /// <summary>gets a maximal unit price</summary>
        decimal MaxUnitPrice { get; }

        /// <summary>gets or sets a unit price</summary>
        decimal UnitPrice { get; set; }

        /// <summary>gets a value indicating whether or not decimals are allowed for the unit price</summary>
        bool UnitPriceDecimalAllowed { get; }

        /// <summary>gets or sets the enabled actions</summary>
        EnabledActions4AdditionalProductWindowEnum EnabledActions { get; set; }
    }
}
