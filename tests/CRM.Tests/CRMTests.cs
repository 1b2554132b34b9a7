using System;
using DallaBex;
using GCashDeskService;
using GCRMService;
using Torvozo.CRMServices;
using Torvozo.Services;
using Xunit;

namespace CRM.Tests
{
    // The CRM back end joined to the CRM managers as the cash desk's start joins it, on the
    // databases made by db/setup (company 01 of GData, DallaBex). The machine has no lock key, so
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
        readonly LoginView Login = new LoginView { CompanyId = "01", UserId = "01|ADMIN" };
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
            B2CCustomerView customer = SaveNewCustomer("Martin");

            Assert.Equal("ZZ" + (LastClientCode + 1).ToString("0000000"), customer.InternalReference);
            Assert.Equal("01|" + customer.InternalReference, customer.Id);
            var found = (B2CCustomerView)B2CCustomerServiceManager.MyInstance.GetFullView(Login, customer.Id);
            Assert.Equal("Martin Anne", found.StringRepresentation);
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
            Assert.Null(customer.Id);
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
            Assert.Equal("Order|Pending|01|ZZ" + ((long)LastOrderCode + 1).ToString("0000000"), order.Id);
            var found = (OrderView)OrderServiceManager.MyInstance.GetFullView(Login, order.Id);
            Assert.Equal(customer.Id, found.B2CCustomerId);
            Assert.Equal("WEB-42", found.ExternalReference);
            Assert.Equal(OrderDeliveryModeEnum.DELIVERY, found.DeliveryMode);
            Assert.Equal(OrderStatusEnum.Pending, found.Status);
        }

        [Fact]
        public void AmountsAreWrittenAsTheirCurrencyWritesThem()
        {
            GData.GGData GD = GData.GDGlobal.GD;
            Assert.True(GD.BeginTransaction());
            try
            {
                var euro = new GData.GCurrency();
                euro.CompanyCode.Value = "01";
                euro.Code.Value = "978";
                euro.CodeAlpha.Value = "EUR";
                euro.Label.Value = "Euro";
                euro.CFormat.Value = "0.00";
                euro.WithBlank.Value = true;
                euro.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn;
                Assert.True(euro.AddNew(false), GD.Error.ToString());

                CurrencyView currency = CurrencyServiceManager.MyInstance.GetCurrency("01|978");

                Assert.Equal("Euro", currency.StringRepresentation);
                Assert.Equal(12.5m.ToString("0.00") + " EUR", CurrencyServiceManager.MyInstance.Format(12.5m, currency));
                Assert.Null(CurrencyServiceManager.MyInstance.GetCurrency("01|999"));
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
            ValidationView persons = B2CCustomerServiceManager.MyInstance.GetB2CCustomerRight(new LoginView { CompanyId = "01", UserId = "01|NOBODY" }, null, B2CCustomerFunctionEnum.GetB2C);
            Assert.False(persons.Value);
            Assert.False(string.IsNullOrEmpty(persons.Message));
        }
    }
}
