/*
 * Bit flags naming the controls of the data carrier permission window; the manager's
 * EnabledControls and VisibleControls each hold an OR of them, e.g. B2CCustomer | StartDate =
 * 0x0021.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4DataCarrierPermissionWindowEnum : int
    {
        None = 0,

        B2CCustomer = 0x0001,

        B2BCustomer = 0x0002,

        PriceCategory = 0x0004,

        ReloadingProduct = 0x0008,

        ReloadingUnit = 0x0010, 

        StartDate = 0x0020, 
        
        CancellationPrice = 0x0040,

        RefundProduct = 0x0080,
        
        RefundCredit = 0x0100,
        
        PaylaterProduct = 0x0200,
        
        PaylaterTimeOver = 0x0400,
        
        PaylaterTimeReload = 0x0800
    }
}
