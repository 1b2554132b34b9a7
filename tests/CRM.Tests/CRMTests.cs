using System;
using System.Linq;
using DallaBex;
using GCashDeskService;
using GCRMService;
using Torvozo.CRMServices;
using Torvozo.Services;
using Xunit;

namespace CRM.Tests
{
    // The CRM back end joined to the CRM managers as the cash desk's start joins it, on the
    // databases made by db/setup (company 1 of GData, DallaBex). The machine has no lock key, so
    // DallaBex finds no cash desk: the tests name one (ZZ) for the codes. Each test writes inside
    // a DallaBex transaction that it rolls back, and puts the code counters of LocalIni\DallaBex.ini
    // back as they were.
    // A cashier of company 1 (ZZCRM) whose profile holds the CRM services, as GuiData's users and
    // rights give them (db/GData.sql ships no such cashier); removed at the end with the services
    // it added.
    public class CRMFixture : IDisposable
    {
        public const string Cashier = "1|ZZCRM";
        static readonly string[] Services = { "SCRMClientManagement", "SCRMCMUpdate", "SCRMCMDelete", "SCRMOrderManagement", "SCRMOMCreateUpdateTicket",
            "SCRMOMCreateUpdatePayment", "SCRMOMDeleteOrder", "SCRMOMMassOrder", "SCRMFamilyManagement", "SCRMFMUpdate", "SCRMConfig" };
        readonly System.Collections.Generic.List<string> _added = new System.Collections.Generic.List<string>();

        public CRMFixture()
        {
            CleanUp();
            foreach (string service in Services)
            {
                if (Convert.ToInt32(Scalar("SELECT COUNT(*) FROM Service WHERE Code=?", service)) > 0) continue;
                Exec("INSERT INTO Service (Code) VALUES (?)", service);
                _added.Add(service);
            }
            Exec("INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'ZZCRM', 'CRM')");
            foreach (string service in Services)
                Exec("INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'ZZCRM', ?)", service);
            Exec("INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'ZZCRM', 'Clara', 'Rey', 1, '1', 'ZZCRM')");
        }

        static void CleanUp()
        {
            Exec("DELETE FROM Cashier WHERE CompanyCode='1' AND Code='ZZCRM'");
            Exec("DELETE FROM ProfileService WHERE Profile_CompanyCode='1' AND Profile_Code='ZZCRM'");
            Exec("DELETE FROM Profile WHERE CompanyCode='1' AND Code='ZZCRM'");
        }

        public void Dispose()
        {
            CleanUp();
            foreach (string service in _added) Exec("DELETE FROM Service WHERE Code=?", service);
        }

        public static int Exec(string sql, params object[] values)
        {
            using (var cn = new System.Data.Odbc.OdbcConnection("DSN=GData"))
            using (var cmd = new System.Data.Odbc.OdbcCommand(sql, cn))
            {
                foreach (object v in values) cmd.Parameters.AddWithValue("p", v ?? DBNull.Value);
                cn.Open();
                return cmd.ExecuteNonQuery();
            }
        }

        public static object Scalar(string sql, params object[] values)
        {
            using (var cn = new System.Data.Odbc.OdbcConnection("DSN=GData"))
            using (var cmd = new System.Data.Odbc.OdbcCommand(sql, cn))
            {
                foreach (object v in values) cmd.Parameters.AddWithValue("p", v);
                cn.Open();
                return cmd.ExecuteScalar();
            }
        }
    }

    public class CRMTests : IDisposable, IClassFixture<CRMFixture>
    {
        static readonly ValidationView Started;

        static CRMTests()
        {
            Started = GGCashDeskService.MyInstance.InitForSplashScreen();
            if (Started == null || Started.Value) Started = GGCashDeskService.MyInstance.InitBeforeLogin();
            if (Started == null || Started.Value) Started = GGCRMService.MyInstance.Init();
        }

        readonly GDallaBex GGC = new GGCGlobal().GGC;
        readonly LoginView Login = new LoginView { CompanyId = "1", UserId = "1|ADMIN" };
        // The CRM cashier of the fixture, and one the company does not know.
        readonly LoginView Clara = new LoginView { CompanyId = "1", UserId = CRMFixture.Cashier };
        readonly LoginView Stranger = new LoginView { CompanyId = "1", UserId = "1|NOBODY" };
        readonly int LastClientCode;
        readonly double LastOrderCode;

        public CRMTests()
        {
            Assert.True(Started.Value, Started.Message);
            GGC.CashDeskCode.Value = "ZZ";
            LastClientCode = GGC.LastClientCode;
            LastOrderCode = GGC.LastOrderCode;
            Assert.True(GGC.BeginTransaction());
        }

        // The client pads join the client types: a system list of GData (db/GData.sql ships it),
        // copied by DallaBex.
        void SeedClientTypes()
        {
            Assert.True(GGC.CopyInfoLabel(new GBasic.GBString("1")));
        }

        public void Dispose()
        {
            bool rollBack = false;
            GGC.EndTransaction(ref rollBack);
            GGC.LastClientCode = LastClientCode;
            GGC.LastOrderCode = LastOrderCode;
        }

        // The customer pad's "new person", the property sheet's save (rights, then UpdateObject),
        // then the pad reading it back.
        B2CCustomerView SaveNewCustomer(string lastName)
        {
            B2CCustomerView customer = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(Login);
            customer.LastName = lastName;
            customer.FirstName = "Anne";
            customer.Kind = B2CCustomerKindEnum.Female;
            customer.Town = "Chamonix";
            ValidationView saved = B2CCustomerServiceManager.MyInstance.UpdateObject(Login, customer);
            Assert.True(saved.Value, saved.Message);
            return customer;
        }

        [Fact]
        public void ACustomerIsNumberedOnTheCashDeskAndReadBack()
        {
            B2CCustomerView customer = SaveNewCustomer("Zanetti");

            Assert.Equal("ZZ" + (LastClientCode + 1).ToString("0000000"), customer.InternalReference);
            Assert.Equal("1|" + customer.InternalReference, customer.Id);
            // The customer pad finds it by its name.
            SeedClientTypes();
            B2CCustomerServiceManager.MyInstance.SetFilters(Login, new FilterView[] { new StringFilterView { Id = "Name", Value = "Zanet" } });
            var rows = B2CCustomerServiceManager.MyInstance.GetDataTable(Login, 1).Rows;
            B2CCustomerServiceManager.MyInstance.SetFilters(Login, null);
            Assert.Equal(customer.Id, (string)Assert.Single(rows.Cast<System.Data.DataRow>())["Id"]);
            var found = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Login, customer.Id);
            Assert.Equal("Zanetti Anne", found.StringRepresentation);
            Assert.Equal(B2CCustomerKindEnum.Female, found.Kind);
            Assert.Equal("Chamonix", found.Town);
            Assert.True(found.BirthDateUnknown);

