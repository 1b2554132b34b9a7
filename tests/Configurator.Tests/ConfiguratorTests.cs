using System;
using System.Data;
using GBasic;
using GInventoryService;
using Torvozo.ConfiguratorServices;
using Torvozo.Services;
using Xunit;

namespace Configurator.Tests
{
    // The configurator's back end (009) joined to the service managers as Program.Main joins it,
    // on the databases made by db/setup (company 01 of GData).
    public class ConfiguratorTests
    {
        static readonly ValidationView Started;

        static ConfiguratorTests()
        {
            Started = GGInventoryService.MyInstance.InitForSplashScreen();
            if (Started == null || Started.Value) Started = GGInventoryService.MyInstance.InitBeforeLogin_ForInventoryUsing();
        }

        static CompanyView Company()
        {
            Assert.True(Started.Value, Started.Message);
            return Array.Find(LoginServiceManager.MyInstance.GetCompanies(), c => c.Id == "01");
        }

        // The login window's steps: the typed user translated with the company, then validated.
        static LoginView Login(CompanyView company, string userCode, out LoginValidationView validation)
        {
            UserView user = LoginServiceManager.MyInstance.GetUser(LoginServiceManager.MyInstance.TranslateUserId(company, userCode));
            validation = LoginServiceManager.MyInstance.ValidateLogin(company, user, "secret");
            return LoginServiceManager.MyInstance.CreateLogin(company, user, null);
        }

        static void Exec(params string[] queries)
        {
            var mdb = new GMDB();
            Assert.True(mdb.Init("GData"));
            foreach (var q in queries) Assert.True(mdb.ExecuteQuery(q));
            mdb.Dispose();
        }

        [Fact]
        public void LoginIsRefusedWithoutTheLockKeyAndNothingIsRegisteredAfterIt()
        {
            LoginView login = Login(Company(), "ADMIN", out LoginValidationView validation);

            // The cash desk of the machine is found by the dongle's lock key, which no machine here has.
            Assert.Equal(LoginValidationValueEnum.UserNotValid, validation.Value);
            Assert.Contains("Lock key", validation.Message);
            Assert.False(LoginServiceManager.MyInstance.FinalizeLoginProcess(login).Value);
            Assert.Empty(TopicServiceManager.MyInstance.RegisteredServices);
        }

        [Fact]
        public void LoginIsRefusedForACompanyThatIsNotInGData()
        {
            Company();
            var validation = LoginServiceManager.MyInstance.ValidateLogin(new CompanyView("99", "None"), new UserView("99~ADMIN", "ADMIN", "ADMIN"), "secret");

            Assert.Equal(LoginValidationValueEnum.CompanyNotValid, validation.Value);
        }

        [Fact]
        public void DataPresentationIsListedAndItsRepresentationSaved()
        {
            Exec("DELETE FROM DataPresentation", "INSERT INTO DataPresentation (CompanyCode, DataType, Representation, SortOrder) VALUES ('01', 0, 0, 0)");
            LoginView login = Login(Company(), "ADMIN", out _);

            // The pad lists the company's rows with its own [name] SQL through ODBC.
            var pad = new GObjectPadDataPresentation(login, false);
            pad.RefreshData();
            Assert.Equal(1, pad.FilteredObjectsNumber);
            object id = pad.ObjectTable.Rows[0][pad.ObjectIdProperty];

            var holder = (GDataPresentationHolder)pad.GetObject(id);
            holder.Representation = DataPresentationRepresentationEnum.CodeName;
            holder.Save();

            var stored = new GData.GDataPresentation();
            Assert.True(stored.Find("01", (GData.GDeclaration.EDataType)0));
            Assert.Equal(GData.GDeclaration.ERepresentation.ERCodeName, stored.Representation);
        }

        [Fact]
        public void ActionPadIsSavedAndListed()
        {
            Exec("DELETE FROM ActionPad");
            LoginView login = Login(Company(), "ADMIN", out _);
            var actionPad = new GData.GActionPad();
            actionPad.CompanyCode.Value = "01";
            actionPad.Code.Value = "PAD";
            actionPad.Label.Value = "Favourites";
            actionPad.XMLDescription = "<ActionPadPanel />";

            new GActionPadHolder(actionPad, true).Save();

            var pad = new GObjectPadActionPad(login, false);
            pad.RefreshData();
            DataRow row = pad.ObjectTable.Rows[0];
            Assert.Equal("Favourites", row["Label"]);
            Assert.Equal(GGBasic.FormatId(new GBString("01"), new GBString("PAD")), row[pad.ObjectIdProperty]);
        }
    }
}
