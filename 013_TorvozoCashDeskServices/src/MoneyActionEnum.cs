using System;

namespace Torvozo.CashDeskServices
{
    /// <summary>
    /// What a money button does: the cash and change movements (named in an action's reference
    /// ids) and the money window they open.
    /// </summary>
    public enum MoneyActionEnum
    {
        CashInOut = 0,
        CashIn,
        CashOut,
        ChangeInOut,
        ChangeIn,
        ChangeOut,
        ShowMovementList,
        MakeInPayment,
        MakeOutPayment,
        MakeCorrection,
        MakeOverageCorrection,
        MakeShortageCorrection
    }
}