            // A change goes to the same client.
            found.Town = "Annecy";
            Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Login, found).Value);
            Assert.Equal("Annecy", B2CCustomerServiceManager.MyInstance.GetFastB2CCustomer(Login, customer.Id).Town);
        }

        [Fact]
        public void ACustomerWithoutNameIsRefusedAndNotNumbered()
        {
            B2CCustomerView customer = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(Login);
            customer.FirstName = "Anne";

            ValidationView saved = B2CCustomerServiceManager.MyInstance.UpdateObject(Login, customer);

            Assert.False(saved.Value);
            Assert.False(string.IsNullOrEmpty(saved.Message));
            Assert.Null(B2CCustomerServiceManager.MyInstance.GetFullView(Login, customer.Id));
            Assert.Equal(LastClientCode, GGC.LastClientCode);
        }

        // The order sheet's OK with its mandatory customer left empty: the service refuses the order
        // with its text, and stores and numbers none.
        [Fact]
        public void AnOrderWithoutCustomerIsRefusedAndNotNumbered()
        {
            OrderView order = OrderServiceManager.MyInstance.CreateNewOrder(Login);
            order.ExternalReference = "WEB-43";

            ValidationView saved = OrderServiceManager.MyInstance.UpdateObject(Login, order);

            Assert.False(saved.Value);
            Assert.Equal("The order has no customer: choose its customer.", saved.Message);
            Assert.Null(OrderServiceManager.MyInstance.GetFullView(Login, order.Id));
            Assert.Equal(LastOrderCode, GGC.LastOrderCode);
        }

        // The payment sheet's OK with its mandatory customer and payment type left empty: refused
        // as such an order is, no row in DallaBex's current payments and no number used.
        [Fact]
        public void APaymentWithoutCustomerIsRefusedAndNotNumbered()
        {
            double lastPaymentCode = GGC.LastPayOrderCode;
            string query = "SELECT Code FROM CurrentPaymentOrder";
            GBasic.GMDBResultSet rows = null;
            int before = -1, after = -1;
            Assert.True(GGC.ExecuteQueryWithResult(ref query, ref rows, ref before));
            OrderPaymentView payment = OrderServiceManager.MyInstance.CreateNewOrderPayment(Login);
            payment.CurrencyAmount = 55.40m;

            ValidationView saved = OrderServiceManager.MyInstance.UpdateObject(Login, payment);

            Assert.False(saved.Value);
            Assert.Equal("The payment has no customer: choose its customer.", saved.Message);
            Assert.True(GGC.ExecuteQueryWithResult(ref query, ref rows, ref after));
            Assert.Equal(before, after);
            Assert.Equal(lastPaymentCode, GGC.LastPayOrderCode);
        }

        [Fact]
        public void AnOrderOfACustomerIsNumberedAndReadBack()
        {
            B2CCustomerView customer = SaveNewCustomer("Martin");
            OrderView order = OrderServiceManager.MyInstance.CreateNewOrder(Login);
            Assert.Equal(OrderStatusEnum.Captured, order.Status);
            order.B2CCustomerId = customer.Id;
            order.ExternalReference = "WEB-42";
            order.DeliveryMode = OrderDeliveryModeEnum.DELIVERY;

            ValidationView saved = OrderServiceManager.MyInstance.UpdateObject(Login, order);

            Assert.True(saved.Value, saved.Message);
            Assert.Equal("Order|Pending|1|ZZ" + ((long)LastOrderCode + 1).ToString("0000000"), order.Id);
            var found = (OrderView)OrderServiceManager.MyInstance.GetFullView(Login, order.Id);
            Assert.Equal(customer.Id, found.B2CCustomerId);
            Assert.Equal("WEB-42", found.ExternalReference);
            Assert.Equal(OrderDeliveryModeEnum.DELIVERY, found.DeliveryMode);
            Assert.Equal(OrderStatusEnum.ConfirmedOrder, found.Status);
        }

        // The order pad's "new payment" for the customer of an order, then the payment sheet's save.
        [Fact]
        public void APaymentOfACustomerIsNumberedAndReadBack()
        {
            double lastPaymentCode = GGC.LastPayOrderCode;
            try
            {
                B2CCustomerView customer = SaveNewCustomer("Martin");
                OrderPaymentView payment = OrderServiceManager.MyInstance.CreateNewOrderPayment(Login);
                Assert.Equal(OrderStatusEnum.Captured, payment.Status);
                payment.B2CCustomerId = customer.Id;
                payment.PaymentTypeId = "1|CHQ";
                payment.CurrencyAmount = 25.5m;
                payment.ExternalReference = "WEB-42";

                ValidationView saved = OrderServiceManager.MyInstance.UpdateObject(Login, payment);

                Assert.True(saved.Value, saved.Message);
                Assert.Equal("OrderPayment|Pending|1|ZZ" + ((long)lastPaymentCode + 1).ToString("0000000"), payment.Id);
                var found = (OrderPaymentView)OrderServiceManager.MyInstance.GetFullView(Login, payment.Id);
                Assert.Equal(customer.Id, found.B2CCustomerId);
                Assert.Equal("1|CHQ", found.PaymentTypeId);
                Assert.Equal(25.5m, found.CurrencyAmount);
                Assert.Equal(DateTime.Today, found.OrderPaymentDate);
                Assert.True(found.ValidityEndDateUnknown);
                Assert.Equal(OrderStatusEnum.Pending, found.Status);
            }
            finally
            {
                GGC.LastPayOrderCode = lastPaymentCode;
            }
        }

        // The labels pad's "produce" for the delivery letter of an order: the letter configuration's
        // template is filled with the order and printed through the report engine.
        [Fact]
        public void ADeliveryLetterOfAnOrderGoesToThePrinter()
        {
            LetterConfigurationView configuration = LetterServiceManager.MyInstance.GetLetterConfiguration();
            string template = System.IO.Path.GetTempFileName();
            try
            {
                B2CCustomerView customer = SaveNewCustomer("Martin");
                OrderView order = OrderServiceManager.MyInstance.CreateNewOrder(Login);
                order.B2CCustomerId = customer.Id;
                Assert.True(OrderServiceManager.MyInstance.UpdateObject(Login, order).Value);
                Assert.True(LetterServiceManager.MyInstance.SetLetterConfiguration(new LetterConfigurationView { ReservationLetterTemplate = template }).Value);
                Assert.Equal(template, LetterServiceManager.MyInstance.GetLetterConfiguration().ReservationLetterTemplate);

                ValidationView printed = OrderServiceManager.MyInstance.ProduceLettersAndLabels(Login, OrderLetterAndLabelEnum.DeliveryLetter, new[] { order.Id }, true);

                // Where no printer is installed the letter reaches the engine, which says so.
                Assert.True(printed.Value || printed.Message.Contains("printer"), printed.Message);

                // A label without its template is refused with the engine's message.
                ValidationView labels = OrderServiceManager.MyInstance.ProduceLettersAndLabels(Login, OrderLetterAndLabelEnum.Label, new[] { order.Id }, true);
                Assert.False(labels.Value);
                Assert.Contains("Load report failed", labels.Message);
            }
            finally
            {
                LetterServiceManager.MyInstance.SetLetterConfiguration(configuration);
                System.IO.File.Delete(template);
            }
        }

        // The card list's "add" on a customer sheet: the card read at the desk, then the card panel's
        // save; the cash desk then finds the customer by that card.
        [Fact]
        public void ACardReadAtTheDeskIsAttachedAndFindsItsCustomer()
        {
            B2CCustomerView customer = SaveNewCustomer("Martin");
            ShortView shortCustomer = B2CCustomerServiceManager.MyInstance.GetShortView(Login, customer.Id);
            CardServiceManager.MyInstance.SetCapturedCardId(Login, "ZZ-CARD-1");
            CardView card = CardServiceManager.MyInstance.CreateCard(Login, shortCustomer);
            card.ValidityEndDate = new DateTime(2030, 6, 30);

            ValidationView saved = CardServiceManager.MyInstance.UpdateCard(Login, shortCustomer, card, true);

            Assert.True(saved.Value, saved.Message);
            CardView found = Assert.Single(CardServiceManager.MyInstance.GetCards(Login, shortCustomer));
            Assert.Equal("ZZ-CARD-1", found.Id);
            Assert.Equal(new DateTime(2030, 6, 30), found.ValidityEndDate);
            Assert.True(found.Favourite);
            Assert.Null(found.BlockingReasonId);
            Assert.Equal(customer.Id, B2CCustomerServiceManager.MyInstance.GetB2CCustomerFromCard(Login, "ZZ-CARD-1").Id);

            // Blocked from the card panel (BlockCard): still found, with its reason.
            found.BlockingReasonId = "LOST";
            found.BlockingDate = new DateTime(2026, 12, 1);
            Assert.True(CardServiceManager.MyInstance.BlockCard(Login, shortCustomer, found, false).Value);
            Assert.Equal("LOST", CardServiceManager.MyInstance.GetCard(Login, shortCustomer, "ZZ-CARD-1").BlockingReasonId);
            Assert.Equal(customer.Id, B2CCustomerServiceManager.MyInstance.GetB2CCustomerFromCard(Login, "ZZ-CARD-1").Id);
        }

        // The card panel's "unblock" (the card saved without reason, then UnblockCard), then the card
        // list's "delete"; a cashier the company does not know may not delete.
        [Fact]
        public void ABlockedCardIsUnblockedThenDeleted()
        {
            B2CCustomerView customer = SaveNewCustomer("Martin");
            ShortView shortCustomer = B2CCustomerServiceManager.MyInstance.GetShortView(Login, customer.Id);
            CardServiceManager.MyInstance.SetCapturedCardId(Login, "ZZ-CARD-2");
            CardView card = CardServiceManager.MyInstance.CreateCard(Login, shortCustomer);
            card.BlockingReasonId = "LOST";
            card.BlockingDate = new DateTime(2026, 12, 1);
            Assert.True(CardServiceManager.MyInstance.UpdateCard(Login, shortCustomer, card, true).Value);

            ValidationView unblocked = CardServiceManager.MyInstance.UnblockCard(Login, shortCustomer, card, true);

            Assert.True(unblocked.Value, unblocked.Message);
            Assert.Null(CardServiceManager.MyInstance.GetCard(Login, shortCustomer, "ZZ-CARD-2").BlockingReasonId);
            var stranger = new LoginView { CompanyId = "1", UserId = "1|NOBODY" };
            Assert.False(CardServiceManager.MyInstance.GetCardRight(stranger, shortCustomer, card, CardFunctionEnum.ActionDelete).Value);
            Assert.True(CardServiceManager.MyInstance.DeleteCard(Login, shortCustomer, card).Value);
            Assert.Empty(CardServiceManager.MyInstance.GetCards(Login, shortCustomer));
            Assert.False(CardServiceManager.MyInstance.DeleteCard(Login, shortCustomer, card).Value);
        }

        // The card list names the contract of each card from the contracts of the company.
        [Fact]
        public void TheContractsOfACardAreThoseOfTheCompany()
        {
            GData.GGData GD = GData.GDGlobal.GD;
            Assert.True(GD.BeginTransaction());
            try
            {
                var contract = new GData.GContract();
                contract.CompanyCode.Value = "1";
                contract.Code.Value = "ZZC";
                contract.Label.Value = "Season pass";
                bool commit = false;
                Assert.True(contract.AddNew(ref commit), GD.Error.ToString());

                ShortView[] contracts = CardServiceManager.MyInstance.GetListItem(Login, new CardView { ContractId = "ZZC" }, CardDataListEnum.Contracts);

                Assert.Equal("Season pass", Assert.Single(contracts, c => c.Id == "ZZC").StringRepresentation);
            }
            finally
            {
                GD.EndTransaction(false);
            }
        }

        [Fact]
        public void NoCardIsCreatedWhenNoneWasRead()
        {
            B2CCustomerView customer = SaveNewCustomer("Martin");
            CardServiceManager.MyInstance.SetCapturedCardId(Login, string.Empty);

            Assert.Null(CardServiceManager.MyInstance.CreateCard(Login, B2CCustomerServiceManager.MyInstance.GetShortView(Login, customer.Id)));
        }

        // The family pad's "new family", then two customers joined to it from their sheets; the
        // family's members pad lists them.
        [Fact]
        public void AFamilyIsStoredAndListsItsMembers()
        {
            int lastFamilyCode = GGC.LastFamilyCode;
            SeedClientTypes();
            try
            {

                FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(Login);
                family.Name = "Martin";
                ValidationView saved = FamilyServiceManager.MyInstance.UpdateObject(Login, family);
                Assert.True(saved.Value, saved.Message);
                Assert.Equal("1|ZZ" + (lastFamilyCode + 1).ToString("0000000"), family.Id);
                Assert.Equal("Martin", ((FamilyView)FamilyServiceManager.MyInstance.GetFullView(Login, family.Id)).Name);

                B2CCustomerView head = SaveNewCustomer("Martin");
                head.FamilyId = family.Id;
                head.FamilyHead = true;
                Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Login, head).Value);
                B2CCustomerView child = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(Login);
                child.LastName = "Martin";
                child.FirstName = "Louis";
                child.FamilyId = family.Id;
                Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Login, child).Value);

                var read = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Login, head.Id);
                Assert.Equal(family.Id, read.FamilyId);
                Assert.True(read.FamilyHead);
                B2CCustomerServiceManager.MyInstance.SetLimitation(Login, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.FamilyMembers, family.Id));
                Assert.Equal(1, B2CCustomerServiceManager.MyInstance.GetPagesQuantity(Login));
                var members = B2CCustomerServiceManager.MyInstance.GetDataTable(Login, 1);
                Assert.Equal(new[] { head.Id, child.Id }.OrderBy(i => i), members.Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Id"]).OrderBy(i => i).ToArray());

                // Leaving the family.
                child.FamilyId = null;
                Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Login, child).Value);
                Assert.Null(((B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Login, child.Id)).FamilyId);
                Assert.Single(B2CCustomerServiceManager.MyInstance.GetDataTable(Login, 1).Rows.Cast<System.Data.DataRow>());
            }
            finally
            {
                B2CCustomerServiceManager.MyInstance.SetLimitation(Login, null);
                GGC.LastFamilyCode = lastFamilyCode;
            }
        }

        // The family pad's search by name, then its listing of the page found.
        [Fact]
        public void TheFamilyPadFindsAFamilyByItsName()
        {
            int lastFamilyCode = GGC.LastFamilyCode;
            try
            {
                FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(Login);
                family.Name = "Zabulon";
                Assert.True(FamilyServiceManager.MyInstance.UpdateObject(Login, family).Value);

                FamilyServiceManager.MyInstance.SetFilters(Login, new FilterView[] { new StringFilterView { Id = "Name", Value = "Zabu*" } });
                Assert.True(FamilyServiceManager.MyInstance.GetPagesQuantity(Login) >= 1);
                var rows = FamilyServiceManager.MyInstance.GetDataTable(Login, 1).Rows.Cast<System.Data.DataRow>();

                System.Data.DataRow row = Assert.Single(rows);
                Assert.Equal(family.Id, ((string)row["Id"]).Trim());
                Assert.Equal("Zabulon", ((string)row["Name"]).Trim());
            }
            finally
            {
                FamilyServiceManager.MyInstance.SetFilters(Login, null);
                GGC.LastFamilyCode = lastFamilyCode;
            }
        }

        // The letter window's check before its save: a letter to produce needs its report; the
        // window's default templates are the DesignReport ones.
        [Fact]
        public void ALetterWithoutItsReportIsRefused()
        {
            Assert.False(LetterServiceManager.MyInstance.IsLetterConfigurationModificationAllowed(new LoginView { CompanyId = "1", UserId = "1|NOBODY" }).Value);
            Assert.Contains(LetterServiceManager.MyInstance.GetLetterConfigurationDefaultTemplates(), t => t.Id == "RLetter" && (string)t.DefaultValue == "DesignReport\\ReservationLetter.rpt");
            string template = System.IO.Path.GetTempFileName();
            try
            {
                var configuration = new LetterConfigurationView { ProduceReservationLetter = true, ReservationLetterTemplate = template, ProduceLabel = true, LabelTemplate = "DesignReport\\NoSuchLabel.rpt" };

                LetterConfigurationValidationView checkedView = LetterServiceManager.MyInstance.ValidateLetterConfiguration(configuration);

                Assert.Equal(LetterConfigurationValidationValueEnum.LabelTemplateIsNotValid, checkedView.Value);
                Assert.Contains("NoSuchLabel.rpt", checkedView.Message);
                configuration.ProduceLabel = false;
                Assert.Equal(LetterConfigurationValidationValueEnum.Valid, LetterServiceManager.MyInstance.ValidateLetterConfiguration(configuration).Value);
                configuration.ProduceNonConformityMail = true;
                configuration.NonConformityMailTemplate = "DesignReport\\NoSuchMail.dot";
                Assert.Equal(LetterConfigurationValidationValueEnum.NonconformityMailTemplateIsNotValid, LetterServiceManager.MyInstance.ValidateLetterConfiguration(configuration).Value);
            }
            finally
            {
                System.IO.File.Delete(template);
            }
        }

        [Fact]
        public void AmountsAreWrittenAsTheirCurrencyWritesThem()
        {
            GData.GGData GD = GData.GDGlobal.GD;
            Assert.True(GD.BeginTransaction());
            try
            {
                var dollar = new GData.GCurrency();
                dollar.CompanyCode.Value = "1";
                dollar.Code.Value = "124";
                dollar.CodeAlpha.Value = "CAD";
                dollar.Label.Value = "Canadian dollar";
                dollar.CFormat.Value = "0.00";
                dollar.WithBlank.Value = true;
                dollar.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn;
                Assert.True(dollar.AddNew(false), GD.Error.ToString());

                CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency("1|124");

                Assert.Equal("Canadian dollar", currency.StringRepresentation);
                Assert.Equal(12.5m.ToString("0.00") + " CAD", CurrencyServiceManager.MyInstance.Format(12.5m, currency));
                Assert.Null(CurrencyServiceManager.MyInstance.GetCurrency("1|999"));
            }
            finally
            {
                GD.EndTransaction(false);
            }
        }

        // The cash desk's customer actions, customer list and its windows ask the rights of the
        // cashier's profile (the client management, the client update for the quick group
        // wizard); the window of a person shows no groups page, that of a company none of a
        // person's pages.
        [Fact]
        public void TheCustomerWindowsFollowTheCashiersProfile()
        {
            foreach (B2CCustomerFunctionEnum function in new[] { B2CCustomerFunctionEnum.GetB2C, B2CCustomerFunctionEnum.GetB2B, B2CCustomerFunctionEnum.GetGroup })
            {
                Assert.True(B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(Clara, null, function).Value);
                ValidationView refused = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(Stranger, null, function);
                Assert.False(refused.Value);
                Assert.False(string.IsNullOrEmpty(refused.Message));
            }
            Assert.False(B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(Clara, null, B2CCustomerFunctionEnum.ReadPassword).Value);
            Assert.True(Torvozo.CRMApplication.CRMApplicationHelper.IsB2CCustomerObjectPadAllowed(Clara));
            Assert.False(Torvozo.CRMApplication.CRMApplicationHelper.IsB2CCustomerObjectPadAllowed(Stranger));
            Assert.True(Torvozo.CRMApplication.CRMApplicationHelper.IsGroupWizardAllowed(Clara));
            Assert.False(Torvozo.CRMApplication.CRMApplicationHelper.IsGroupWizardAllowed(Stranger));

            AvailableProperties4B2CCustomerWindow person = B2CCustomerServiceManager.MyInstance.GetHiddenProperties(Clara, B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(Clara));
            Assert.True(person.HasFlag(AvailableProperties4B2CCustomerWindow.Groups));
            Assert.False(person.HasFlag(AvailableProperties4B2CCustomerWindow.CardList));
            AvailableProperties4B2CCustomerWindow company = B2CCustomerServiceManager.MyInstance.GetHiddenProperties(Clara, B2CCustomerServiceManager.MyInstance.CreateNewB2BCustomer(Clara));
            Assert.False(company.HasFlag(AvailableProperties4B2CCustomerWindow.Groups));
            Assert.True(company.HasFlag(AvailableProperties4B2CCustomerWindow.CardList));
            Assert.True(company.HasFlag(AvailableProperties4B2CCustomerWindow.Family));
        }

        static System.Collections.Generic.Dictionary<string, AttributeView> Attributes(params string[] idsAndValues)
        {
            var attributes = new System.Collections.Generic.Dictionary<string, AttributeView>();
            for (int i = 0; i < idsAndValues.Length; i += 2)
                attributes[idsAndValues[i]] = new AttributeView { AttributeTypeId = idsAndValues[i], Value = idsAndValues[i + 1] };
            return attributes;
        }

        // The customer list's "new company" (its additional data window), then a person joined to
        // it: the company's groups page lists its persons, the customer list finds the company by
        // its name after the clients, and a person leaves it from the groups page.
        [Fact]
        public void ACompanyCustomerListsItsPersons()
        {
            SeedClientTypes();
            GData.GGData GD = GData.GDGlobal.GD;
            Assert.True(GD.BeginTransaction());
            try
            {
                B2CCustomerView company = B2CCustomerServiceManager.MyInstance.CreateNewB2BCustomer(Clara);
                Assert.Equal(B2CCustomerContactTypeEnum.B2BCustomer, company.ContactType);
                Assert.Equal(new[] { "Code", "EMail", "Name", "Town" }, company.GenericAttributeTypes.Keys.OrderBy(k => k).ToArray());
                company.GenericAttributes = Attributes("Code", "ZZB", "Name", "Zebra Ski Club", "Town", "Morzine");
                ValidationView saved = B2CCustomerServiceManager.MyInstance.UpdateObject(Clara, company);
                Assert.True(saved.Value, saved.Message);
                var read = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Clara, company.Id);
                Assert.Equal("Zebra Ski Club", read.StringRepresentation);
                Assert.Equal("ZZB", read.InternalReference);
                Assert.Equal("Morzine", read.Town);
                Assert.Equal(AttributeValueRestrictionsEnum.Readonly, read.GenericAttributeTypes["Code"].AttributeValueRestrictions);

                B2CCustomerView person = SaveNewCustomer("Zebulon");
                person.B2BCustomerId = "1|ZZB";
                Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Clara, person).Value);
                B2CCustomerServiceManager.MyInstance.SetLimitation(Clara, new B2CCustomerLimitationView(B2CCustomerLimitationEnum.Children, company.Id));
                System.Data.DataRow member = Assert.Single(B2CCustomerServiceManager.MyInstance.GetDataTable(Clara, 1).Rows.Cast<System.Data.DataRow>());
                Assert.Equal(person.Id, (string)member["Id"]);
                B2CCustomerServiceManager.MyInstance.SetLimitation(Clara, null);

                B2CCustomerServiceManager.MyInstance.SetFilters(Clara, new FilterView[] { new StringFilterView { Id = "Name", Value = "Zeb" } });
                var rows = B2CCustomerServiceManager.MyInstance.GetDataTable(Clara, 1).Rows.Cast<System.Data.DataRow>().ToArray();
                Assert.Equal(new[] { person.Id, company.Id }, rows.Select(r => (string)r["Id"]).ToArray());
                Assert.Equal("Morzine", (string)rows[1]["Town"]);

                ValidationView left = B2CCustomerLinkServiceManager.MyInstance.RemoveChildLink(Clara, B2CCustomerServiceManager.MyInstance.GetShortView(Clara, company.Id), B2CCustomerServiceManager.MyInstance.GetShortView(Clara, person.Id));
                Assert.True(left.Value, left.Message);
                Assert.Null(((B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Clara, person.Id)).B2BCustomerId);
            }
            finally
            {
                B2CCustomerServiceManager.MyInstance.SetLimitation(Clara, null);
                B2CCustomerServiceManager.MyInstance.SetFilters(Clara, null);
                GD.EndTransaction(false);
            }
        }

        // The cash desk's quick group wizard (SelectB2CCustomer): the group named, its members
        // given names, then stored; the group is a family headed by its first member, found by
        // the family list and by the customer list, and edited again with its members.
        [Fact]
        public void TheGroupWizardMakesAFamilyOfItsMembers()
        {
            int lastFamilyCode = GGC.LastFamilyCode;
            SeedClientTypes();
            try
            {
                B2CCustomerView group = B2CCustomerServiceManager.MyInstance.CreateNewFastB2CCustomerGroup(Clara);
                Assert.Equal(B2CCustomerContactTypeEnum.B2CCustomerGroup, group.ContactType);
                Assert.Equal("Name", Assert.Single(group.GenericAttributeTypes.Keys));
                group.GenericAttributes = Attributes("Name", "Zorglub");
                B2CCustomerView[] members = B2CCustomerServiceManager.MyInstance.CreateNewFastB2CCustomers(Clara, group, 2);
                Assert.All(members, m => Assert.Equal("Zorglub", m.LastName));
                members[0].GenericAttributes = Attributes("LastName", "Zorglub", "FirstName", "Anne");
                members[1].GenericAttributes = Attributes("LastName", "Zorglub", "FirstName", "Paul");

                ValidationView saved = B2CCustomerServiceManager.MyInstance.UpdateFastB2CCustomers(Clara, group, null, members);

                Assert.True(saved.Value, saved.Message);
                string familyId = "1|ZZ" + (lastFamilyCode + 1).ToString("0000000");
                Assert.Equal(familyId, ((B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Clara, members[1].Id)).FamilyId);
                Assert.True(((B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Clara, members[0].Id)).FamilyHead);
                FamilyServiceManager.MyInstance.SetFilters(Clara, new FilterView[] { new StringFilterView { Id = "Name", Value = "Zorg" } });
                System.Data.DataRow family = Assert.Single(FamilyServiceManager.MyInstance.GetDataTable(Clara, 1).Rows.Cast<System.Data.DataRow>());
                Assert.Equal(familyId, ((string)family["Id"]).Trim());
                Assert.Equal("Zorglub Anne", ((string)family["FamilyHeadName"]).Trim());
                B2CCustomerServiceManager.MyInstance.SetFilters(Clara, new FilterView[] { new StringFilterView { Id = "Name", Value = "Zorg" } });
                Assert.Contains(group.Id, B2CCustomerServiceManager.MyInstance.GetDataTable(Clara, 1).Rows.Cast<System.Data.DataRow>().Select(r => (string)r["Id"]));
                Assert.Equal(new[] { "Anne", "Paul" }, B2CCustomerServiceManager.MyInstance.GetExistingFastChildren(Clara, group).Select(m => m.FirstName).OrderBy(n => n).ToArray());

                // Paul leaves the group from its members list.
                Assert.True(B2CCustomerLinkServiceManager.MyInstance.RemoveChildLink(Clara, B2CCustomerServiceManager.MyInstance.GetShortView(Clara, group.Id), B2CCustomerServiceManager.MyInstance.GetShortView(Clara, members[1].Id)).Value);
                Assert.Equal("Anne", Assert.Single(B2CCustomerServiceManager.MyInstance.GetExistingFastChildren(Clara, group)).FirstName);
            }
            finally
            {
                FamilyServiceManager.MyInstance.SetFilters(Clara, null);
                B2CCustomerServiceManager.MyInstance.SetFilters(Clara, null);
                GGC.LastFamilyCode = lastFamilyCode;
            }
        }

        // A card chosen at the desk for its customer (CRMApplicationHelper.ValidateCardForB2CCustomer):
        // a blocked card, or one out of date, warns where DallaBex's configuration asks to warn of
        // cards that are not valid; a card that finds no customer warns where the clients are
        // identified by their badge.
        [Fact]
        public void ABlockedCardWarnsWhenItsCustomerIsChosen()
        {
            bool warnIfNotValid = GGC.CConfig.WarnIfNotValid.Value;
            DallaBex.GDeclaration.EIDClient idClient = GGC.CConfig.IdClient;
            try
            {
                B2CCustomerView customer = SaveNewCustomer("Martin");
                ShortView shortCustomer = B2CCustomerServiceManager.MyInstance.GetShortView(Login, customer.Id);
                CardServiceManager.MyInstance.SetCapturedCardId(Login, "ZZ-CARD-3");
                CardView card = CardServiceManager.MyInstance.CreateCard(Login, shortCustomer);
                card.ValidityEndDate = DateTime.Today.AddYears(1);
                card.BlockingReasonId = "LOST";
                card.BlockingDate = DateTime.Today;
                Assert.True(CardServiceManager.MyInstance.UpdateCard(Login, shortCustomer, card, true).Value);
                Assert.Equal(customer.Id, Torvozo.CRMApplication.CRMApplicationHelper.GetB2CCustomerIdFromCardId(Login, "ZZ-CARD-3"));

                GGC.CConfig.WarnIfNotValid.Value = true;
                ValidationView warned = Torvozo.CRMApplication.CRMApplicationHelper.ValidateCardForB2CCustomer(Login, "ZZ-CARD-3", customer.Id);
                Assert.True(warned.Value);
                Assert.False(string.IsNullOrEmpty(warned.Message));

                GGC.CConfig.WarnIfNotValid.Value = false;
                Assert.True(string.IsNullOrEmpty(Torvozo.CRMApplication.CRMApplicationHelper.ValidateCardForB2CCustomer(Login, "ZZ-CARD-3", customer.Id).Message));

                GGC.CConfig.IdClient = DallaBex.GDeclaration.EIDClient.EIDCBadge;
                Assert.True(Torvozo.CRMApplication.CRMApplicationHelper.WarnIfNullOnB2CCustomerSelection(Login));
                GGC.CConfig.IdClient = DallaBex.GDeclaration.EIDClient.EIDCCashDesk;
                Assert.False(Torvozo.CRMApplication.CRMApplicationHelper.WarnIfNullOnB2CCustomerSelection(Login));
            }
            finally
            {
                GGC.CConfig.WarnIfNotValid.Value = warnIfNotValid;
                GGC.CConfig.IdClient = idClient;
            }
        }

        static string Listing(CrystalDecisions.CrystalReports.Engine.ReportDocument report)
        {
            string file = System.IO.Path.GetTempFileName();
            try
            {
                report.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Text, file);
                return System.IO.File.ReadAllText(file);
            }
            finally
            {
                System.IO.File.Delete(file);
            }
        }

        // The history pages of a customer's window: its orders, its miles (and balance), its sales
        // and its family's members.
        [Fact]
        public void ACustomersHistoryReportsListItsOrdersAndItsFamily()
        {
            int lastFamilyCode = GGC.LastFamilyCode;
            try
            {
                B2CCustomerView customer = SaveNewCustomer("Martin");
                OrderView order = OrderServiceManager.MyInstance.CreateNewOrder(Login);
                order.B2CCustomerId = customer.Id;
                order.ExternalReference = "WEB-44";
                Assert.True(OrderServiceManager.MyInstance.UpdateObject(Login, order).Value);
                ShortView shortCustomer = B2CCustomerServiceManager.MyInstance.GetShortView(Login, customer.Id);

                string orders = Listing(B2CCustomerServiceManager.MyInstance.GetOrderHistoryReport(Login, shortCustomer));

                Assert.StartsWith("Martin Anne", orders);
                Assert.Contains(order.InternalReference, orders);
                Assert.Contains("Miles: 0", Listing(B2CCustomerServiceManager.MyInstance.GetMilesHistoryReport(Login, shortCustomer)));
                Assert.DoesNotContain(DateTime.Today.ToShortDateString(), Listing(B2CCustomerServiceManager.MyInstance.GetSaleHistoryReport(Login, shortCustomer)));

                FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(Login);
                family.Name = "Martin";
                Assert.True(FamilyServiceManager.MyInstance.UpdateObject(Login, family).Value);
                customer.FamilyId = family.Id;
                Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Login, customer).Value);
                string members = Listing(B2CCustomerServiceManager.MyInstance.GetFamilyMembersReport(Login, customer));
                Assert.Contains("Martin", members);
                Assert.Contains("Anne", members);
            }
            finally
            {
                GGC.LastFamilyCode = lastFamilyCode;
            }
        }

        // A family member's sheet opened from the customer list (its pad's object and sheet in a
        // property sheet window), applied, then Next to another customer: the member keeps the
        // filiation bond it had (a bond of DallaBex's family link list), and the capture button
        // still draws its image.
        [Fact]
        public void ACustomersSheetKeepsItsFiliationBondAndShowsTheNextCustomer()
        {
            int lastFamilyCode = GGC.LastFamilyCode;
            string linkList = GGC.CConfig.FamilyLinkList.Value, linkCompany = GGC.CConfig.FamilyLink_CompanyCode.Value;
            CRMFixture.Exec("INSERT INTO InfoListItem (InfoList_Code, CompanyCode, Code, Label) VALUES ('ZZL', '1', 'SON', 'Son')");
            try
            {
                GGC.CConfig.FamilyLinkList.Value = "ZZL";
                GGC.CConfig.FamilyLink_CompanyCode.Value = "1";
                FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(Clara);
                family.Name = "Martin";
                Assert.True(FamilyServiceManager.MyInstance.UpdateObject(Clara, family).Value);
                B2CCustomerView son = SaveNewCustomer("Martin");
                son.FamilyId = family.Id;
                son.FiliationBondId = "SON";
                Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Clara, son).Value);
                B2CCustomerView other = SaveNewCustomer("Zanetti");

                using (var pad = new Torvozo.CRMApplication.B2CCustomerObjectPadWindowManager(Clara, false))
                using (var form = new TorvoZo.Windows.Forms.PropertySheetForm(new[] { pad.GetObject(son.Id) }))
                {
                    System.Drawing.Size size;
                    form.PropertySheetControl = pad.GetPropertySheetControl(son.Id, out size);
                    form.PropertySheetControl.SaveBoundObjects();

                    Assert.Equal("SON", ((B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Clara, son.Id)).FiliationBondId);

                    form.BoundObjects = new[] { pad.GetObject(other.Id) };
                    var capture = (System.Windows.Forms.Button)form.PropertySheetControl.Controls.Find("buttonCapture", true)[0];
                    Assert.True(capture.Image.Width > 0);
                }
            }
            finally
            {
                GGC.CConfig.FamilyLinkList.Value = linkList;
                GGC.CConfig.FamilyLink_CompanyCode.Value = linkCompany;
                CRMFixture.Exec("DELETE FROM InfoListItem WHERE InfoList_Code='ZZL' AND CompanyCode='1' AND Code='SON'");
                GGC.LastFamilyCode = lastFamilyCode;
            }
        }

        // A family's sheet opened from the family list: its type picker offers the family types
        // (the info list that DallaBex's configuration names) and shows the family's own.
        [Fact]
        public void AFamilysSheetShowsItsType()
        {
            int lastFamilyCode = GGC.LastFamilyCode;
            string typeList = GGC.CConfig.FamilyTypeList.Value, typeCompany = GGC.CConfig.FamilyType_CompanyCode.Value;
            CRMFixture.Exec("INSERT INTO InfoList (CompanyCode, Code, Label) VALUES ('1', 'ZZT', 'Family types')");
            CRMFixture.Exec("INSERT INTO InfoListItem (InfoList_Code, CompanyCode, Code, Label) VALUES ('ZZT', '1', 'BIG', 'Large family'), ('ZZT', '1', 'ONE', 'Single parent')");
            try
            {
                GGC.CConfig.FamilyTypeList.Value = "ZZT";
                GGC.CConfig.FamilyType_CompanyCode.Value = "1";
                FamilyView family = FamilyServiceManager.MyInstance.CreateNewFamily(Clara);
                family.Name = "Martin";
                family.FamilyTypeId = "BIG";
                Assert.True(FamilyServiceManager.MyInstance.UpdateObject(Clara, family).Value);

                using (var pad = new Torvozo.CRMApplication.FamilyObjectPadWindowManager(Clara, null))
                using (var form = new TorvoZo.Windows.Forms.PropertySheetForm(new[] { pad.GetObject(family.Id) }))
                {
                    System.Drawing.Size size;
                    form.PropertySheetControl = pad.GetPropertySheetControl(family.Id, out size);
                    var picker = (TorvoZo.Windows.Forms.OneToOneRelation)form.PropertySheetControl.Controls.Find("oneToOneRelationFamilyType", true)[0];
                    var shown = Assert.IsType<TorvoZo.Windows.Forms.OneToOneRelationStruct>(picker.SelectedObject);
                    Assert.Equal("Large family", shown.DisplayedName);
                    Assert.Equal("BIG", ((ShortView)shown.RelatedObject).Id);
                }
            }
            finally
            {
                GGC.CConfig.FamilyTypeList.Value = typeList;
                GGC.CConfig.FamilyType_CompanyCode.Value = typeCompany;
                CRMFixture.Exec("DELETE FROM InfoListItem WHERE InfoList_Code='ZZT' AND CompanyCode='1'");
                CRMFixture.Exec("DELETE FROM InfoList WHERE Code='ZZT' AND CompanyCode='1'");
                GGC.LastFamilyCode = lastFamilyCode;
            }
        }

        // Company 1's mail server for a test: the SmtpServer stand-in (its mails in the folder), as
        // the cash desk reads it when its cashier logs in.
        static void UseMailServer(object port)
        {
            CRMFixture.Exec("UPDATE Company SET Mail=?, MailServerName=?, MailServerPort=? WHERE Code='1'", port == null ? "" : "desk@example.org", port == null ? "" : "127.0.0.1", port ?? 0);
            Torvozo.CashDeskServices.LoginServiceManager.MyInstance.ValidateLogin(new Torvozo.CashDeskServices.LoginView { CompanyId = "1" });
        }

        // The headers and text of a mail the stand-in kept (its text in base64 where it is not ASCII).
        static string MailText(string mail)
        {
            int text = mail.IndexOf("\r\n\r\n", StringComparison.Ordinal) + 4;
            if (!mail.Substring(0, text).Contains("Content-Transfer-Encoding: base64")) return mail;
            return mail.Substring(0, text) + System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(mail.Substring(text).Replace("\r\n", "")));
        }

        // The order list of a customer and its rights; then, at the production of the order, the
        // delivery mail to the customer (the letter configuration's template, «fields» filled)
        // and the data export of the day.
        [Fact]
        public void AnOrdersMailAndDataExportAreProduced()
        {
            Assert.True(OrderServiceManager.MyInstance.GetOrderRight(Clara, null, OrderFunctionEnum.OrdersReport).Value);
            Assert.False(OrderServiceManager.MyInstance.GetOrderRight(Stranger, null, OrderFunctionEnum.OrdersReport).Value);
            Assert.True(OrderServiceManager.MyInstance.GetOrderPaymentRight(Clara, null, OrderPaymentFunctionEnum.EditB2CCustomerId).Value);
            Assert.True(Torvozo.CRMApplication.CRMApplicationHelper.IsOrderObjectPadAllowed(Clara));
            Assert.False(Torvozo.CRMApplication.CRMApplicationHelper.IsOrderObjectPadAllowed(Stranger));

            LetterConfigurationView configuration = LetterServiceManager.MyInstance.GetLetterConfiguration();
            string root = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "CRMTests" + System.Diagnostics.Process.GetCurrentProcess().Id);
            string mails = System.IO.Path.Combine(root, "Mail"), export = System.IO.Path.Combine(root, "Export");
            System.IO.Directory.CreateDirectory(export);
            System.Net.Sockets.TcpListener server = SmtpServer.Program.Listen(0, mails);
            object[] companyMail = null;
            using (var cn = new System.Data.Odbc.OdbcConnection("DSN=GData"))
            using (var cmd = new System.Data.Odbc.OdbcCommand("SELECT Mail, MailServerName, MailServerPort FROM Company WHERE Code='1'", cn))
            {
                cn.Open();
                using (var reader = cmd.ExecuteReader())
                {
                    reader.Read();
                    companyMail = new object[3];
                    reader.GetValues(companyMail);
                }
            }
            try
            {
                UseMailServer(((System.Net.IPEndPoint)server.LocalEndpoint).Port);
                B2CCustomerView customer = B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(Clara);
                customer.LastName = "Martin";
                customer.FirstName = "Anne";
                customer.EMail = "anne@example.org";
                customer.Address1 = "1 rue du Lac";
                customer.ZipCode = "74400";
                customer.Town = "Chamonix";
                Assert.True(B2CCustomerServiceManager.MyInstance.UpdateObject(Clara, customer).Value);
                OrderView order = OrderServiceManager.MyInstance.CreateNewOrder(Clara);
                order.B2CCustomerId = customer.Id;
                order.ExternalReference = "WEB-45";
                Assert.True(OrderServiceManager.MyInstance.UpdateObject(Clara, order).Value);
                OrderServiceManager.MyInstance.SetLimitation(Clara, new OrderLimitationView(OrderLimitationEnum.B2CCustomer, customer.Id));
                Assert.Equal(order.Id, (string)Assert.Single(OrderServiceManager.MyInstance.GetDataTable(Clara, 1).Rows.Cast<System.Data.DataRow>())["Id"]);
                Assert.True(LetterServiceManager.MyInstance.SetLetterConfiguration(new LetterConfigurationView
                {
                    ProduceReservationMail = true, ReservationMailTemplate = "DesignReport\\ReservationMail.dot", ReservationMailSubject = "Your order",
                    ProduceDataExport = true, DataExportProductionMode = AutomaticDataExportProductionModeEnum.OneFilePerDay, FilePathDataExport = export
                }).Value);

                ValidationView mailed = OrderServiceManager.MyInstance.ProduceLettersAndLabels(Clara, OrderLetterAndLabelEnum.DeliveryMail, new[] { order.Id }, false);

                Assert.True(mailed.Value, mailed.Message);
                string mail = MailText(System.IO.File.ReadAllText(Assert.Single(System.IO.Directory.GetFiles(mails))));
                Assert.Contains("To: anne@example.org", mail);
                Assert.Contains("Subject: Your order", mail);
                Assert.Contains("Dear Martin Anne,", mail);
                Assert.Contains("your order " + order.InternalReference + " (WEB-45)", mail);
                Assert.Contains("74400 Chamonix", mail);

                ValidationView exported = OrderServiceManager.MyInstance.ProduceLettersAndLabels(Clara, OrderLetterAndLabelEnum.DataExport, new[] { order.Id }, false);

                Assert.True(exported.Value, exported.Message);
                string[] lines = System.IO.File.ReadAllLines(System.IO.Path.Combine(export, "Orders" + DateTime.Today.ToString("yyyyMMdd") + ".txt"));
                Assert.Equal(2, lines.Length);
                Assert.StartsWith("OrderReference;ExternalReference;OrderDate;Customer;", lines[0]);
                Assert.StartsWith(order.InternalReference + ";WEB-45;", lines[1]);
                Assert.Contains(";Martin Anne;1 rue du Lac;", lines[1]);
            }
            finally
            {
                OrderServiceManager.MyInstance.SetLimitation(Clara, null);
                LetterServiceManager.MyInstance.SetLetterConfiguration(configuration);
                server.Stop();
                CRMFixture.Exec("UPDATE Company SET Mail=?, MailServerName=?, MailServerPort=? WHERE Code='1'", companyMail);
                Torvozo.CashDeskServices.LoginServiceManager.MyInstance.ValidateLogin(new Torvozo.CashDeskServices.LoginView { CompanyId = "1" });
                System.IO.Directory.Delete(root, true);
            }
        }
    }
}
