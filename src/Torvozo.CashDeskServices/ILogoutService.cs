/*
 * Checks whether the given login, shift and transaction allow a logout, answering with a
 * ValidationView.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface ILogoutService {
        Torvozo.Services.ValidationView ValidateLogout(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.ShiftView shift, Torvozo.CashDeskServices.TransactionView transaction);
    }
}
