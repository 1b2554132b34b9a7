/*
 * Bit flags for actions allowed in the additional products control; all four together give 0x000F.
 */
using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum EnabledActions4AdditionalProductsControlEnum : int
    {
        None = 0,

        Edit = 0x0001,

        Check = 0x0002,
        AllowModifyProductByMandatoryCheckbox = 0x0004,
        AllowDirectModifyFirstQuantityByActionButtons = 0x0008,
    }
}
