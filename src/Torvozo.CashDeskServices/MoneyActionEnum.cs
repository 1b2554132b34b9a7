using System;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// What a money button does: the cash and change movements (named in an action's reference
    /// ids), each opening its money window.
    /// </summary>
    public enum MoneyActionEnum
    {
        CashInOut = 0,
        CashIn,
        CashOut,
        ChangeInOut,
        ChangeIn,
        ChangeOut
    }
}
