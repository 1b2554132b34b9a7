/*
 * Declares the calls for money tracking: a rights check, money levels read per
 * MoneyLevelSourceEnum and added, and money movements listed and added per shift.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IMoneyService {
        Torvozo.Services.ValidationView GetMoneyRight(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.MoneyFunctionEnum function);
        Torvozo.CashDeskServices.MoneyLevelView[] GetMoneyLevels(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.MoneyLevelSourceEnum source);
        /// <summary>
        /// Returns one MoneyLevelView for the source, where GetMoneyLevels returns the full array.
        /// </summary>
        Torvozo.CashDeskServices.MoneyLevelView GetLastMoneyLevel(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction, Torvozo.CashDeskServices.MoneyLevelSourceEnum source);
        /// <summary>
        /// Takes only the login and the level, with no shift or transaction, unlike the two readers
        /// above.
        /// </summary>
        Torvozo.Services.ValidationView AddMoneyLevel(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.MoneyLevelView moneyLevel);
        Torvozo.CashDeskServices.MoneyMovementView[] GetMoneyMovements(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift);
        Torvozo.Services.ValidationView AddMoneyMovement(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.MoneyMovementView moneyMovement);
    }
}
