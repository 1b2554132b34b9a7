using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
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
    // virtual printer (queue in <root>/PRINT/WAIT, tickets printed into <root>/PRINT/TICKETS), the
    // card desk's coder after it, which GuiDevice's supports window gives the key-card support CDQ, and
    // in GData a main currency, a cash and a card payment type of company 1 (codes CD*) and a day pass
    // with its layout, removed again at the end.
    public class CashDeskFixture : IDisposable
    {
        public readonly string Root = Path.Combine(Path.GetTempPath(), "CashDeskTests" + System.Diagnostics.Process.GetCurrentProcess().Id);
        public readonly ValidationView Started;
        // The card terminal (PaymentTerminal stand-in) reached through the Concert plug-in, with a card limit of 100.
        public readonly System.Net.Sockets.TcpListener Terminal = PaymentTerminal.Program.Listen(0, 100m);
        // Company 1's mail server (SmtpServer stand-in, mails in <root>/Mail) and its mail settings before the tests.
        public readonly System.Net.Sockets.TcpListener MailServer;
        readonly object[] _companyMail;
        // The shipped Config row's cash payment and season before the tests.
        readonly object[] _config;
        // GData reads its configuration only from a sole Config row.
        public readonly bool SoleConfig;
        public readonly System.Diagnostics.Process Coder;

        public CashDeskFixture()
        {
            string g7 = Environment.GetEnvironmentVariable("G7PATH");
            Copy(Path.Combine(g7, "Ini"), Path.Combine(Root, "Ini"));
            Copy(Path.Combine(g7, "LocalIni"), Path.Combine(Root, "LocalIni"));
            Copy(Path.Combine(g7, "FiscalDevice"), Path.Combine(Root, "FiscalDevice"));
            Copy(Path.Combine(g7, "Picture"), Path.Combine(Root, "Picture"));
            string device = "[Ixnorel]\nVersion=7\n[Database]\nGDevice=GDevice\nMessage=Message\\GMGDevice.mdb\n" +
                "[Device]\nNumberOfCompany=1\nNumberOfPrinter=2\nNumberOfReader=1\n" +
                "[Company1]\nCompany=1\nCDQ=2," + (int)GDevice.GDeclaration.EPaperSource.EPSOnitContactLess + "\n" +
                "[Printer1]\nType=" + (int)GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter + "\nName=Ticket printer\nParam=DISC,PRINT\\TICKETS\n" +
                "PaperSource_" + (int)GDevice.GDeclaration.EPaperSource.EPSPaper + "=1-PAPER\n" +
                "[Printer2]\nType=" + (int)GDevice.GDeclaration.EPrinterType.EPTKeyDuo + "\nName=Card desk\nParam=COM1,19200\n" +
                "[Reader1]\nType=" + (int)GDevice.GDeclaration.EReaderType.ERDPrinter + "\nParam=Printer,2\n" +
                "[PaymentTerminal]\nPTType_Code=1\nParam=127.0.0.1:" + ((System.Net.IPEndPoint)Terminal.LocalEndpoint).Port + "\nNbPayments=1\nPayment1=CDCB,1\n";
            File.WriteAllText(Path.Combine(Root, "LocalIni", "GDevice.ini"), device);
            Directory.CreateDirectory(Path.Combine(Root, "LocalIni", "S1"));
            File.WriteAllText(Path.Combine(Root, "LocalIni", "S1", "GDevice.ini"), device);
            Environment.SetEnvironmentVariable("G7PATH", Root);
            // The key-card desk's coder (KDReader stand-in, card 12-34567) as COM1, on a free port.
            var free = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            free.Start();
            int basePort = ((System.Net.IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            File.WriteAllText(Path.Combine(Root, "Ini", "GKDLibCS.ini"), "[Reader]\nHost=127.0.0.1\nBasePort=" + basePort + "\n");
            var start = new System.Diagnostics.ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KDReader.exe") + "\" 0") { UseShellExecute = false, RedirectStandardOutput = true };
            start.EnvironmentVariables["G7PATH"] = Root;
            Coder = System.Diagnostics.Process.Start(start);
            Coder.StandardOutput.ReadLine();

            CleanUp();
            MailServer = SmtpServer.Program.Listen(0, Path.Combine(Root, "Mail"));
            _companyMail = Row("GData", "SELECT Mail, MailServerName, MailServerPort, MailServerLogin, MailServerPwd, MailSSL FROM Company WHERE Code='1'");
            Exec("GData", "UPDATE Company SET Mail='desk@example.org', MailServerName='127.0.0.1', MailServerPort=? WHERE Code='1'", ((System.Net.IPEndPoint)MailServer.LocalEndpoint).Port);
            // The main currency is company 1's euro (978); the tests' cash payment CDCA is the Config row's.
            _config = Row("GData", "SELECT CashPayment_Code, StartDate, EndDate FROM Config");
            Exec("GData", "UPDATE Config SET CashPayment_Code='CDCA', StartDate='2000-01-01', EndDate='2099-12-31'");
            Exec("GData", "INSERT INTO PaymentType (CompanyCode, Code, Label, Sale, DisplayOrder, UseCashDrawer, DefaultCurrency_CompanyCode, DefaultCurrency) VALUES ('1', 'CDCA', 'Cash', 1, 1, 1, '1', '978')");
            Exec("GData", "INSERT INTO PaymentType (CompanyCode, Code, Label, Sale, DisplayOrder, UseCashDrawer, DefaultCurrency_CompanyCode, DefaultCurrency) VALUES ('1', 'CDCB', 'Card', 1, 2, 0, '1', '978')");
            // A day pass at 30 in the price group "Standard", whose calendar has one period type.
            Exec("GData", "INSERT INTO ProductType (CompanyCode, Code, Label) VALUES ('1', 'CDK', 'Day tickets')");
            Exec("GData", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code) VALUES ('1', 'CDT', 1, 1, 'Day pass', '1', 'CDK')");
            Exec("GData", "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid) VALUES ('1', '1', 'GESKI', '1', 'CDT', 1, 1, 1)");
            Exec("GData", "INSERT INTO Calendar (CompanyCode, Code, Label, Type, PeriodType_Code) VALUES ('1', 'CDC', 'Season', 0, 'CDP')");
            Exec("GData", "INSERT INTO PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('1', 'CDC', 0, 'CDP', 'High')");
            Exec("GData", "INSERT INTO PriceGroup (CompanyCode, Code, Label, type, Sale, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('1', 'CDS', 'Standard', 1, 1, '1', 'CDC', 0)");
            Exec("GData", "INSERT INTO Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) " +
                "VALUES ('1', '1', 'CDS', '1', 'CDT', 1, '1', 'CDC', 0, 'CDP', '1', '978', 30)");
            // Its layout on the virtual printer (the layout editor's, linked on the ticket editor's print tab): the ticket's label.
            Exec("GData", "INSERT INTO PrintingFormat (CompanyCode, Code, Label, XDim, YDim, PrinterType_Code, OPOSUsage) VALUES ('1', 'CDL', 'Day pass layout', 50, 30, ?, 0)", (int)GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter);
            Exec("GData", "INSERT INTO TextField (CompanyCode, InternalRef, Label, XPos, YPos, XDim, YDim, FrameWidth, FrameHeight, InfoCode, Font, PrintingFormat_Code) VALUES ('1', 1, 'Ticket', 1, 1, 4, 4, 0, 0, ?, 'Arial', 'CDL')", ((int)GData.GDeclaration.EInfoCode.EICTicketLabel).ToString());
            Exec("GData", "INSERT INTO PriceGroupTicketPrintFormat (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PFType, PrintingFormat_CompanyCode, PrintingFormat_Code) VALUES ('1', '1', 'GESKI', '1', 'CDT', 1, ?, '1', 'CDL')", (int)GData.GDeclaration.EPFType.EPFTSale);

            // A cashier of company 1 whose profile holds the CRM's customer services (CDCRM).
            Exec("GData", "INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'CDCRM', 'CRM')");
            foreach (string service in new[] { "SCRMClientManagement", "SCRMCMUpdate", "SCRMFamilyManagement", "SCRMOrderManagement" })
                Exec("GData", "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'CDCRM', ?)", service);
            Exec("GData", "INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'CDCRM', 'Clara', 'Rey', 1, '1', 'CDCRM')");

            SoleConfig = Convert.ToInt32(Scalar("GData", "SELECT COUNT(*) FROM Config")) == 1;
            Started = GGCashDeskService.MyInstance.InitForSplashScreen();
            if (Started == null || Started.Value) Started = GGCashDeskService.MyInstance.InitBeforeLogin();
            if (Started == null || Started.Value) Started = GCRMService.GGCRMService.MyInstance.Init();
        }

        static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from)) File.Copy(file, Path.Combine(to, Path.GetFileName(file)), true);
            foreach (string dir in Directory.GetDirectories(from)) Copy(dir, Path.Combine(to, Path.GetFileName(dir)));
        }

        void CleanUp()
        {
            Exec("GData", "DELETE FROM PaymentType WHERE Code IN ('CDCA', 'CDCB')");
            foreach (string t in new[] { "Cashier WHERE Code='CDCRM'", "ProfileService WHERE Profile_Code='CDCRM'", "Profile WHERE Code='CDCRM'", "Ticket WHERE Code='CDT'", "ProductType WHERE Code='CDK'", "ParamTicket WHERE Ticket_Code='CDT'", "Calendar WHERE Code='CDC'", "PeriodType WHERE Calendar_Code='CDC'", "PriceGroup WHERE Code='CDS'", "Price WHERE Ticket_Code='CDT'",
                "PrintingFormat WHERE Code='CDL'", "TextField WHERE PrintingFormat_Code='CDL'", "PriceGroupTicketPrintFormat WHERE Ticket_Code='CDT'" })
                Exec("GData", "DELETE FROM " + t);
        }

        public void Dispose()
        {
            CleanUp();
            // The shifts of the tests' cashiers (CD*), in GSale and in the accounting.
            Exec("GSale", "DELETE FROM SOperation WHERE SCashState_InternalRef IN (SELECT InternalRef FROM SCashState WHERE UserCode LIKE 'CD%')");
            Exec("GSale", "DELETE FROM SCashState WHERE UserCode LIKE 'CD%'");
            Exec("GAccount1", "DELETE FROM SaleOperation WHERE CashState_InternalRef IN (SELECT InternalRef FROM CashState WHERE UserCode LIKE 'CD%')");
            Exec("GAccount1", "DELETE FROM PaymentOperation WHERE CashState_InternalRef IN (SELECT InternalRef FROM CashState WHERE UserCode LIKE 'CD%')");
            Exec("GAccount1", "DELETE FROM CashState WHERE UserCode LIKE 'CD%'");
            Terminal.Stop();
            Coder.Kill();
            MailServer.Stop();
            Exec("GData", "UPDATE Company SET Mail=?, MailServerName=?, MailServerPort=?, MailServerLogin=?, MailServerPwd=?, MailSSL=? WHERE Code='1'", _companyMail);
            Exec("GData", "UPDATE Config SET CashPayment_Code=?, StartDate=?, EndDate=?", _config);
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

        static object[] Row(string dsn, string sql)
        {
            using (var cn = new OdbcConnection("DSN=" + dsn))
            using (var cmd = new OdbcCommand(sql, cn))
            {
                cn.Open();
                using (OdbcDataReader reader = cmd.ExecuteReader())
                {
                    reader.Read();
                    var values = new object[reader.FieldCount];
                    reader.GetValues(values);
                    return values;
                }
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
    // databases made by db/setup (company 1 of GData).
    public partial class CashDeskTests : IClassFixture<CashDeskFixture>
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
            ProductView product = ProductOperationServiceManager.MyInstance.GetProduct(login, "1|CDT|1");
            var line = new ProductOperationView { ProductId = product.Id, StringRepresentation = product.StringRepresentation, PriceCategoryId = priceCategory, Quantity = quantity, ValidityStartDate = DateTime.Today, NoValidityEndDate = true };
            ProductOperationServiceManager.MyInstance.SetProductUnitPrice(login, shift, transaction, line);
            return line;
        }

        static PaymentOperationView Payment(string type, decimal amount)
        {
            return new PaymentOperationView(Guid.NewGuid().ToString(), "1|" + type, type, amount, null, false);
        }

        // A sale as the cash desk makes it: sell, pay, issue at the end of the transaction, close.
        static TransactionView Sell(LoginView login, ShiftView shift)
        {
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            Assert.Contains(ProductOperationServiceManager.MyInstance.GetPriceCategories(login, shift, transaction, null), p => p.Id == "1|CDS");
            ProductOperationView line = Line(login, shift, transaction, "1|CDS", 2);
            Assert.Equal(30m, line.UnitPrice);
            Assert.True(TransactionServiceManager.MyInstance.AddProductOperation(login, shift, transaction, line).Value);
            // A line taken and cancelled again.
            ProductOperationView cancelled = Line(login, shift, transaction, "1|CDS", 1);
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
            // The written transaction stays readable with its amount (the end of the sale shows it).
            Assert.Equal(60m, TransactionServiceManager.MyInstance.GetTransaction(login, transaction.Id).Amount);
        }

        // The day pass's entry in "Standard" (GuiData's Tickets > New, its editor's "From the duration":
        // 3 days) is the line's, not its GESKI entry's calculation: the line ends on the third day.
        [Fact]
        public void ALineEndsAsItsEntryInTheLinesPriceGroupCalculates()
        {
            CashDeskFixture.Exec("GData", "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, ValidityDateType, Duration, DurationUnit) VALUES ('1', '1', 'CDS', '1', 'CDT', 1, 1, 1, ?, 3, ?)",
                (int)GData.GDeclaration.EValidityDateMode.EVDMTicket, (int)GData.GDeclaration.ERefUnit.ERUDay);
            try
            {
                LoginView login;
                ShiftView shift = NewShift(out login);
                TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
                ProductOperationView line = Line(login, shift, transaction, "1|CDS", 1);

                Assert.True(ProductOperationServiceManager.MyInstance.SetProductValidityEndDate(login, shift, transaction, line).Value);

                Assert.False(line.NoValidityEndDate);
                Assert.Equal(DateTime.Today.AddDays(2), line.ValidityEndDate);
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM ParamTicket WHERE PriceGroup_Code='CDS' AND Ticket_Code='CDT'");
            }
        }

        [Fact]
        public void AnEmptyBasketAndAShortPaymentAreNotClosed()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);

            Assert.False(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);

            TransactionServiceManager.MyInstance.AddProductOperation(login, shift, transaction, Line(login, shift, transaction, "1|CDS", 2));
            TransactionServiceManager.MyInstance.AddPaymentOperation(login, shift, transaction, Payment("CDCA", 50m));
            Assert.False(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);

            Assert.Equal(0, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT COUNT(*) FROM SOperation WHERE SCashState_InternalRef=?", shift.Id)));
        }

        [Fact]
        public void TheSalesScreenListsTheProductsOfAProductCategory()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            var operation = new ProductOperationView();

            ProductCategoryView category = Assert.Single(ProductOperationServiceManager.MyInstance.GetProductCategories(login, shift, transaction, operation), c => c.Id == "1|CDK");
            operation.ProductCategoryId = category.Id;
            ProductView product = Assert.Single(ProductOperationServiceManager.MyInstance.GetProductsFromCategories(login, shift, transaction, operation, ProductTypeFilterEnum.All));

            Assert.Equal("1|CDT|1", product.Id);
            Assert.Equal("Day tickets", ProductOperationServiceManager.MyInstance.GetProductCategory(login, product.ProductCategoryId).StringRepresentation);
        }

        [Fact]
        public void ACardPaymentIsDebitedAtTheTerminalUpToTheCardLimit()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            ValidationView installed = ElectronicPaymentServiceManager.MyInstance.InitPaymentTerminal(login);
            Assert.True(installed.Value, installed.Message);

            PaymentTypeView card = PaymentOperationServiceManager.MyInstance.GetPaymentTypeForCreditCard(login, shift, transaction, null);
            Assert.Equal("1|CDCB", card.Id);
            Assert.Equal(ElectronicPaymentStatusEnum.Success, ElectronicPaymentServiceManager.MyInstance.StartPayment(login, shift, transaction, Payment("CDCB", 60m)).Status);
            Assert.Equal(ElectronicPaymentStatusEnum.Failed, ElectronicPaymentServiceManager.MyInstance.StartPayment(login, shift, transaction, Payment("CDCB", 150m)).Status);
            // Cash does not go through the terminal.
            Assert.Null(ElectronicPaymentServiceManager.MyInstance.StartPayment(login, shift, transaction, Payment("CDCA", 50m)));
        }

        [Fact]
        public void ThePaymentTerminalSettingsAreWrittenIntoTheDeviceSettings()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            // Only an administrator may change them.
            Assert.False(PaymentTerminalConfigurationServiceManager.MyInstance.IsPaymentTerminalConfigurationModificationAllowed(login).Value);
            PaymentTerminalConfigurationView configuration = PaymentTerminalConfigurationServiceManager.MyInstance.GetPaymentTerminalConfiguration();
            Assert.True(configuration.PaymentTerminalEnabled);
            Assert.True(configuration.WaitResult);

            configuration.WaitResult = false;
            try
            {
                Assert.True(PaymentTerminalConfigurationServiceManager.MyInstance.SetPaymentTerminalConfiguration(configuration).Value);
                Assert.Contains(Directory.GetFiles(Path.Combine(F.Root, "LocalIni"), "GDevice.ini", SearchOption.AllDirectories), f => File.ReadAllText(f).Contains("Wait=0"));

                // A debit not awaited is pending until the terminal has answered.
                PaymentOperationView payment = Payment("CDCB", 60m);
                ElectronicPaymentView started = ElectronicPaymentServiceManager.MyInstance.StartPayment(login, shift, transaction, payment);
                Assert.Equal(ElectronicPaymentStatusEnum.Pending, started.Status);
                ElectronicPaymentView checkedPayment = started;
                for (int i = 0; i < 40 && checkedPayment.Status == ElectronicPaymentStatusEnum.Pending; i++)
                {
                    System.Threading.Thread.Sleep(250);
                    checkedPayment = ElectronicPaymentServiceManager.MyInstance.CheckPayment(login, shift, transaction, payment, started);
                }
                Assert.Equal(ElectronicPaymentStatusEnum.Success, checkedPayment.Status);
            }
            finally
            {
                configuration.WaitResult = true;
                PaymentTerminalConfigurationServiceManager.MyInstance.SetPaymentTerminalConfiguration(configuration);
            }
        }

        [Fact]
        public void MoneyPutInAndTakenOutIsACashPaymentOfTheShift()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);

            Assert.True(MoneyServiceManager.MyInstance.AddMoneyMovement(login, shift, new MoneyMovementView("1|", DateTime.Now, 100m, MoneyMovementTypeEnum.InPayment)).Value);
            Assert.True(MoneyServiceManager.MyInstance.AddMoneyMovement(login, shift, new MoneyMovementView("1|", DateTime.Now, 30m, MoneyMovementTypeEnum.OutPayment)).Value);

            Assert.Equal(70.0, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT SUM(Amount) FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=3 AND PaymentTypeCode='CDCA'", shift.Id)));
            Assert.Equal(2, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT COUNT(DISTINCT TransactionCode) FROM SOperation WHERE SCashState_InternalRef=?", shift.Id)));
            // The money window lists them, with the drawer's level after each.
            MoneyMovementView[] movements = MoneyServiceManager.MyInstance.GetMoneyMovements(login, shift);
            Assert.Equal(new[] { MoneyMovementTypeEnum.InPayment, MoneyMovementTypeEnum.OutPayment }, Array.ConvertAll(movements, m => m.Type));
            Assert.Equal(30m, movements[1].Amount);
            Assert.Matches(" = 70[.,]0", movements[1].StringRepresentation);
        }

        // The company's receipt layout for the virtual printer, as GUIData's receipt window links it:
        // the line, its quantity, each payment and the total.
        [Fact]
        public void AClosedSalesReceiptIsQueuedOnTheIssuingPrinter()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);
            Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);
            CashDeskFixture.Exec("GData", "INSERT INTO PrintingFormat (CompanyCode, Code, Label, XDim, YDim, PrinterType_Code) VALUES ('1', 'CDRCP', 'Receipt', 80, 100, ?)", (int)GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter);
            GData.GDeclaration.EInfoCode[] fields = { GData.GDeclaration.EInfoCode.EICTicketWithoutTVA, GData.GDeclaration.EInfoCode.EICQuantityWithoutTVA,
                GData.GDeclaration.EInfoCode.EICPaymentType, GData.GDeclaration.EInfoCode.EICPaymentType, GData.GDeclaration.EInfoCode.EICPaymentType, GData.GDeclaration.EInfoCode.EICAmount };
            for (int i = 0; i < fields.Length; i++)
                CashDeskFixture.Exec("GData", "INSERT INTO TextField (CompanyCode, InternalRef, Label, XPos, YPos, XDim, YDim, FrameWidth, FrameHeight, InfoCode, PrintingFormat_Code) VALUES ('1', ?, ?, 2, ?, 3, 3, 0, 0, ?, 'CDRCP')", 990001 + i, fields[i].ToString(), 10 * i, (int)fields[i]);
            CashDeskFixture.Exec("GData", "INSERT INTO Receipt (Company_Code, PrintingFormat_CompanyCode, PrintingFormat_Code) VALUES ('1', '1', 'CDRCP')");
            try
            {
                IssuingView receipt = IssuingServiceManager.MyInstance.StartReceiptIssuing(login, shift, transaction);

                Assert.Equal(IssuingStatusEnum.IssuingInWaitingQueue, receipt.Status);
                var printed = new System.Collections.Generic.List<string>();
                foreach (string file in Directory.GetFiles(Path.Combine(F.Root, "PRINT", "WAIT")))
                {
                    string path = file;
                    var request = new GDevice.GRequest();
                    if (new GDevice.GDevGlobal().GDev.FindRequest(ref path, ref request) && request.PrintingFormatCode.Value == "CDRCP")
                        foreach (GDevice.GRField field in request.RFields)
                            printed.Add(field.Info);
                }
                Assert.Equal(new[] { "Day pass", "2", "Card", "Cash", "Cash" }, printed.GetRange(0, 5));
                Assert.Matches("^60[.,]0", Assert.Single(printed.GetRange(5, printed.Count - 5)));
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM Receipt WHERE PrintingFormat_Code='CDRCP'");
                CashDeskFixture.Exec("GData", "DELETE FROM TextField WHERE PrintingFormat_Code='CDRCP'");
                CashDeskFixture.Exec("GData", "DELETE FROM PrintingFormat WHERE Code='CDRCP'");
            }
        }

        [Fact]
        public void TheShiftShowsItsTurnoverAndHistory()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);
            Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);

            Assert.Equal(60m, ShiftServiceManager.MyInstance.GetShiftTurnoverInMainCurrency(login, shift));
            Assert.Equal(1, ShiftServiceManager.MyInstance.GetFinishedTransactionCount(login, shift));
            var history = new System.Data.DataTable();
            Assert.Equal(1, ShiftServiceManager.MyInstance.GetShiftHistory(login, shift, null, null, history));
            // The line and its three payments, under the transaction's label.
            Assert.Equal(4, history.Rows.Count);
            Assert.Equal(60.0, history.Select("Type=0")[0]["Amount"]);
            Assert.StartsWith(transaction.TransactionNumber + " #@# ", (string)history.Rows[0]["TransactionLabel"]);
        }

        [Fact]
        public void TheShiftReportListsTheTakingsByPaymentType()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);
            Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);
            // Money put in, which is in the cash but no sale.
            Assert.True(MoneyServiceManager.MyInstance.AddMoneyMovement(login, shift, new MoneyMovementView("1|", DateTime.Now, 100m, MoneyMovementTypeEnum.InPayment)).Value);

            ReportView report = Assert.Single(ReportServiceManager.MyInstance.GetReports(login, shift, ReportTypeEnum.ShiftReport));
            CrystalDecisions.CrystalReports.Engine.ReportDocument document = ReportServiceManager.MyInstance.GetReportDocument(login, shift, report, null, null);
            string listing = Path.Combine(F.Root, "ShiftReport.txt");
            document.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Text, listing);

            string[] lines = File.ReadAllLines(listing);
            Assert.Contains(lines, l => l.StartsWith("CDCA") && l.Contains(" 3 ") && l.Contains("140"));
            Assert.Contains(lines, l => l.StartsWith("CDCB") && l.Contains(" 1 ") && l.Contains("20"));
            Assert.Contains(lines, l => l.StartsWith("Turnover: 60"));
        }

        [Fact]
        public void AnInvoiceIsMailedThroughTheCompanysMailServer()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);
            Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);
            var invoice = new InvoiceReportView("Invoice", "Invoice");

            ValidationView sent = TransactionServiceManager.MyInstance.SendInvoiceReport(login, shift, transaction, null, invoice, "customer@example.org");

            Assert.True(sent.Value, sent.Message);
            string mail = File.ReadAllText(Assert.Single(Directory.GetFiles(Path.Combine(F.Root, "Mail"))));
            Assert.Contains("customer@example.org", mail);
            Assert.Contains("desk@example.org", mail);
            Assert.Contains(".pdf", mail);
            // An address that is none is refused.
            Assert.False(TransactionServiceManager.MyInstance.SendInvoiceReport(login, shift, transaction, null, invoice, "customer").Value);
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
            Assert.Equal(DateTime.Today.AddDays(-1), Convert.ToDateTime(CashDeskFixture.Scalar("GAccount1", "SELECT AccountingDate FROM CashState WHERE InternalRef=?", shift.Id)));
            Assert.Equal(60.0, Convert.ToDouble(CashDeskFixture.Scalar("GAccount1", "SELECT SUM(Amount) FROM SaleOperation WHERE CashState_InternalRef=?", shift.Id)));
            Assert.Equal(2, Convert.ToInt32(CashDeskFixture.Scalar("GAccount1", "SELECT SUM(TicketQuantity) FROM SaleOperation WHERE CashState_InternalRef=?", shift.Id)));
        }

        // The access control of the card desk: it holds one day pass for card 12-34567.
        class CardAccessControl : GSDControl.GAccessControl
        {
            public string Cancelled;

            public override GSDControl.ValidationView CancelPermissionById(string CompanyCode, GSDControl.DataCarrierIdView DataCarrier, string PermissionId, DateTime EndDate)
            {
                Cancelled = DataCarrier + " " + PermissionId;
                return new GSDControl.ValidationView(true);
            }

            public override GSDControl.PermissionResponseView GetKeycardPermissions(string CompanyCode, GKDLibCS.RFDataCarrier DataCarrier)
            {
                var response = new GSDControl.PermissionResponseView { RequestStatus = new GSDControl.ValidationView(true), Permissions = new GSDControl.GPermissionCollection() };
                if (DataCarrier.Descriptor.ToString() == "12-34567")
                    response.Permissions.Add(new GSDControl.PermissionView(new GSDControl.DataCarrierIdView(DataCarrier.Descriptor)) { Id = "7-1-0", Label = "Day pass" });
                return response;
            }
        }

        [Fact]
        public void AKeyCardIsReadAtTheCoderAndShowsItsPermissions()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            GSDControl.GAccessControl accessControl = GSDControl.GAccessControl.CurrentAccessControl;
            GSDControl.GAccessControl.CurrentAccessControl = new CardAccessControl();
            try
            {
                ListAttributeTypeView media = DataCarrierServiceManager.MyInstance.GetReadingMedia(login, shift, transaction, null);
                Assert.Equal("Card desk", Assert.Single(media.List).StringRepresentation);
                ReadDataCarrierExView read = DataCarrierServiceManager.MyInstance.ReadDataCarrier(login, shift, transaction, null, new AttributeView(string.Empty, string.Empty, media.Id, media.List[0], 0));

                Assert.True(read.Success, read.ErrorMessage);
                Assert.StartsWith("12-34567-", read.DataCarrier.StringRepresentation);
                DataCarrierApplicationView application = Assert.Single(DataCarrierServiceManager.MyInstance.GetApplications(login, shift, transaction, null, read.DataCarrier));
                DataCarrierPermissionView permission = Assert.Single(DataCarrierServiceManager.MyInstance.GetPermissions(login, shift, transaction, null, read.DataCarrier, application));
                Assert.Equal("Day pass", permission.StringRepresentation);
                // A medium that is no reader of the cash desk reads nothing.
                Assert.False(DataCarrierServiceManager.MyInstance.ReadDataCarrier(login, shift, transaction, null, new AttributeView(string.Empty, string.Empty, media.Id, new ListItemView("9", "None"), 0)).Success);
            }
            finally
            {
                GSDControl.GAccessControl.CurrentAccessControl = accessControl;
            }
        }

        // The key card read in a sale (the sales screen's Key card: the sale's card, then its line's)
        // stays the line's while the preferences are applied again, and the next sale's line has
        // none, so its Key card reads the card then on the reader (it kept the previous sale's).
        [Fact]
        public void TheNextSaleDoesNotKeepTheKeyCardOfTheLastSale()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView sale = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            var line = new ProductOperationView();
            var card = new DataCarrierView("12-34567-4", "12-34567-4");
            DataCarrierServiceManager.MyInstance.UpdateTransactionFromDataCarrier(login, shift, sale, line, card);
            DataCarrierServiceManager.MyInstance.UpdateProductOperationFromDataCarrier(login, shift, sale, line, card);
            DataCarrierServiceManager.MyInstance.UpdateProductOperationFromDataCarrier(login, shift, sale, line, null);
            Assert.Equal("12-34567-4", line.DataCarrierId);
            TransactionView next = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            DataCarrierServiceManager.MyInstance.UpdateProductOperationFromDataCarrier(login, shift, next, line, null);
            Assert.True(string.IsNullOrEmpty(line.DataCarrierId), line.DataCarrierId);
        }

        // A day pass (valid one day) sold on a key card with the DTA virtual printer (026) as the issuing
        // printer: the print task serves the queued ticket through the driver, which books it at the partner
        // web service (xsp4) for partner P1, published by the publishing example, on the card at the HS2
        // stand-in of its config; the order is in GDta.
        [Fact]
        public void AKeyCardSaleOnTheDtaPrinterIsBookedAtTheWebService()
        {
            string[] rows = { "ProductType (CompanyCode, Code, Label) VALUES ('1', 'CDDK', 'Day tickets')",
                "CustomerType (CompanyCode, Code, Label) VALUES ('1', 'CDDA', 'Adult')",
                "Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code) VALUES ('1', 'CDDT', 1, 1, 'Day pass', '1', 'CDDK', '1', 'CDDA')",
                "Calendar (CompanyCode, Code, Label, Type, PeriodType_Code) VALUES ('1', 'CDDC', 'Season', 3, 'CDDP')",
                "PeriodType (CompanyCode, Calendar_Code, Calendar_Type, Code, Label) VALUES ('1', 'CDDC', 3, 'CDDP', 'High')",
                "Period (CompanyCode, Calendar_Type, Calendar_Code, InternalRef, Startdate, EndDate, PeriodType_Code) VALUES ('1', 3, 'CDDC', 990101, '2020-01-01', '2099-12-31', 'CDDP')",
                "PriceGroup (CompanyCode, Code, Label, type, Sale, Exclusive, Calendar_CompanyCode, Calendar_Code, Calendar_Type) VALUES ('1', 'CDDS', 'Web', 1, 1, 1, '1', 'CDDC', 3)",
                "ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, Tax_CompanyCode, TaxCode, ValidityDateType, Duration, DurationUnit) VALUES ('1', '1', 'CDDS', '1', 'CDDT', 1, 1, 1, '1', 'EXO', 2, 1, 5)",
                "Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) VALUES ('1', '1', 'CDDS', '1', 'CDDT', 1, '1', 'CDDC', 3, 'CDDP', '1', '978', 30)",
                "CashDeskModel (CompanyCode, Code, Label, Valid) VALUES ('1', 'WEB', 'Web', 1)",
                "CashDeskModelCompany (CashDeskModel_CompanyCode, CashDeskModel_Code, Company_Code) VALUES ('1', 'WEB', '1')",
                "CashDeskModelPriceGroup (CashDeskModel_CompanyCode, CashDeskModel_Code, PriceGroup_CompanyCode, PriceGroup_Code) VALUES ('1', 'WEB', '1', 'CDDS')",
                // The model sells the tickets of its sector CDDG (the fixture's other tickets have no tax).
                "CashDeskModelGroup (CashDeskModel_CompanyCode, CashDeskModel_Code, Group_CompanyCode, Group_Type, Group_Code) VALUES ('1', 'WEB', '1', 'GEO', 'CDDG')",
                "GroupTicket (CompanyCode, Group_CompanyCode, Group_Type, Group_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES ('1', '1', 'GEO', 'CDDG', '1', 'CDDT', 1)" };
            string[] owned = { "ProductType WHERE Code='CDDK'", "CustomerType WHERE Code='CDDA'", "Ticket WHERE Code='CDDT'", "Calendar WHERE Code='CDDC'", "PeriodType WHERE Calendar_Code='CDDC'",
                "Period WHERE Calendar_Code='CDDC'", "PriceGroup WHERE Code='CDDS'", "ParamTicket WHERE Ticket_Code='CDDT'", "Price WHERE Ticket_Code='CDDT'",
                "CashDeskModel WHERE Code='WEB'", "CashDeskModelCompany WHERE CashDeskModel_Code='WEB'", "CashDeskModelPriceGroup WHERE CashDeskModel_Code='WEB'", "CashDeskModelGroup WHERE CashDeskModel_Code='WEB'", "GroupTicket WHERE Group_Code='CDDG'" };
            foreach (string t in owned) CashDeskFixture.Exec("GData", "DELETE FROM " + t);
            foreach (string row in rows) CashDeskFixture.Exec("GData", "INSERT INTO " + row);
            foreach (string sql in File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "examples", "GDTAPublish", "Partner.sql")).Split(';'))
                if (sql.Contains("FROM") || sql.Contains("INTO")) CashDeskFixture.Exec("GDta", sql.Substring(sql.IndexOf(sql.Contains("DELETE") ? "DELETE" : "INSERT")));
            var hs2 = new HS2Server.Server("1");
            hs2.Start("127.0.0.1", 0);
            CashDeskFixture.Exec("GDta", "UPDATE ConfigHS2 SET PortNumber=? WHERE CompanyCode='1'", hs2.Port);
            string root = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."));
            var free = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            free.Start();
            int port = ((System.Net.IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            GDevice.GPrinter printer = GDevice.GPrinter.GetPrinter(1);
            GDevice.GPrinterType type = printer.PrinterType;
            System.Diagnostics.Process host = null;
            try
            {
                var publish = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("mono", "bin/GDTAPublishExample.exe 1 P1") { WorkingDirectory = root, UseShellExecute = false, RedirectStandardOutput = true });
                string published = publish.StandardOutput.ReadToEnd();
                publish.WaitForExit();
                Assert.True(publish.ExitCode == 0, published);
                host = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("mono", "bin/xsp4.exe --address 127.0.0.1 --port " + port + " --root web --nonstop") { WorkingDirectory = root, UseShellExecute = false });
                printer.PrinterType = GDevice.GPrinterType.GetKnownPrinterType(GDevice.GDeclaration.EPrinterType.EPTVirtualDTA);
                printer.Param = "URL,1,{1},http://127.0.0.1:" + port + "/GWSDTA.asmx";
                // GuiDevice's Configure & Test of the printer: partner P1, contract K1, the key card in more info CTNUM.
                File.WriteAllText(Path.Combine(F.Root, "LocalIni", "S1", "GDrvDTA.ini"), "[Database]\nMessage=Message\\GMGDrvDTA.mdb\n[Printer1]\nPartner_CompanyCode=1\nPartner_Code=P1\n" +
                    "Contract_CompanyCode=1\nContract_Code=K1\nDataCarrierInfoCode=CTNUM\nDataCarrierInfoCompanyCode=1\n");
                LoginView login;
                ShiftView shift = NewShift(out login);
                TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
                ListAttributeTypeView media = DataCarrierServiceManager.MyInstance.GetReadingMedia(login, shift, transaction, null);
                ReadDataCarrierExView read = DataCarrierServiceManager.MyInstance.ReadDataCarrier(login, shift, transaction, null, new AttributeView(string.Empty, string.Empty, media.Id, media.List[0], 0));
                Assert.True(read.Success, read.ErrorMessage);
                var line = new ProductOperationView { ProductId = "1|CDDT|1", PriceCategoryId = "1|CDDS", Quantity = 1, ValidityStartDate = DateTime.Today, NoValidityEndDate = true, DataCarrierId = read.DataCarrier.Id };
                string booked = "SELECT COUNT(*) FROM TicketItem JOIN OrderItem ON OrderItem.Id=TicketItem.OrderItem_Id WHERE ProductId='1-CDDT1' AND ChipId='12' AND SerialNumber='34567'";
                long before = Convert.ToInt64(CashDeskFixture.Scalar("GDta", booked));

                Assert.Equal(IssuingStatusEnum.IssuingInWaitingQueue, IssuingServiceManager.MyInstance.StartTicketsIssuing(login, shift, transaction, line).Status);
                for (int i = 0; i < 100; i++)
                    try { new System.Net.Sockets.TcpClient("127.0.0.1", port).Close(); break; }
                    catch (System.Net.Sockets.SocketException) { System.Threading.Thread.Sleep(200); }
                while (GTSKPrinting.GGTskPrinting.ServeNext(new GDevice.GDevGlobal().GDev, GTSKPrinting.GGTskPrinting.CreatePrinterDriver)) { }

                Assert.Equal(before + 1, Convert.ToInt64(CashDeskFixture.Scalar("GDta", booked)));
            }
            finally
            {
                printer.PrinterType = type;
                printer.Param = "";
                if (host != null) host.Kill();
                hs2.Stop();
                foreach (string t in owned) CashDeskFixture.Exec("GData", "DELETE FROM " + t);
            }
        }

        // A day pass on key card (its support CDQ, of key-card kind, which GuiDevice gives the card
        // desk's coder, printer 2 behind the ticket printer) sold twice on the card read at the desk
        // of cash desk 98: the print task codes them on that card, and the card's two permissions
        // (each ticket its own control number) are at the access control (the HS2 stand-in of
        // GSDControl.ini).
        [Fact]
        public void AKeyCardLineIsIssuedToTheCoderWhenATicketPrinterComesFirst()
        {
            // Its key-card support is that of its entry in the line's price group (its GESKI entry has none).
            Assert.Equal(2, SellOnTheCardDesk("KCD", "", "'1', 'CDQ'", 2));
        }

        // The key-card day pass <code> with the support of its GESKI entry and of its entry in the
        // line's price group "Standard" (each '1', 'CDQ' or none), sold <quantity> times on the card
        // read at the desk of cash desk 98 and served by the print task: the permissions of the card
        // at the access control.
        private int SellOnTheCardDesk(string code, string geskiSupport, string lineSupport, int quantity)
        {
            string[] owned = { "SupportType WHERE Code='CDQ'", "Support WHERE Code='CDQ'", "Ticket WHERE Code='" + code + "'", "ParamTicket WHERE Ticket_Code='" + code + "'", "CashDesk WHERE Code='98'" };
            CashDeskFixture.Exec("GData", "INSERT INTO SupportType (CompanyCode, Code, Label, Kind, EraseLength) VALUES ('1', 'CDQ', 'Key card', ?, 0)", (int)GDevice.GDeclaration.MediaKindEnum.Keycard);
            CashDeskFixture.Exec("GData", "INSERT INTO Support (CompanyCode, Code, Label, Duplicate, Ticket_MinUnit, SupportType_CompanyCode, SupportType_Code) VALUES ('1', 'CDQ', 'Key card', 0, 0, '1', 'CDQ')");
            CashDeskFixture.Exec("GData", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code) VALUES ('1', ?, 1, 1, 'Key card day pass', '1', 'CDK')", code);
            foreach (string[] entry in new[] { new[] { "GESKI", geskiSupport }, new[] { "CDS", lineSupport } })
                CashDeskFixture.Exec("GData", "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, Tax_CompanyCode, TaxCode" + (entry[1] == "" ? "" : ", Support_CompanyCode, Support_Code") + ") VALUES ('1', '1', ?, '1', ?, 1, 1, 1, '1', 'EXO'" + (entry[1] == "" ? "" : ", " + entry[1]) + ")", entry[0], code);
            CashDeskFixture.Exec("GData", "INSERT INTO CashDesk (CompanyCode, Code, Label, LockKey, CashDeskType_Code, Sale, AutomatType) VALUES ('1', '98', 'Card desk', 'CD-98', '4-CDK', 0, 0)");
            var server = new HS2Server.Server("1");
            server.Start("127.0.0.1", 0);
            string sdControl = Path.Combine(F.Root, "Ini", "GSDControl.ini");
            string shipped = File.ReadAllText(sdControl);
            File.WriteAllText(sdControl, shipped.Replace("ServerPort=5200", "ServerPort=" + server.Port));
            // Behind the lock key: the cash desk that the login finds by it.
            var deskField = typeof(GGCashDeskService).GetField("_cashDesk", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            object machineDesk = deskField.GetValue(GGCashDeskService.MyInstance);
            try
            {
                var desk = new GData.GCashDesk();
                Assert.True(GData.GDGlobal.GD.FindCashDesk(new GBasic.GBString("1"), new GBasic.GBString("98"), ref desk));
                deskField.SetValue(GGCashDeskService.MyInstance, desk);
                ReadCard((coder, card) =>
                {
                    card.Layers.Clear();
                    coder.UpdateDataCarrier(card);
                });
                LoginView login;
                ShiftView shift = NewShift(out login);
                TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
                ListAttributeTypeView media = DataCarrierServiceManager.MyInstance.GetReadingMedia(login, shift, transaction, null);
                ReadDataCarrierExView read = DataCarrierServiceManager.MyInstance.ReadDataCarrier(login, shift, transaction, null, new AttributeView(string.Empty, string.Empty, media.Id, media.List[0], 0));
                Assert.True(read.Success, read.ErrorMessage);
                var line = new ProductOperationView { ProductId = "1|" + code + "|1", StringRepresentation = "Key card day pass", PriceCategoryId = "1|CDS", Quantity = quantity, ValidityStartDate = DateTime.Today, NoValidityEndDate = true, DataCarrierId = read.DataCarrier.Id };

                Assert.Equal(IssuingStatusEnum.IssuingInWaitingQueue, IssuingServiceManager.MyInstance.StartTicketsIssuing(login, shift, transaction, line).Status);
                while (GTSKPrinting.GGTskPrinting.ServeNext(new GDevice.GDevGlobal().GDev, GTSKPrinting.GGTskPrinting.CreatePrinterDriver)) { }

                GKDLibCS.RFDataCarrier coded = ReadCard(null);
                Assert.Contains(coded.Layers, layer => layer.ApplicationNumber == 30 && layer.CompanyNumber == 1);
                GSDControl.PermissionResponseView permissions = GSDControl.GAccessControl.CurrentAccessControl.GetKeycardPermissions("1", coded);
                Assert.True(permissions.RequestStatus.Value, permissions.RequestStatus.ErrorMessage);
                return permissions.Permissions.Count;
            }
            finally
            {
                deskField.SetValue(GGCashDeskService.MyInstance, machineDesk);
                File.WriteAllText(sdControl, shipped);
                server.Stop();
                foreach (string t in owned) CashDeskFixture.Exec("GData", "DELETE FROM " + t);
                CashDeskFixture.Exec("GuiSale", "DELETE FROM SCashDesk WHERE CompanyCode='1' AND CashDeskCode='98'");
            }
        }

        static GKDLibCS.RFDataCarrier ReadCard(Action<GKDLibCS.BLLKDLib, GKDLibCS.RFDataCarrier> write)
        {
            using (var coder = new GKDLibCS.BLLKDLib(GKDLibCS.KDLibPort.COM1, 19200))
            {
                coder.Connect();
                GKDLibCS.RFDataCarrier card = coder.ReadDataCarrier(GKDLibCS.BLLDevice.MakeReadingUnit(false));
                if (write != null) write(coder, card);
                return card;
            }
        }

        // A card written on the card desk's coder: its permission is cancelled at the access
        // control, then the card is recycled on the coder, which deletes its layers.
        [Fact]
        public void AKeyCardWrittenOnTheCoderIsRecycledThere()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            GSDControl.GAccessControl accessControl = GSDControl.GAccessControl.CurrentAccessControl;
            var cards = new CardAccessControl();
            GSDControl.GAccessControl.CurrentAccessControl = cards;
            try
            {
                ReadCard((coder, card) =>
                {
                    card.Layers.Add(new GKDLibCS.RFLayer { ApplicationNumber = 30, CompanyNumber = 1, Data = new byte[] { 7 } });
                    coder.UpdateDataCarrier(card);
                });
                ListAttributeTypeView media = DataCarrierServiceManager.MyInstance.GetRecyclingMedia(login, shift, transaction, null);
                var medium = new AttributeView(string.Empty, string.Empty, media.Id, Assert.Single(media.List), 0);
                DataCarrierView read = DataCarrierServiceManager.MyInstance.ReadDataCarrier(login, shift, transaction, null, medium).DataCarrier;
                DataCarrierApplicationView application = DataCarrierServiceManager.MyInstance.GetApplications(login, shift, transaction, null, read)[0];
                DataCarrierPermissionView permission = DataCarrierServiceManager.MyInstance.GetPermissions(login, shift, transaction, null, read, application)[0];
                DataCarrierActionView cancel = Assert.Single(DataCarrierServiceManager.MyInstance.GetPermissionActions(login, shift, transaction, null, read, application, permission));
                Assert.True(DataCarrierServiceManager.MyInstance.PerformPermissionAction(login, shift, transaction, null, read, application, permission, cancel, null).Value);
                Assert.Equal("12-34567 7-1-0", cards.Cancelled);
                Assert.NotEmpty(ReadCard(null).Layers);

                ValidationView recycled = DataCarrierServiceManager.MyInstance.RecycleDataCarriers(login, shift, transaction, null, medium);

                Assert.True(recycled.Value, recycled.Message);
                Assert.Equal("12-34567", recycled.Message);
                Assert.Empty(ReadCard(null).Layers);
            }
            finally
            {
                GSDControl.GAccessControl.CurrentAccessControl = accessControl;
            }
        }

        // No service pack of the shared folder is newer than the installation, then one is: it is
        // installed, and the installation takes its version.
        [Fact]
        public void AServicePackSharedWithTheCashDesksIsTheSoftwareUpdate()
        {
            string version = SelraLia.GG7.GetAppInstallVersion();
            string pack = Path.Combine(SelraLia.GG7.GetServicePackFolder(), "99.0.0.0");
            Assert.False(ApplicationServiceManager.MyInstance.IsApplicationSoftwareUpdateAvailable().Value);
            Directory.CreateDirectory(Path.Combine(pack, "Ini"));
            File.WriteAllText(Path.Combine(pack, "Ini", "ServicePack.txt"), "99");
            try
            {
                Assert.True(ApplicationServiceManager.MyInstance.IsApplicationSoftwareUpdateAvailable().Value);

                Assert.True(ApplicationServiceManager.MyInstance.UpdateApplicationSoftware().Value);

                Assert.Equal("99", File.ReadAllText(Path.Combine(F.Root, "Ini", "ServicePack.txt")));
                Assert.Equal("99.0.0.0", SelraLia.GG7.GetAppInstallVersion());
                Assert.False(ApplicationServiceManager.MyInstance.IsApplicationSoftwareUpdateAvailable().Value);
            }
            finally
            {
                Directory.Delete(pack, true);
                new GBasic.GConfig(Path.Combine(F.Root, "Ini", "GBasic.ini")).WriteString("IXNOREL", "VERSION", version);
            }
        }

        // The trace level chosen is GTrace.ini's; the trace window mails the trace to the feedback
        // address (its message boxes answered as they come).
        [Fact]
        public void TheTraceLevelGoesIntoGTraceAndTheTraceIsMailed()
        {
            LoginView login;
            NewShift(out login);
            EMailConfigurationView mail = EMailServiceManager.MyInstance.GetEMailConfiguration();
            mail.FeedbackEMailAddress = "support@example.org";
            Assert.True(EMailServiceManager.MyInstance.SetEMailConfiguration(mail).Value);
            TraceConfigurationView configuration = TraceServiceManager.MyInstance.GetTraceConfiguration();
            System.Diagnostics.TraceLevel level = configuration.TraceLevel;
            configuration.TraceLevel = System.Diagnostics.TraceLevel.Error;
            var boxes = new System.Windows.Forms.Timer { Interval = 100 };
            boxes.Tick += (sender, e) => { foreach (System.Windows.Forms.Form box in new System.Collections.ArrayList(System.Windows.Forms.Application.OpenForms)) box.Close(); };
            try
            {
                Assert.True(TraceServiceManager.MyInstance.SetTraceConfiguration(configuration).Value);
                Assert.Contains("CashDeskServices=Error", File.ReadAllLines(Path.Combine(F.Root, "Ini", "GTrace.ini")));
                Assert.Equal(System.Diagnostics.TraceLevel.Error, TraceServiceManager.MyInstance.GetTraceConfiguration().TraceLevel);
                Torvozo.Helpers.TraceHelper.Write("The test's trace", System.Diagnostics.TraceLevel.Error);
                Assert.Contains("The test's trace", System.Text.Encoding.UTF8.GetString(TraceServiceManager.MyInstance.GetTraceFileInBytes(login)));

                using (var window = new Torvozo.CashDeskApplication.TraceWindowManager(login))
                {
                    boxes.Start();
                    window.SendTraceByMail();
                }

                string sent = Assert.Single(Directory.GetFiles(Path.Combine(F.Root, "Mail")), f => File.ReadAllText(f).Contains("support@example.org"));
                Assert.Contains("TraceFile.log.gz", File.ReadAllText(sent));
                File.Delete(sent);
            }
            finally
            {
                boxes.Dispose();
                configuration.TraceLevel = level;
                TraceServiceManager.MyInstance.SetTraceConfiguration(configuration);
            }
        }

        // A configuration without a shipper address is refused; one with it is saved: the server
        // account as the company's, the feedback address as the cash desk's.
        [Fact]
        public void TheEMailConfigurationIsSavedForTheCompanyAndTheCashDesk()
        {
            LoginView login;
            NewShift(out login);
            object[] account = { CashDeskFixture.Scalar("GData", "SELECT MailServerLogin FROM Company WHERE Code='1'"), CashDeskFixture.Scalar("GData", "SELECT MailServerPwd FROM Company WHERE Code='1'") };
            EMailConfigurationView configuration = EMailServiceManager.MyInstance.GetEMailConfiguration();
            string shipper = configuration.ShipperAddress;
            configuration.ShipperAddress = "desk";
            Assert.Equal(EMailConfigurationValidationValueEnum.MissingEMailAddressShipper, EMailServiceManager.MyInstance.ValidateEMailConfiguration(configuration).Value);
            Assert.False(EMailServiceManager.MyInstance.SetEMailConfiguration(configuration).Value);

            configuration.ShipperAddress = shipper;
            configuration.Login = "desk";
            configuration.Password = "secret";
            configuration.FeedbackEMailAddress = "hotline@example.org";
            try
            {
                Assert.True(EMailServiceManager.MyInstance.SetEMailConfiguration(configuration).Value);

                Assert.Equal("desk", CashDeskFixture.Scalar("GData", "SELECT MailServerLogin FROM Company WHERE Code='1'"));
                Assert.Equal("hotline@example.org", EMailServiceManager.MyInstance.GetEMailConfiguration().FeedbackEMailAddress);
            }
            finally
            {
                CashDeskFixture.Exec("GData", "UPDATE Company SET MailServerLogin=?, MailServerPwd=? WHERE Code='1'", account);
            }
        }

        // A secondary window closes with the dialog result its manager sets (the payments pad's
        // Finish sets it).
        [Fact]
        public void ASecondaryWindowClosesWithTheResultItsManagerSets()
        {
            using (var manager = new TorvoZo.Windows.Forms.SecondaryWindowManager())
            using (var window = new TorvoZo.Windows.Forms.SecondaryWindowForm(manager))
            using (var finish = new System.Windows.Forms.Timer { Interval = 200 })
            using (var giveUp = new System.Windows.Forms.Timer { Interval = 10000 })
            {
                finish.Tick += (sender, e) => { finish.Stop(); manager.DialogResult = System.Windows.Forms.DialogResult.OK; };
                giveUp.Tick += (sender, e) => window.Close();
                finish.Start();
                giveUp.Start();

                Assert.Equal(System.Windows.Forms.DialogResult.OK, window.ShowDialog());
            }
        }

        [Fact]
        public void TheFiscalDeviceSettingsAreWrittenIntoTheDeviceSettings()
        {
            LoginView login;
            NewShift(out login);
            Assert.False(FiscalDeviceConfigurationServiceManager.MyInstance.IsFiscalDeviceConfigurationModificationAllowed(login).Value);
            FiscalDeviceConfigurationView configuration = FiscalDeviceConfigurationServiceManager.MyInstance.GetFiscalDeviceConfiguration();
            // A device without its id is refused.
            configuration.CommunicationChannel = "COM3";
            configuration.DeviceId = "";
            Assert.Equal(FiscalDeviceConfigurationValidationValueEnum.MissingDeviceId, FiscalDeviceConfigurationServiceManager.MyInstance.ValidateFiscalDeviceConfiguration(configuration).Value);

            configuration.DeviceId = "FD1";
            try
            {
                Assert.True(FiscalDeviceConfigurationServiceManager.MyInstance.InitializeFiscalDevice(login, configuration).Value);
                Assert.True(FiscalDeviceConfigurationServiceManager.MyInstance.SetFiscalDeviceConfiguration(configuration).Value);
                Assert.Contains(Directory.GetFiles(Path.Combine(F.Root, "LocalIni"), "GDevice.ini", SearchOption.AllDirectories), f => File.ReadAllText(f).Contains("[FiscalDevice]" + Environment.NewLine + "Enabled=1" + Environment.NewLine + "CommunicationChannel=COM3" + Environment.NewLine + "DeviceId=FD1"));
                Assert.Equal("FD1", FiscalDeviceConfigurationServiceManager.MyInstance.GetFiscalDeviceConfiguration().DeviceId);
            }
            finally
            {
                FiscalDeviceConfigurationServiceManager.MyInstance.SetFiscalDeviceConfiguration(new FiscalDeviceConfigurationView(SettingsLevelEnum.CashDesk));
            }
        }

        [Fact]
        public void AClosedSaleGivesItsReceiptToTheEnabledFiscalDevice()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            FiscalDeviceConfigurationView configuration = FiscalDeviceConfigurationServiceManager.MyInstance.GetFiscalDeviceConfiguration();
            configuration.CommunicationChannel = "COM3";
            configuration.DeviceId = "FD1";
            try
            {
                Assert.True(FiscalDeviceConfigurationServiceManager.MyInstance.SetFiscalDeviceConfiguration(configuration).Value);
                TransactionView transaction = Sell(login, shift);

                Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);

                // The fiscal printer stand-in's journal holds the receipt: its line, its three payments, its total.
                string[] receipt = File.ReadAllLines(Path.Combine(F.Root, "FiscalDevice", "Journal.txt"));
                Assert.Matches("^Receipt 1 .* reference " + transaction.TransactionNumber + "$", receipt[0]);
                Assert.Matches("^  CDT .* 2 x 30.00 = 60.00$", receipt[1]);
                Assert.Matches("^  Payment CDCB .* 20.00$", receipt[2]);
                Assert.Matches("^  Payment CDCA .* 50.00$", receipt[3]);
                Assert.Matches("^  Payment CDCA .* -10.00$", receipt[4]);
                Assert.Equal("Total 60.00", receipt[5]);
            }
            finally
            {
                FiscalDeviceConfigurationServiceManager.MyInstance.SetFiscalDeviceConfiguration(new FiscalDeviceConfigurationView(SettingsLevelEnum.CashDesk));
            }
        }

        [Fact]
        public void TheCustomerDisplayIsStartedAndWrittenIntoTheDeviceSettings()
        {
            LoginView login;
            NewShift(out login);
            string output = Path.Combine(F.Root, "display.bin");
            System.Net.Sockets.TcpListener pole = PoleDisplay.Program.Listen(0, output);
            CustomerDisplayConfigurationView configuration = CustomerDisplayConfigurationServiceManager.MyInstance.GetCustomerDisplayConfiguration();
            Assert.False(configuration.CustomerDisplayEnabled);
            // An enabled display without its port is refused.
            configuration.CustomerDisplayEnabled = true;
            configuration.CommunicationChannel = "";
            Assert.Equal(CustomerDisplayConfigurationValidationValueEnum.BadCommunicationChannel, CustomerDisplayConfigurationServiceManager.MyInstance.ValidateCustomerDisplayConfiguration(configuration).Value);

            configuration.CommunicationChannel = "127.0.0.1:" + ((System.Net.IPEndPoint)pole.LocalEndpoint).Port;
            configuration.EndTransactionMessageLine1 = "Thank you";
            try
            {
                ValidationView started = CustomerDisplayConfigurationServiceManager.MyInstance.InitializeCustomerDisplay(login, configuration);
                Assert.True(started.Value, started.Message);
                Assert.True(new FileInfo(output).Length > 0);
                Assert.True(CustomerDisplayConfigurationServiceManager.MyInstance.SetCustomerDisplayConfiguration(configuration).Value);
                Assert.Contains(Directory.GetFiles(Path.Combine(F.Root, "LocalIni"), "GDevice.ini", SearchOption.AllDirectories), f => File.ReadAllText(f).Contains("Param=" + configuration.CommunicationChannel + "\r\nMessage=Thank you"));
                CustomerDisplayConfigurationView saved = CustomerDisplayConfigurationServiceManager.MyInstance.GetCustomerDisplayConfiguration();
                Assert.True(saved.CustomerDisplayEnabled);
                Assert.Equal(configuration.CommunicationChannel, saved.CommunicationChannel);
            }
            finally
            {
                pole.Stop();
                CustomerDisplayConfigurationServiceManager.MyInstance.SetCustomerDisplayConfiguration(new CustomerDisplayConfigurationView(SettingsLevelEnum.CashDesk));
            }
        }

        [Fact]
        public void TheReceiptPrinterIsWrittenIntoTheDeviceSettings()
        {
            LoginView login;
            NewShift(out login);
            Assert.False(ReceiptConfigurationServiceManager.MyInstance.IsReceiptConfigurationModificationAllowed(login).Value);
            ReceiptConfigurationView configuration = ReceiptConfigurationServiceManager.MyInstance.GetReceiptConfiguration();
            Assert.Empty(configuration.OnDemandReceipts);
            // A receipt without a printer is refused.
            configuration.OnDemandReceipts = new[] { new ReceiptView() };
            Assert.Equal(ReceiptConfigurationValidationValueEnum.BadOnDemandReceipt, ReceiptConfigurationServiceManager.MyInstance.ValidateReceiptConfiguration(configuration).Value);

            configuration.OnDemandReceipts[0].Printer = new ListItemView("Receipts", "Receipts");
            try
            {
                Assert.Equal(ReceiptConfigurationValidationValueEnum.Valid, ReceiptConfigurationServiceManager.MyInstance.ValidateReceiptConfiguration(configuration).Value);
                Assert.True(ReceiptConfigurationServiceManager.MyInstance.SetReceiptConfiguration(configuration).Value);
                Assert.Contains(Directory.GetFiles(Path.Combine(F.Root, "LocalIni"), "GDevice.ini", SearchOption.AllDirectories), f => File.ReadAllText(f).Contains("Invoicing=Receipts,,"));
                Assert.Equal("Receipts", Assert.Single(ReceiptConfigurationServiceManager.MyInstance.GetReceiptConfiguration().OnDemandReceipts).Printer.Id);
            }
            finally
            {
                ReceiptConfigurationServiceManager.MyInstance.SetReceiptConfiguration(new ReceiptConfigurationView(SettingsLevelEnum.CashDesk));
            }
        }

        [Fact]
        public void TheIssuingMediaInTheTraysAreWrittenIntoTheDeviceSettings()
        {
            LoginView login;
            NewShift(out login);
            CashDeskFixture.Exec("GData", "INSERT INTO Paper (CompanyCode, Code, Label) VALUES ('1', 'CDTK', 'Key card')");
            IssuingConfigurationView configuration = IssuingServiceManager.MyInstance.GetIssuingConfiguration();
            IssuingMediaConfigurationView[] media = configuration.IssuingMediaConfigurations;
            try
            {
                Assert.False(IssuingServiceManager.MyInstance.IsIssuingConfigurationModificationAllowed(login).Value);
                Assert.Equal(((int)GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter).ToString(), configuration.PrinterTypeId);
                Assert.Equal(FeedPositionEnum.Tray1, Assert.Single(media, m => m.Id == "1-PAPER").FeedPositions);
                Assert.Contains(IssuingServiceManager.MyInstance.GetAvailableIssuingMedias(configuration), m => m.Id == "1-CDTK" && m.StringRepresentation.Contains("Key card"));
                Assert.Equal(new[] { "Tray1" }, Array.ConvertAll(IssuingServiceManager.MyInstance.GetIssuingConfigurationFeedPositions(configuration), p => p.Id));
                // A medium in a tray the printer hasn't is refused.
                configuration.IssuingMediaConfigurations = new[] { new IssuingMediaConfigurationView("1-CDTK", "Key card") { FeedPositions = FeedPositionEnum.Tray3 } };
                Assert.Equal(IssuingConfigurationValidationValueEnum.BadPrinterType, IssuingServiceManager.MyInstance.ValidateIssuingConfiguration(configuration).Value);

                configuration.IssuingMediaConfigurations[0].FeedPositions = FeedPositionEnum.Tray1;
                CashDeskLoadingValidationView saved = IssuingServiceManager.MyInstance.SetIssuingConfiguration(configuration);
                Assert.True(string.IsNullOrEmpty(saved.Message), saved.Message);
                Assert.Contains(Directory.GetFiles(Path.Combine(F.Root, "LocalIni"), "GDevice.ini", SearchOption.AllDirectories), f => File.ReadAllText(f).Contains("=1-CDTK"));
                Assert.Equal("1-CDTK", Assert.Single(IssuingServiceManager.MyInstance.GetIssuingConfiguration().IssuingMediaConfigurations).Id);
            }
            finally
            {
                configuration.IssuingMediaConfigurations = media;
                IssuingServiceManager.MyInstance.SetIssuingConfiguration(configuration);
                CashDeskFixture.Exec("GData", "DELETE FROM Paper WHERE Code='CDTK'");
            }
        }

        // The payments window goes on working on the view of a payment it has passed: the
        // transaction keeps the payment as it was taken.
        [Fact]
        public void APaymentTakenStaysAsItWasTaken()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            TransactionServiceManager.MyInstance.AddProductOperation(login, shift, transaction, Line(login, shift, transaction, "1|CDS", 2));
            PaymentOperationView card = Payment("CDCB", 20m);
            TransactionServiceManager.MyInstance.AddPaymentOperation(login, shift, transaction, card);

            card.Amount = 40m;
            card.AmountInMainCurrency = 40m;

            Assert.Equal(20m, Assert.Single(TransactionServiceManager.MyInstance.GetPaymentOperations(login, shift, transaction)).Amount);
            Assert.Equal(40m, transaction.RemainingAmount);
        }

        // The payments window gives a payment only its type and amount: the service names it by
        // its type, so the payments list and the shift show it.
        [Fact]
        public void APaymentTypedInThePaymentsWindowIsNamedByItsType()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
            var cash = new PaymentOperationView { PaymentTypeId = "1|CDCA", Amount = 70m };

            Assert.True(PaymentOperationServiceManager.MyInstance.ApplyPaymentOperationRoundingRules(login, shift, transaction, cash, 60m).Value);

            Assert.Equal("Cash", cash.StringRepresentation);
            Assert.Equal(70m, cash.AmountInMainCurrency);
        }

        // The sales screen's main pad: a pad saved in GData as the configurator's designer writes
        // it, named by the cash desk's preferences; its button puts its product on the screen,
        // priced in the preferred price group.
        [Fact]
        public void TheMainPadsButtonPutsItsProductOnTheSalesScreen()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            var pad = new GData.GActionPad();
            pad.CompanyCode.Value = "1";
            pad.Code.Value = "CDPAD";
            pad.Label.Value = "Sales";
            pad.XMLDescription = "<?xml version=\"1.0\" encoding=\"utf-8\"?><MyXaml xmlns:def=\"Definition\" xmlns:ref=\"Reference\" xmlns:torvozo=\"TorvoZo.Windows.Forms\" xmlns=\"System.Windows.Forms\">" +
                "<torvozo:ActionPadContents def:Name=\"theContents\" Version=\"02.00.00\"><Panels><String>CDPAD</String></Panels></torvozo:ActionPadContents>" +
                "<torvozo:ActionPadPanel def:Name=\"CDPAD\" Size=\"600,400\"><torvozo:ActionPadEventDispatcher def:Name=\"ActionPadEventDispatcher\" /><Controls>" +
                "<torvozo:ActionButton def:Name=\"actionButton1\" Location=\"6,6\" Size=\"112,72\" Text=\"Day pass\" TabIndex=\"0\"><UserTagTable>" +
                "<StringDictionaryEntry Key=\"actionid;actionpadselectproductaction;0;5f0c2a6e\" Value=\"1|CDT|1\" /></UserTagTable></torvozo:ActionButton></Controls>" +
                "<torvozo:ActionButton ref:Name=\"actionButton1\" Click=\"{ActionPadEventDispatcher.Button_Clicked}\" /></torvozo:ActionPadPanel></MyXaml>";
            string preferences = Path.Combine(F.Root, "LocalIni", "S1", "GUISale", "1");
            Directory.CreateDirectory(preferences);
            File.WriteAllText(Path.Combine(preferences, "GUISale.ini"), "[DefaultPads]\r\nCashDesk=CDPAD\r\n[Sale]\r\nDefaultPriceGroup=CDS\r\n");
            try
            {
                Assert.True(pad.Update(true));
                using (var manager = new Torvozo.CashDeskApplication.CashDeskWindowManager(login, shift))
                using (var form = new System.Windows.Forms.Form())
                {
                    form.Controls.Add(manager.CashDeskPad);
                    form.Show();

                    ((TorvoZo.Windows.Forms.ActionButton)manager.CashDeskPad.CurrentPanel.Controls["actionButton1"]).PerformClick();

                    Assert.Equal("Day pass", manager.CurrentOperationData2ndLine.Text);
                    Assert.Equal("30.00 €", manager.CurrentOperationUnitPrice.Text);
                }
            }
            finally
            {
                File.Delete(Path.Combine(preferences, "GUISale.ini"));
                CashDeskFixture.Exec("GData", "DELETE FROM ActionPad WHERE Code='CDPAD'");
            }
        }

        // The CRM's customers are written in DallaBex inside a transaction that is rolled back, on
        // cash desk ZZ's numbers (as tests/CRM.Tests).
        static void InDallaBex(Action use)
        {
            DallaBex.GDallaBex ggc = new DallaBex.GGCGlobal().GGC;
            ggc.CashDeskCode.Value = "ZZ";
            int lastClient = ggc.LastClientCode, lastFamily = ggc.LastFamilyCode;
            bool warnIfNotValid = ggc.CConfig.WarnIfNotValid.Value;
            Assert.True(ggc.BeginTransaction());
            try
            {
                use();
            }
            finally
            {
                bool rollBack = false;
                ggc.EndTransaction(ref rollBack);
                ggc.LastClientCode = lastClient;
                ggc.LastFamilyCode = lastFamily;
                ggc.CConfig.WarnIfNotValid.Value = warnIfNotValid;
            }
        }

        // The CRM cashier's sales screen on a main pad of one button of that action, which the
        // test clicks once it has set its windows' answers.
        void OnMainPad(string action, Action<LoginView, Torvozo.CashDeskApplication.CashDeskWindowManager> use)
        {
            OnPad("CDCRM", action, (login, shift, manager) => use(login, manager));
        }

        static void Click(Torvozo.CashDeskApplication.CashDeskWindowManager manager)
        {
            ((TorvoZo.Windows.Forms.ActionButton)manager.CashDeskPad.CurrentPanel.Controls["actionButton1"]).PerformClick();
        }

        static Torvozo.CRMServices.B2CCustomerView SaveNewCustomer(LoginView login, string lastName, string firstName)
        {
            Torvozo.CRMServices.B2CCustomerView customer = Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.CreateNewB2CCustomer(login.GetServicesLogin());
            customer.LastName = lastName;
            customer.FirstName = firstName;
            Assert.True(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.UpdateObject(login.GetServicesLogin(), customer).Value);
            return customer;
        }

        // A new customer button (New_B2CCustomer): the customer list opens from the sales screen, a
        // customer is added there (its sheet saves it) and chosen with OK: the sale is the new
        // customer's.
        [Fact]
        public void ANewCustomerMadeWithItsButtonIsTheSalesCustomer()
        {
            InDallaBex(() => OnMainPad("new_b2ccustomer", (login, manager) =>
            {
                manager.SecondaryWindowRequired += (sender, e) =>
                {
                    var list = Assert.IsType<Torvozo.CRMApplication.B2CCustomerObjectPadWindowManager>(e.Manager);
                    list.SelectedIds = new object[] { SaveNewCustomer(login, "Newman", "Nina").Id };
                    list.DialogResult = System.Windows.Forms.DialogResult.OK;
                    Assert.True(list.FinishProcess());
                };

                Click(manager);

                Assert.Equal("Newman Nina", manager.CurrentOperationData4thLine.Text);
            }));
        }

        // A sale for the customer chosen with the customer button: the line sold is the
        // customer's, in GSale and in the customer's sale history (DallaBex's client sales).
        [Fact]
        public void ASaleForTheChosenCustomerIsListedInItsSaleHistory()
        {
            InDallaBex(() => OnMainPad("new_b2ccustomer", (login, manager) =>
            {
                Torvozo.CRMServices.B2CCustomerView customer = SaveNewCustomer(login, "Buyer", "Bea");
                var context = SellTheDayPassToTheChosenCustomer(login, manager, customer.Id, "CDCA");

                Assert.Equal(customer.Id, "1|" + CashDeskFixture.Scalar("GSale", "SELECT ClientCode FROM SOperation WHERE SCashState_InternalRef=? AND TicketCode='CDT'", context.Shift.Id));
                string history = Listing(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.GetSaleHistoryReport(login.GetServicesLogin(),
                    Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.GetShortView(login.GetServicesLogin(), customer.Id)));
                Assert.Contains("Day pass", history);
                Assert.Contains("30.00", history);
            }));
        }

        // The customer chosen with the customer button (its list answers with customerId), then the
        // current line's day pass sold and paid (30) in paymentType: the sales screen's context.
        static Torvozo.CashDeskApplication.Context SellTheDayPassToTheChosenCustomer(LoginView login, Torvozo.CashDeskApplication.CashDeskWindowManager manager, string customerId, string paymentType)
        {
            manager.SecondaryWindowRequired += (sender, e) =>
            {
                var list = (Torvozo.CRMApplication.B2CCustomerObjectPadWindowManager)e.Manager;
                list.SelectedIds = new object[] { customerId };
                list.DialogResult = System.Windows.Forms.DialogResult.OK;
                list.FinishProcess();
            };
            Click(manager);
            var context = (Torvozo.CashDeskApplication.Context)typeof(Torvozo.CashDeskApplication.CashDeskWindowManager)
                .GetField("_currentContext", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(manager);
            ProductOperationView line = context.ProductOperation;
            line.ProductId = "1|CDT|1";
            line.StringRepresentation = "Day pass";
            line.PriceCategoryId = "1|CDS";
            line.Quantity = 1;
            line.ValidityStartDate = DateTime.Today;
            line.NoValidityEndDate = true;
            ProductOperationServiceManager.MyInstance.SetProductUnitPrice(login, context.Shift, context.Transaction, line);
            Assert.True(TransactionServiceManager.MyInstance.AddProductOperation(login, context.Shift, context.Transaction, line).Value);
            TransactionServiceManager.MyInstance.AddPaymentOperation(login, context.Shift, context.Transaction, Payment(paymentType, 30m));
            Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, context.Shift, context.Transaction).Value);
            return context;
        }

        static string Listing(CrystalDecisions.CrystalReports.Engine.ReportDocument report)
        {
            string file = Path.GetTempFileName();
            report.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.Text, file);
            string text = File.ReadAllText(file);
            File.Delete(file);
            return text;
        }

        static System.Collections.Generic.List<System.Windows.Forms.TextBoxBase> TextBoxes(System.Windows.Forms.Control control)
        {
            var boxes = new System.Collections.Generic.List<System.Windows.Forms.TextBoxBase>();
            if (control is System.Windows.Forms.TextBoxBase) boxes.Add((System.Windows.Forms.TextBoxBase)control);
            foreach (System.Windows.Forms.Control child in control.Controls) boxes.AddRange(TextBoxes(child));
            return boxes;
        }

        // The quick group wizard (its button's action SelectB2CCustomer): a group named, its member
        // given a first name, Finish: the member is the sale's customer, in the group's family.
        [Fact]
        public void TheGroupWizardsMemberIsTheSalesCustomer()
        {
            InDallaBex(() => OnMainPad("selectb2ccustomer", (login, manager) =>
            {
                manager.SecondaryWindowRequired += (sender, e) =>
                {
                    var wizard = Assert.IsType<Torvozo.CRMApplication.FastB2CCustomersAdditionalDataWindowManager>(e.Manager);
                    using (var typing = new System.Windows.Forms.Timer { Interval = 200 })
                    {
                        typing.Tick += (s, t) =>
                        {
                            typing.Stop();
                            var window = System.Linq.Enumerable.Single(System.Linq.Enumerable.OfType<Torvozo.PresentationLayer.FormAdditionalData>(System.Windows.Forms.Application.OpenForms));
                            try
                            {
                                TextBoxes(wizard.AdditionalDataControl)[0].Text = "Zorglub";
                                ((System.Windows.Forms.Button)window.Controls["buttonNext"]).PerformClick();
                                TextBoxes(wizard.AdditionalDataControl)[1].Text = "Anne";
                                ((System.Windows.Forms.Button)window.Controls["buttonFinish"]).PerformClick();
                            }
                            finally
                            {
                                if (!window.IsDisposed) window.Close();
                            }
                        };
                        typing.Start();
                        // As the sales screen's window shows it.
                        Torvozo.PresentationLayer.PresentationLayerHelper.OnSecondaryWindowRequired(null, e);
                    }
                };

                Click(manager);

                Assert.Equal("Zorglub Anne", manager.CurrentOperationData4thLine.Text);
            }));
        }

        // A new group (the customer list's Add, Group) named and then cancelled, not saved (No to the
        // sheet's question): the sheet closes.
        [Fact]
        public void ANewGroupSheetCancelledWithoutSavingCloses()
        {
            InDallaBex(() => OnMainPad("new_b2ccustomer", (login, manager) =>
            {
                System.Windows.Forms.Form sheet = null;
                Exception thrown = null;
                manager.SecondaryWindowRequired += (sender, e) =>
                {
                    using (var cancel = new System.Windows.Forms.Timer { Interval = 200 })
                    using (var add = new System.Windows.Forms.Timer { Interval = 200 })
                    {
                        cancel.Tick += (s, t) =>
                        {
                            sheet = System.Windows.Forms.Application.OpenForms.OfType<TorvoZo.Windows.Forms.PropertySheetForm>().FirstOrDefault();
                            if (sheet == null) return;
                            cancel.Stop();
                            TextBoxes(sheet)[0].Text = "Zorglub";
                            using (Answer("No"))
                            {
                                try { ((System.Windows.Forms.Button)sheet.Controls.Find("buttonCancel", true)[0]).PerformClick(); }
                                catch (Exception ex) { thrown = ex; }
                            }
                            // A sheet that stays open is hidden, so that the list's Add ends.
                            if (!sheet.IsDisposed) sheet.Hide();
                        };
                        add.Tick += (s, t) =>
                        {
                            add.Stop();
                            var list = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Last();
                            var group = ToolStrips(list).SelectMany(b => b.Items.OfType<System.Windows.Forms.ToolStripSplitButton>()).SelectMany(b => b.DropDownItems.Cast<System.Windows.Forms.ToolStripItem>()).Single(i => i.Text == "Group");
                            cancel.Start();
                            try { group.PerformClick(); list.Close(); }
                            catch (Exception ex) { thrown = thrown ?? ex; }
                            if (!list.IsDisposed) list.Hide();
                        };
                        add.Start();
                        // As the sales screen's window shows it.
                        Torvozo.PresentationLayer.PresentationLayerHelper.OnSecondaryWindowRequired(null, e);
                    }
                };

                Click(manager);

                Assert.Null(thrown);
                Assert.NotNull(sheet);
                Assert.True(sheet.IsDisposed);
            }));
        }

        static System.Collections.Generic.IEnumerable<System.Windows.Forms.ToolStrip> ToolStrips(System.Windows.Forms.Control control)
        {
            if (control is System.Windows.Forms.ToolStrip) yield return (System.Windows.Forms.ToolStrip)control;
            foreach (System.Windows.Forms.Control child in control.Controls)
                foreach (System.Windows.Forms.ToolStrip strip in ToolStrips(child)) yield return strip;
        }

        // A key card read at the desk (the card desk's coder, the KDReader stand-in) whose card is
        // blocked: the desk warns of it, its customer is the sale's and the current line is sold on it.
        [Fact]
        public void ABlockedCardReadAtTheDeskWarnsAndItsCustomerIsTheSales()
        {
            InDallaBex(() => OnMainPad("startdatacarrierassembling", (login, manager) =>
            {
                Torvozo.Services.ShortView customer = Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.GetShortView(login.GetServicesLogin(), SaveNewCustomer(login, "Martin", "Anne").Id);
                Torvozo.CRMServices.CardServiceManager.MyInstance.SetCapturedCardId(login.GetServicesLogin(), ReadCard(null).Descriptor.ToStringWithLuhnNumber());
                Torvozo.CRMServices.CardView card = Torvozo.CRMServices.CardServiceManager.MyInstance.CreateCard(login.GetServicesLogin(), customer);
                card.ValidityEndDate = DateTime.Today.AddYears(1);
                card.BlockingReasonId = "LOST";
                card.BlockingDate = DateTime.Today;
                Assert.True(Torvozo.CRMServices.CardServiceManager.MyInstance.UpdateCard(login.GetServicesLogin(), customer, card, true).Value);
                Torvozo.CRMServices.CardServiceManager.MyInstance.SetCapturedCardId(login.GetServicesLogin(), string.Empty);
                new DallaBex.GGCGlobal().GGC.CConfig.WarnIfNotValid.Value = true;
                var messages = new System.Collections.Generic.List<string>();
                manager.StandardMessageBoxRequired += (sender, e) => { messages.Add(e.Parameters.Text); e.Handled = true; };

                Click(manager);

                Assert.Equal("The card is blocked.", messages[0]);
                Assert.Equal("Martin Anne", manager.CurrentOperationData4thLine.Text);
                var context = (Torvozo.CashDeskApplication.Context)typeof(Torvozo.CashDeskApplication.CashDeskWindowManager)
                    .GetField("_currentContext", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(manager);
                Assert.Equal(ReadCard(null).Descriptor.ToStringWithLuhnNumber(), context.ProductOperation.DataCarrierId);
            }));
        }

        // An additional data window asked to show a message box hands it to whoever listens for
        // its message boxes, as the sales screen does.
        [Fact]
        public void TheAdditionalDataWindowHandsItsMessageBoxToItsListener()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            using (var manager = new Torvozo.CashDeskApplication.AdditionalDataWindowManager(new Torvozo.CashDeskApplication.Context(login, shift, null, null)))
            {
                var messages = new System.Collections.Generic.List<string>();
                manager.StandardMessageBoxRequired += (sender, e) => { messages.Add(e.Parameters.Text); e.Handled = true; };

                manager.ShowStandardMessageBox(new TorvoZo.Windows.Forms.StandardMessageBoxEventArgs("The value is missing.", "Additional data"));

                Assert.Equal(new[] { "The value is missing." }, messages);
            }
        }
    }
}
