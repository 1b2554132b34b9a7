using System;
using System.ComponentModel;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;
using Torvozo.PresentationLayer;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the additional products control manager</summary>
    public interface IAdditionalProductsControlManager : INotifyPropertyChanged, IDisposable
    {
        /// <summary>gets or sets a value indicating whether or not the touch screen extension is used</summary>
        bool UseTouchScreenExtension { get; set; }

        /// <summary>gets or sets the additional products</summary>
        BindingList<AdditionalProduct> AdditionalProducts { get; set; }

        /// <summary>gets or sets the selected additional product</summary>
        AdditionalProduct SelectedAdditionalProduct { get; set; }

        /// <summary>gets the label for the amount without additional products</summary>
        CustomText LabelAmountWithout { get; }

        /// <summary>gets the value of the amount without additional products</summary>
        CustomText ValueAmountWithout { get; }

        /// <summary>gets the label for the additional products amount</summary>
        CustomText LabelAdditionalProductsAmount { get; }

        /// <summary>gets the value of the additional products amount</summary>
        CustomText ValueAdditionalProductsAmount { get; }

        /// <summary>gets the label for the amount with additional products</summary>
        CustomText LabelAmountWith { get; }

        /// <summary>gets the value of the amount with additional products</summary>
        CustomText ValueAmountWith { get; }

        /// <summary>gets an action pad for additional products</summary>
        ActionPad AdditionalProductsPad { get; }

        /// <summary>gets or sets a value indicating whether or not the first quantity is displayed</summary>
        bool DisplayFirstQuantity { get; set; }

        /// <summary>gets or sets the enabled actions</summary>
        EnabledActions4AdditionalProductsControlEnum EnabledActions { get; set; }

        /// <summary>occurs when a value changed</summary>
        event Torvozo.PresentationLayer.ValueChangedEventHandler ValueChanged;

        /// <summary>occurs when a secondary window is required</summary>
        event SecondaryWindowEventHandler SecondaryWindowRequired;

        /// <summary>checks an additional product</summary>
        /// <param name="additionalProductId">an additional product id</param>
        void CheckAdditionalProduct(string additionalProductId);

        /// <summary>edits an additional product</summary>
        /// <param name="additionalProductId">an additional product id</param>
        void EditAdditionalProduct(string additionalProductId);

        /// <summary>processes a key press</summary>
        /// <param name="e">key press event args</param>
        void ProcessKeyPress(KeyPressEventArgs e);
    }
}
