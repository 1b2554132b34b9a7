using GCashDeskService;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;
using LoginValidationView = Torvozo.CashDeskServices.LoginValidationView;
using LoginValidationValueEnum = Torvozo.CashDeskServices.LoginValidationValueEnum;

namespace CashDesk.Tests
{
    // The cash desk's back end joined to the service managers as Program.Main joins it, on the
    // databases made by db/setup (company 01 of GData).
    public class CashDeskTests
    {
        static readonly ValidationView Started;

        static CashDeskTests()
        {
            Started = GGCashDeskService.MyInstance.InitForSplashScreen();
            if (Started == null || Started.Value) Started = GGCashDeskService.MyInstance.InitBeforeLogin();
        }

        // The login window's steps: the typed user and password set as attributes, then validated.
        static LoginValidationView Login(string user)
        {
            Assert.True(Started.Value, Started.Message);
            var login = new LoginView { CompanyId = LoginServiceManager.MyInstance.GetCompanies(new LoginView())[0].Id };
            LoginServiceManager.MyInstance.SetLoginAttribute(login, new AttributeView { AttributeTypeId = "UserAttributeType", Value = user });
            LoginServiceManager.MyInstance.SetLoginAttribute(login, new AttributeView { AttributeTypeId = "UserPasswordAttributeType", Value = "secret" });
            return LoginServiceManager.MyInstance.ValidateLogin(LoginServiceManager.MyInstance.UpdateLoginFromAttributes(login));
        }

        [Fact]
        public void AnUnknownCashierIsRefused()
        {
            LoginValidationView validation = Login("NOBODY");

            // Refused before the connection is tried: not the lock key's refusal.
            Assert.Equal(LoginValidationValueEnum.InvalidUserId, validation.Value);
            Assert.DoesNotContain("Lock key", validation.Message);
        }

        [Fact]
        public void AKnownCashierIsRefusedWithoutTheLockKey()
        {
            LoginValidationView validation = Login("ADMIN");

            // The cash desk of the machine is found by the dongle's lock key, which no machine here has.
            Assert.Equal(LoginValidationValueEnum.InvalidUserId, validation.Value);
            Assert.Contains("Lock key", validation.Message);
        }
    }
}
