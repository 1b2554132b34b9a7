using System;
using System.Data.Odbc;
using System.IO;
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
    // The install root of the tests: a copy of g7/Ini and g7/LocalIni whose GDevice.ini has one
    // virtual printer (queue in <root>/PRINT/WAIT), and in GData a main currency, a cash and a
    // card payment type of company 01 (codes CD*), removed again at the end.
    public class CashDeskFixture : IDisposable
    {
        public readonly string Root = Path.Combine(Path.GetTempPath(), "CashDeskTests" + System.Diagnostics.Process.GetCurrentProcess().Id);
        public readonly ValidationView Started;
        // GData reads its configuration only from a sole Config row.
        public readonly bool SoleConfig;

        public CashDeskFixture()
        {
            string g7 = Environment.GetEnvironmentVariable("G7PATH");
            Copy(Path.Combine(g7, "Ini"), Path.Combine(Root, "Ini"));
            Copy(Path.Combine(g7, "LocalIni"), Path.Combine(Root, "LocalIni"));
            string device = "[Ixnorel]\nVersion=7\n[Database]\nGDevice=GDevice\nMessage=Message\\GMGDevice.mdb\n" +
                "[Device]\nNumberOfCompany=0\nNumberOfPrinter=1\nNumberOfReader=0\n" +
                "[Printer1]\nType=" + (int)GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter + "\nName=Ticket printer\nParam=\n" +
                "PaperSource_" + (int)GDevice.GDeclaration.EPaperSource.EPSPaper + "=01-PAPER\n";
            File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"), device);
            Directory.CreateDirectory(Path.Combine(Root, "LocalIni", "S1"));
            File.WriteAllText(Path.Combine(Root, "LocalIni", "S1", "GDevice.ini"), device);
            Environment.SetEnvironmentVariable("G7PATH", Root);

            CleanUp();
            Exec("GData", "INSERT INTO TCurrency (CompanyCode, Code, CodeAlpha, Label, CodeIso, CurrencyPrecision, CashPrecision, BusinessRound) VALUES ('01', 'CDE', 'EUR', 'Euro', 'EUR', 0.01, 0.01, 0.01)");
            Exec("GData", "INSERT INTO Config (MainCurrency_CompanyCode, MainCurrency_Code, CashPayment_CompanyCode, CashPayment_Code, StartDate, EndDate) VALUES ('01', 'CDE', '01', 'CDCA', '2000-01-01', '2099-12-31')");
            Exec("GData", "INSERT INTO PaymentType (CompanyCode, Code, Label, Sale, DisplayOrder, UseCashDrawer, DefaultCurrency_CompanyCode, DefaultCurrency) VALUES ('01', 'CDCA', 'Cash', 1, 1, 1, '01', 'CDE')");
            Exec("GData", "INSERT INTO PaymentType (CompanyCode, Code, Label, Sale, DisplayOrder, UseCashDrawer, DefaultCurrency_CompanyCode, DefaultCurrency) VALUES ('01', 'CDCB', 'Card', 1, 2, 0, '01', 'CDE')");
            // A day pass at 30 in the price group "Standard", whose calendar has one period type.
            Exec("GData", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label) VALUES ('01', 'CDT', 1, 1, 'Day pass')");
            Exec("GData", "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid) VALUES ('01', '01', 'GESKI', '01', 'CDT', 1, 1, 1)");
            Exec("GData", "INSERT INTO Calendar (CompanyCode, Code, Label, Type, PeriodType_Code) VALUES ('01', 'CDC', 'Season', 0, 'CDP')");
            Exec("GData", "INSERT INTO PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('01', 'CDC', 0, 'CDP', 'High')");
            Exec("GData", "INSERT INTO PriceGroup (CompanyCode, Code, Label, type, Sale, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('01', 'CDS', 'Standard', 1, 1, '01', 'CDC', 0)");
            Exec("GData", "INSERT INTO Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) " +
                "VALUES ('01', '01', 'CDS', '01', 'CDT', 1, '01', 'CDC', 0, 'CDP', '01', 'CDE', 30)");

            SoleConfig = Convert.ToInt32(Scalar("GData", "SELECT COUNT(*) FROM Config")) == 1;
            Started = GGCashDeskService.MyInstance.InitForSplashScreen();
            if (Started == null || Started.Value) Started = GGCashDeskService.MyInstance.InitBeforeLogin();
        }

        static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from)) File.Copy(file, Path.Combine(to, Path.GetFileName(file)), true);
            foreach (string dir in Directory.GetDirectories(from)) Copy(dir, Path.Combine(to, Path.GetFileName(dir)));
        }

        void CleanUp()
        {
            Exec("GData", "DELETE FROM TCurrency WHERE Code='CDE'");
            Exec("GData", "DELETE FROM Config WHERE MainCurrency_Code='CDE'");
            Exec("GData", "DELETE FROM PaymentType WHERE Code IN ('CDCA', 'CDCB')");
            foreach (string t in new[] { "Ticket WHERE Code='CDT'", "ParamTicket WHERE Ticket_Code='CDT'", "Calendar WHERE Code='CDC'", "PeriodType WHERE Calendar_Code='CDC'", "PriceGroup WHERE Code='CDS'", "Price WHERE Ticket_Code='CDT'" })
                Exec("GData", "DELETE FROM " + t);
        }

        public void Dispose()
        {
            CleanUp();
            // The shifts of the tests' cashiers (CD*), in GSale and in the accounting.
            Exec("GSale", "DELETE FROM SOperation WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE UserCode LIKE 'CD%')");
            Exec("GSale", "DELETE FROM SCashState WHERE UserCode LIKE 'CD%'");
            Exec("GAccount01", "DELETE FROM SaleOperation WHERE CashState_InternalRef IN (SELECT InternalRef FROM CashState WHERE UserCode LIKE 'CD%')");
            Exec("GAccount01", "DELETE FROM CashState WHERE UserCode LIKE 'CD%'");
            Directory.Delete(Root, true);
        }

        public static int Exec(string dsn, string sql, params object[] values)
        {
            using (var cn = new OdbcConnection("DSN=" + dsn))
            using (var cmd = new OdbcCommand(sql, cn))
            {
                foreach (object v in values) cmd.Parameters.AddWithValue("p", v);
                cn.Open();
                return cmd.ExecuteNonQuery();
            }
        }

        public static object Scalar(string dsn, string sql, params object[] values)
        {
            using (var cn = new OdbcConnection("DSN=" + dsn))
            using (var cmd = new OdbcCommand(sql, cn))
            {
                foreach (object v in values) cmd.Parameters.AddWithValue("p", v);
                cn.Open();
                return cmd.ExecuteScalar();
            }
        }
    }

    // The cash desk's back end joined to the service managers as Program.Main joins it, on the
    // databases made by db/setup (company 01 of GData).
    public class CashDeskTests : IClassFixture<CashDeskFixture>
    {
        readonly CashDeskFixture F;

        public CashDeskTests(CashDeskFixture fixture)
        {
            F = fixture;
        }

        // The login window's steps: the typed user and password set as attributes, then validated.
        LoginValidationView Login(string user, out LoginView login)
        {
            Assert.True(F.Started.Value, F.Started.Message);
            login = new LoginView { CompanyId = LoginServiceManager.MyInstance.GetCompanies(new LoginView())[0].Id };
            LoginServiceManager.MyInstance.SetLoginAttribute(login, new AttributeView { AttributeTypeId = "UserAttributeType", Value = user });
            LoginServiceManager.MyInstance.SetLoginAttribute(login, new AttributeView { AttributeTypeId = "UserPasswordAttributeType", Value = "secret" });
            return LoginServiceManager.MyInstance.ValidateLogin(LoginServiceManager.MyInstance.UpdateLoginFromAttributes(login));
        }

        [Fact]
        public void AnUnknownCashierIsRefused()
        {
            LoginView login;
            LoginValidationView validation = Login("NOBODY", out login);

            // Refused before the connection is tried: not the lock key's refusal.
            Assert.Equal(LoginValidationValueEnum.InvalidUserId, validation.Value);
            Assert.DoesNotContain("Lock key", validation.Message);
        }

        [Fact]
        public void AKnownCashierIsRefusedWithoutTheLockKey()
        {
            LoginView login;
            LoginValidationView validation = Login("ADMIN", out login);

            // The cash desk of the machine is found by the dongle's lock key, which no machine here has.
            Assert.Equal(LoginValidationValueEnum.InvalidUserId, validation.Value);
            Assert.Contains("Lock key", validation.Message);
        }

        // The jobs behind the lock key: a cashier of its own for each test (the login window has
        // set the user), with a new shift at the cash desk the lock key would have named.
        ShiftView NewShift(out LoginView login)
        {
            Assert.True(F.SoleConfig, "GData's Config holds another test's row too");
            Login("CD" + (DateTime.Now.Ticks % 100000000), out login);
            ShiftView shift = ShiftServiceManager.MyInstance.CreateShift(login);
            Assert.NotNull(shift);
            Assert.True(ShiftServiceManager.MyInstance.OpenShift(login, shift).Value);
            return shift;
        }

        // A line as the sales screen makes it: product and price category chosen, quantity typed,
        // then priced by the product service.
        static ProductOperationView Line(LoginView login, ShiftView shift, TransactionView transaction, string priceCategory, int quantity)
        {
            ProductView product = ProductOperationServiceManager.MyInstance.GetProduct(login, "01|CDT|1");
            var line = new ProductOperationView { ProductId = product.Id, StringRepresentation = product.StringRepresentation, PriceCategoryId = priceCategory, Quantity = quantity, ValidityStartDate = DateTime.Today, NoValidityEndDate = true };
            ProductOperationServiceManager.MyInstance.SetProductUnitPrice(login, shift, transaction, line);
            return line;
        }

        static PaymentOperationView Payment(string type, decimal amount)
        {
            return new PaymentOperationView(Guid.NewGuid().ToString(), "01|" + type, type, amount, null, false);
        }

        // A sale as the cash desk makes it: sell, pay, issue at the end of the transaction, close.
        static TransactionView Sell(LoginView login, ShiftView shift)
        {
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            Assert.Contains(ProductOperationServiceManager.MyInstance.GetPriceCategories(login, shift, transaction, null), p => p.Id == "01|CDS");
            ProductOperationView line = Line(login, shift, transaction, "01|CDS", 2);
            Assert.Equal(30m, line.UnitPrice);
            Assert.True(TransactionServiceManager.MyInstance.AddProductOperation(login, shift, transaction, line).Value);
            // A line taken and cancelled again.
            ProductOperationView cancelled = Line(login, shift, transaction, "01|CDS", 1);
            TransactionServiceManager.MyInstance.AddProductOperation(login, shift, transaction, cancelled);
            Assert.True(TransactionServiceManager.MyInstance.RemoveProductOperation(login, shift, transaction, cancelled).Value);
            Assert.Equal(60m, transaction.Amount);

            // Mixed payment: card 20, cash 50, and the change of 10 given back in cash.
            TransactionServiceManager.MyInstance.AddPaymentOperation(login, shift, transaction, Payment("CDCB", 20m));
            TransactionServiceManager.MyInstance.AddPaymentOperation(login, shift, transaction, Payment("CDCA", 50m));
            Assert.Equal(-10m, transaction.RemainingAmount);
            TransactionServiceManager.MyInstance.AddPaymentOperation(login, shift, transaction, Payment("CDCA", -10m));
            Assert.Equal(0m, transaction.RemainingAmount);
            return transaction;
        }

        [Fact]
        public void ASalePaidInCardAndCashIsIssuedAndClosedIntoTheShift()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);

            Assert.Equal(IssuingAutomaticModeEnum.Transaction, IssuingServiceManager.MyInstance.GetIssuingPreference(login, shift, transaction).IssuingAutomaticMode);
            int waiting = Directory.Exists(Path.Combine(F.Root, "PRINT", "WAIT")) ? Directory.GetFiles(Path.Combine(F.Root, "PRINT", "WAIT")).Length : 0;
            IssuingView[] issuings = IssuingServiceManager.MyInstance.StartBatchTicketsIssuing(login, shift, transaction,
                TransactionServiceManager.MyInstance.GetProductOperations(login, shift, transaction));
            Assert.Equal(IssuingStatusEnum.IssuingInWaitingQueue, Assert.Single(issuings).Status);
            Assert.Equal(waiting + 2, Directory.GetFiles(Path.Combine(F.Root, "PRINT", "WAIT")).Length);

            ValidationView closed = TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction);

            Assert.True(closed.Value, closed.Message);
            string where = " FROM SOperation WHERE SCashState_InternalRef=? AND TransactionCode=? AND OperationType=?";
            int code = int.Parse(transaction.TransactionNumber);
            Assert.Equal("CDT", CashDeskFixture.Scalar("GSale", "SELECT TicketCode" + where, shift.Id, code, 0));
            Assert.Equal(2, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT Quantity" + where, shift.Id, code, 0)));
            Assert.Equal(3, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT COUNT(*)" + where, shift.Id, code, 3)));
            Assert.Equal(40.0, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT SUM(Amount)" + where + " AND PaymentTypeCode='CDCA'", shift.Id, code, 3)));
            Assert.Equal(60.0, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT Amount" + where, shift.Id, code, 2)));
            // The transaction is gone from the open ones.
            Assert.Null(TransactionServiceManager.MyInstance.GetTransaction(login, transaction.Id));
        }

        [Fact]
        public void AnEmptyBasketAndAShortPaymentAreNotClosed()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);

            Assert.False(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);

            TransactionServiceManager.MyInstance.AddProductOperation(login, shift, transaction, Line(login, shift, transaction, "01|CDS", 2));
            TransactionServiceManager.MyInstance.AddPaymentOperation(login, shift, transaction, Payment("CDCA", 50m));
            Assert.False(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);

            Assert.Equal(0, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT COUNT(*) FROM SOperation WHERE SCashState_InternalRef=?", shift.Id)));
        }

        [Fact]
        public void MoneyPutInAndTakenOutIsACashPaymentOfTheShift()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);

            Assert.True(MoneyServiceManager.MyInstance.AddMoneyMovement(login, shift, new MoneyMovementView("01|", DateTime.Now, 100m, MoneyMovementTypeEnum.InPayment)).Value);
            Assert.True(MoneyServiceManager.MyInstance.AddMoneyMovement(login, shift, new MoneyMovementView("01|", DateTime.Now, 30m, MoneyMovementTypeEnum.OutPayment)).Value);

            Assert.Equal(70.0, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT SUM(Amount) FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=3 AND PaymentTypeCode='CDCA'", shift.Id)));
            Assert.Equal(2, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT COUNT(DISTINCT TransactionCode) FROM SOperation WHERE SCashState_InternalRef=?", shift.Id)));
        }

        [Fact]
        public void AClosedShiftHandsItsSalesToTheAccounting()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);
            Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);

            Assert.True(ShiftServiceManager.MyInstance.ValidateCloseShift(login, shift).Value);
            Assert.True(ShiftServiceManager.MyInstance.SetShiftAccountingDate(login, shift, DateTime.Today.AddDays(-1)).Value);
            ValidationView closed = ShiftServiceManager.MyInstance.CloseShift(login, shift, false);

            Assert.True(closed.Value, closed.Message);
            Assert.Null(ShiftServiceManager.MyInstance.GetCurrentShift(login));
            Assert.Equal(DateTime.Today.AddDays(-1), Convert.ToDateTime(CashDeskFixture.Scalar("GAccount01", "SELECT AccountingDate FROM CashState WHERE InternalRef=?", shift.Id)));
            Assert.Equal(60.0, Convert.ToDouble(CashDeskFixture.Scalar("GAccount01", "SELECT SUM(Amount) FROM SaleOperation WHERE CashState_InternalRef=?", shift.Id)));
            Assert.Equal(2, Convert.ToInt32(CashDeskFixture.Scalar("GAccount01", "SELECT SUM(TicketQuantity) FROM SaleOperation WHERE CashState_InternalRef=?", shift.Id)));
        }
    }
}
