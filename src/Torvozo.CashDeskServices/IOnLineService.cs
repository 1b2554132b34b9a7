/*
 * Lists servers and counters as OnLineServiceShortView arrays for a login, and requests that an
 * offline server be reconnected, reporting the result in a ValidationView.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IOnLineService {
        Torvozo.CashDeskServices.OnLineServiceShortView[] GetServers(Torvozo.CashDeskServices.LoginView login);
        Torvozo.CashDeskServices.OnLineServiceShortView[] GetCounters(Torvozo.CashDeskServices.LoginView login);
        Torvozo.Services.ValidationView ReconnectServerOffLine(Torvozo.CashDeskServices.LoginView login);
    }
}
