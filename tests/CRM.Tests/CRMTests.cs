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
    public class CRMTests : IDisposable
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
                var euro = new GData.GCurrency();
                euro.CompanyCode.Value = "1";
                euro.Code.Value = "978";
                euro.CodeAlpha.Value = "EUR";
                euro.Label.Value = "Euro";
                euro.CFormat.Value = "0.00";
                euro.WithBlank.Value = true;
                euro.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn;
                Assert.True(euro.AddNew(false), GD.Error.ToString());

                CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency("1|978");

                Assert.Equal("Euro", currency.StringRepresentation);
                Assert.Equal(12.5m.ToString("0.00") + " EUR", CurrencyServiceManager.MyInstance.Format(12.5m, currency));
                Assert.Null(CurrencyServiceManager.MyInstance.GetCurrency("1|999"));
            }
            finally
            {
                GD.EndTransaction(false);
            }
        }

        [Fact]
        public void TheCustomerPadHoldsNoCompaniesAndNoUnknownCashier()
        {
            // DallaBex keeps persons only.
            Assert.False(B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(Login, null, B2CCustomerFunctionEnum.GetB2B).Value);
            ValidationView persons = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(new LoginView { CompanyId = "1", UserId = "1|NOBODY" }, null, B2CCustomerFunctionEnum.GetB2C);
            Assert.False(persons.Value);
            Assert.False(string.IsNullOrEmpty(persons.Message));
        }
    }
}
