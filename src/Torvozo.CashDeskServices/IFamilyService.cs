/*
 * Looks up one FamilyView by its string identifier on behalf of a login.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface IFamilyService {
        Torvozo.CashDeskServices.FamilyView GetFamily(LoginView login, string familyId);
    }
}
