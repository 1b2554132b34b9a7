using System;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>describes the functionality of the data carrier permission window manager</summary>
    public interface IDataCarrierPermissionWindowManager : ISecondaryWindowManager
    {
        /// <summary>gets or sets B2C customers</summary>
        OneToOneRelationStruct[] B2CCustomers { get; set; }
        
        /// <summary>gets or sets a B2C customer which is selected</summary>
        OneToOneRelationStruct SelectedB2CCustomer { get; set; }
        
        /// <summary>gets or sets B2B customers</summary>
        OneToOneRelationStruct[] B2BCustomers { get; set; }
        
        /// <summary>gets or sets a B2B customer which is selected</summary>
        OneToOneRelationStruct SelectedB2BCustomer { get; set; }
        
        /// <summary>gets or sets PriceCategories</summary>
        OneToOneRelationStruct[] PriceCategories { get; set; }
        
        /// <summary>gets or sets a PriceCategory which is selected</summary>
        OneToOneRelationStruct SelectedPriceCategory { get; set; }
        
        /// <summary>gets or sets ReloadingProducts</summary>
        OneToOneRelationStruct[] ReloadingProducts { get; set; }
        
        /// <summary>gets or sets a ReloadingProduct which is selected</summary>
        OneToOneRelationStruct SelectedReloadingProduct { get; set; }

        /// <summary>gets or sets a minimum Unit to reload</summary>
        int MinReloadingUnit { get; set; }

        /// <summary>gets or sets a maximum Unit to reload</summary>
        int MaxReloadingUnit { get; set; }

        /// <summary>gets or sets a Unit to reload</summary>
        int ReloadingUnit { get; set; }

        /// <summary>gets or sets Paylater Products</summary>
        OneToOneRelationStruct[] PaylaterProducts { get; set; }

        /// <summary>gets or sets a Paylater Product which is selected</summary>
        OneToOneRelationStruct SelectedPaylaterProduct { get; set; }

        /// <summary>gets or sets a minimal Paylater Time Over date</summary>
        DateTime MinPaylaterTimeOver { get; set; }

        /// <summary>gets or sets a maximal Paylater Time Over date</summary>
        DateTime MaxPaylaterTimeOver { get; set; }

        /// <summary>gets or sets the Paylater Time Over</summary>
        DateTime PaylaterTimeOver { get; set; }

        /// <summary>gets or sets a minimal Paylater Time Reload date</summary>
        DateTime MinPaylaterTimeReload { get; set; }

        /// <summary>gets or sets a maximal Paylater Time Reload date</summary>
        DateTime MaxPaylaterTimeReload { get; set; }

        /// <summary>gets or sets the Paylater Time Reload</summary>
        DateTime PaylaterTimeReload { get; set; }

        /// <summary>gets or sets a minimal start date</summary>
        DateTime MinStartDate { get; set; }

        /// <summary>gets or sets a maximal start date</summary>
        DateTime MaxStartDate { get; set; }

        /// <summary>gets or sets a start date</summary>
        DateTime StartDate { get; set; }

        /// <summary>gets or sets an end date label</summary>
        string EndDateLabel { get; set; }

        /// <summary>gets or sets a minimal cancellation price</summary>
        decimal MinCancellationPrice { get; set; }

        /// <summary>gets or sets a maximal cancellation price</summary>
        decimal MaxCancellationPrice { get; set; }

        /// <summary>gets or sets a cancellation price</summary>
        decimal CancellationPrice { get; set; }

        /// <summary>gets or sets a cancellation price label</summary>
        string CancellationPriceLabel { get; set; }

        /// <summary>gets or sets Refund Products</summary>
        OneToOneRelationStruct[] RefundProducts { get; set; }

        /// <summary>gets or sets a Refund Product which is selected</summary>
        OneToOneRelationStruct SelectedRefundProduct { get; set; }

        /// <summary>gets or sets a minimum credit</summary>
        int MinRefundCredit { get; set; }

        /// <summary>get or sets a maximum credit</summary>
        int MaxRefundCredit { get; set; }
        
        /// <summary>gets or sets a credit</summary>
        int RefundCredit { get; set; }

        /// <summary>gets or sets a credit label</summary>
        string RefundCreditLabel { get; set; }

        /// <summary>gets or sets the enabled controls</summary>
        Controls4DataCarrierPermissionWindowEnum EnabledControls { get; set; }
        
        /// <summary>gets or sets the visible controls</summary>
        Controls4DataCarrierPermissionWindowEnum VisibleControls { get; set; }
    }
}
