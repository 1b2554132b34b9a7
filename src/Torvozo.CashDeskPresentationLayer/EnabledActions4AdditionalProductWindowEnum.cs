/*
 * Bit flags for the edits allowed in the additional product window.
 */
using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum EnabledActions4AdditionalProductWindowEnum : int
    {
        None = 0,

        ChangeQuantity = 0x0001,

        ChangeAdditionalQuantity = 0x0002,

        ChangeUnitPrice = 0x0004,
        /// <summary>
        /// The Allow names alias the three bits above, so AllowUnitPriceModification is 0x0004 just
        /// like ChangeUnitPrice.
        /// </summary>
        AllowFirstQuantityModification = ChangeQuantity,
        AllowSecondQuantityModification = ChangeAdditionalQuantity,
        AllowUnitPriceModification = ChangeUnitPrice,
    }
}
