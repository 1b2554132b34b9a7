/*
 * Declares the login-side contract: rights checks and grants, key-based and automatic login, and
 * lookups of cultures, companies, sale profiles, users, the cash desk and the season name. It also
 * covers editing login attributes and validating and saving the login. Apart from
 * RetrieveKeyLoginParameters, GetKeyLogin, GetAutoLogon, SetAutoLogon and the restart check, every
 * member takes a LoginView.
 */
namespace Torvozo.CashDeskServices {
    using Torvozo.Services;
    public interface ILoginService {
        Torvozo.Services.ValidationView GetLoginRight(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.LoginFunctionEnum function);
        Torvozo.Services.ValidationView SetLoginRight(Torvozo.CashDeskServices.LoginView login, Torvozo.CashDeskServices.LoginFunctionEnum function, bool authorized);
        /// <summary>
        /// RetrieveKeyLoginParameters and GetKeyLogin take no arguments. The second returns a
        /// LoginView.
        /// </summary>
        Torvozo.Services.ValidationView RetrieveKeyLoginParameters();
        Torvozo.CashDeskServices.LoginView GetKeyLogin();
        Torvozo.CashDeskServices.LoginView GetAutoLogon();
        Torvozo.Services.ValidationView SetAutoLogon(Torvozo.CashDeskServices.LoginView autoLogon);
        Torvozo.Services.ValidationView IsRestartNeededAfterSetAutologon();
        Torvozo.Services.CultureView[] GetCultures(Torvozo.CashDeskServices.LoginView login);
        Torvozo.Services.CultureView GetCulture(LoginView login, string cultureId);
        Torvozo.Services.CompanyView[] GetCompanies(Torvozo.CashDeskServices.LoginView login);
        Torvozo.Services.CompanyView GetCompany(Torvozo.CashDeskServices.LoginView login, string companyId);
        Torvozo.Services.AttributeTypeView[] GetLoginAttributeTypes(Torvozo.CashDeskServices.LoginView login);
        /// <summary>
        /// Returns the attribute types, as the data carrier attribute setters do.
        /// UpdateLoginFromAttributes then returns a LoginView built from the same login.
        /// </summary>
        Torvozo.Services.AttributeTypeView[] SetLoginAttribute(Torvozo.CashDeskServices.LoginView login, Torvozo.Services.AttributeView attribute);
        Torvozo.CashDeskServices.LoginView UpdateLoginFromAttributes(Torvozo.CashDeskServices.LoginView login);
        Torvozo.CashDeskServices.SaleProfileView GetSaleProfile(Torvozo.CashDeskServices.LoginView login, string saleProfileId);
        Torvozo.Services.UserView GetUser(Torvozo.CashDeskServices.LoginView login, string userId);
        /// <summary>
        /// The validator returns a LoginValidationView, while SetLogin returns a plain
        /// ValidationView.
        /// </summary>
        Torvozo.CashDeskServices.LoginValidationView ValidateLogin(Torvozo.CashDeskServices.LoginView login);
        Torvozo.Services.ValidationView SetLogin(Torvozo.CashDeskServices.LoginView login);
        Torvozo.Services.ValidationView LoadCashDeskAfterOnShown(Torvozo.CashDeskServices.LoginView login);
        Torvozo.Services.ShortView GetCashDesk(Torvozo.CashDeskServices.LoginView login);
        string GetSeasonName(Torvozo.CashDeskServices.LoginView login);
    }
}
