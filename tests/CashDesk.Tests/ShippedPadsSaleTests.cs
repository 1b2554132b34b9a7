using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GCashDeskService;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;

namespace CashDesk.Tests
{
    // A sale on a fresh installation's sales screen (FormCashDesk) with the pads, preferences and
    // payment types that ship: the main pad and the payments pad that GUISale.ini names.
    public partial class CashDeskTests
    {
        static void Click(TorvoZo.Windows.Forms.ActionPad pad, string text)
        {
            pad.CurrentPanel.Controls.OfType<TorvoZo.Windows.Forms.ActionButton>().Single(b => b.Text == text).PerformClick();
            Application.DoEvents();
        }

        static System.Collections.Generic.IEnumerable<Control> Controls(Control parent)
        {
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Controls(c)));
        }

        // The sales screen of a cashier (behind the lock key) on the shipped pads, once 009 has
        // started what it starts after the login: the catalogue of the company's tickets and the
        // product services of the cash desk. Tickets are priced in the fixture's price group
        // "Standard" (the cash desk's own preference, not a pad's).
        void OnShippedPads(Action<ShiftView, Torvozo.CashDeskApplication.CashDeskWindowManager, TorvoZo.Windows.Forms.ActionPad> use)
        {
            Assert.True(F.Started.Value, F.Started.Message);
            var login = new LoginView { CompanyId = "1" };
            LoginServiceManager.MyInstance.SetLoginAttribute(login, new AttributeView { AttributeTypeId = "UserAttributeType", Value = "CD" + (DateTime.Now.Ticks % 100000000) });
            LoginServiceManager.MyInstance.ValidateLogin(login);
            Assert.True(GData.GDGlobal.GD.ExtractAllTicket(new GBasic.GBString("1"), false));
            if (!Torvozo.ConfiguratorServices.ProductServiceManager.MyInstance.RegisteredServices.Contains(GInventoryService.GProductServiceForCashDesk.MyInstance))
            {
                Torvozo.ConfiguratorServices.ProductServiceManager.MyInstance.RegisteredServices.Add(GInventoryService.GProductServiceForCashDesk.MyInstance);
                Torvozo.ConfiguratorServices.ProductServiceManager.MyInstance.RegisteredServices.Add(GInventoryService.GProductService.MyInstance);
            }
            ShiftView shift = ShiftServiceManager.MyInstance.CreateShift(login);
            Assert.True(ShiftServiceManager.MyInstance.OpenShift(login, shift).Value);
            string preferences = Path.Combine(F.Root, "LocalIni", "S1", "GUISale", "1");
            Directory.CreateDirectory(preferences);
            File.WriteAllText(Path.Combine(preferences, "GUISale.ini"), "[Sale]\r\nDefaultPriceGroup=CDS\r\n");
            try
            {
                using (var manager = new Torvozo.CashDeskApplication.CashDeskWindowManager(login, shift))
                using (var form = new Torvozo.CashDeskPresentationLayer.FormCashDesk(manager))
                {
                    form.Show();
                    Application.DoEvents();
                    use(shift, manager, manager.CashDeskPad);
                }
            }
            finally
            {
                GDevice.GTskPrinting.StopTskPrinting();
                File.Delete(Path.Combine(preferences, "GUISale.ini"));
            }
        }

        // The product of this name chosen in the catalogue list (modal) that the pad's Products
        // opens: its row, then OK.
        static void ChooseProduct(TorvoZo.Windows.Forms.ActionPad pad, string name)
        {
            using (var catalogue = new Timer { Interval = 300 })
            {
                catalogue.Tick += (sender, e) =>
                {
                    var window = Application.OpenForms.OfType<Torvozo.PresentationLayer.ObjectPadForm>().SingleOrDefault();
                    if (window == null) return;
                    catalogue.Stop();
                    var grid = (DevExpress.XtraGrid.Views.Grid.GridView)Controls(window).OfType<DevExpress.XtraGrid.GridControl>().Single().MainView;
                    int row = Enumerable.Range(0, grid.RowCount).Single(r => (string)grid.GetRowCellValue(r, "Name") == name);
                    grid.ClearSelection();
                    grid.FocusedRowHandle = row;
                    grid.SelectRow(row);
                    ((Button)window.Controls.Find("buttonOK", true)[0]).PerformClick();
                };
                catalogue.Start();
                Click(pad, "Products");
            }
        }

        [Fact]
        public void ASaleOnTheShippedPadsIsPaidInCashWithChangeIntoTheShiftAndPrinted()
        {
            // The catalogue lists a ticket with its customer type and validity unit, as GuiData makes it.
            CashDeskFixture.Exec("GData", "INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'CDA', 'Adult')");
            // Its validity unit is two days, which its parameters take (the editor's unit mode).
            CashDeskFixture.Exec("GData", "INSERT INTO Unit (CompanyCode, Code, Label, RefUnit, NumberOfRefUnit) VALUES ('1', 'CDU', 'Two days', ?, 2)", (int)GData.GDeclaration.ERefUnit.ERUDay);
            CashDeskFixture.Exec("GData", "UPDATE Ticket SET CustomerType_CompanyCode='1', CustomerType_Code='CDA', Unit_CompanyCode='1', Unit_Code='CDU' WHERE Code='CDT'");
            CashDeskFixture.Exec("GData", "UPDATE ParamTicket SET ValidityDateType=? WHERE Ticket_Code='CDT'", (int)GData.GDeclaration.EValidityDateMode.EVDMUnit);
            try
            {
                OnShippedPads((shift, manager, pad) =>
                {
                    ChooseProduct(pad, "Day pass");
                    Assert.Equal("Day pass", manager.CurrentOperationData2ndLine.Text);
                    // Two day passes, then one more, and the selected line (the first) deleted.
                    Click(pad, "2");
                    Click(pad, "Add line");
                    Click(pad, "Add line");
                    Click(pad, "Delete line");

                    // The payments window (modal): 50 in cash, confirmed, the change confirmed, OK.
                    var payments = new Timer { Interval = 500 };
                    payments.Tick += (sender, e) =>
                    {
                        var window = Application.OpenForms.OfType<Torvozo.CashDeskPresentationLayer.FormPayments>().SingleOrDefault();
                        if (window == null) return;
                        payments.Stop();
                        TorvoZo.Windows.Forms.ActionPad paymentsPad = window.Manager.PaymentsPad;
                        foreach (string text in new[] { "Cash", "5", "0", "Confirm", "Confirm", "OK" }) Click(paymentsPad, text);
                    };
                    payments.Start();
                    Click(pad, "Pay");
                    payments.Dispose();

                    // The sale is written once its tickets are printed.
                    string where = " FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=?";
                    DateTime giveUp = DateTime.Now.AddSeconds(60);
                    while (Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT COUNT(*)" + where, shift.Id, 2)) == 0 && DateTime.Now < giveUp)
                    {
                        Application.DoEvents();
                        System.Threading.Thread.Sleep(100);
                    }
                    Assert.Equal(30.0, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT SUM(Amount)" + where, shift.Id, 2)));
                    Assert.Equal(1, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT SUM(Quantity)" + where + " AND TicketCode='CDT'", shift.Id, 0)));
                    // The pass sold today ends tomorrow, by its validity unit.
                    Assert.Equal(DateTime.Today.AddDays(1), Convert.ToDateTime(CashDeskFixture.Scalar("GSale", "SELECT MAX(EndValidityDate)" + where + " AND TicketCode='CDT'", shift.Id, 0)).Date);
                    Assert.Equal(30.0, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT SUM(Amount)" + where + " AND PaymentTypeCode='ESP' AND CurrencyCode='978'", shift.Id, 3)));
                    Assert.Equal(-20.0, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT MIN(Amount)" + where, shift.Id, 3)));
                    Assert.NotEmpty(Directory.GetFiles(Path.Combine(F.Root, "PRINT", "TICKETS")));
                    // The end of the sale shows the sale's amount, once the next sale is current too.
                    Assert.Contains("30.00", manager.EndTransactionLabel.Text);
                });
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM CustomerType WHERE Code='CDA'");
                CashDeskFixture.Exec("GData", "DELETE FROM Unit WHERE Code='CDU'");
                CashDeskFixture.Exec("GData", "UPDATE ParamTicket SET ValidityDateType=0 WHERE Ticket_Code='CDT'");
            }
        }

        // The clear key of a numeric keypad (U+239A, the char that an EmulateKeyPress button of that
        // reference sends to the sales screen) clears the quantity typed for the line: it is back at 1.
        [Fact]
        public void TheClearKeyClearsTheTypedQuantity()
        {
            // The catalogue lists the day pass with its customer type and validity unit.
            CashDeskFixture.Exec("GData", "INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'CDQA', 'Adult')");
            CashDeskFixture.Exec("GData", "INSERT INTO Unit (CompanyCode, Code, Label, RefUnit, NumberOfRefUnit) VALUES ('1', 'CDQU', 'Day', ?, 1)", (int)GData.GDeclaration.ERefUnit.ERUDay);
            CashDeskFixture.Exec("GData", "UPDATE Ticket SET CustomerType_CompanyCode='1', CustomerType_Code='CDQA', Unit_CompanyCode='1', Unit_Code='CDQU' WHERE Code='CDT'");
            try
            {
                OnShippedPads((shift, manager, pad) =>
                {
                    var context = (Torvozo.CashDeskApplication.Context)typeof(Torvozo.CashDeskApplication.CashDeskWindowManager)
                        .GetField("_currentContext", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(manager);
                    ChooseProduct(pad, "Day pass");
                    Click(pad, "2");
                    Assert.Equal(2, context.ProductOperation.Quantity);

                    manager.ProcessKeyPress(new KeyPressEventArgs(Torvozo.CashDeskApplication.HelperClass.GetCharFromReferenceId("U+239A")));

                    Assert.Equal(1, context.ProductOperation.Quantity);
                });
            }
            finally
            {
                CashDeskFixture.Exec("GData", "UPDATE Ticket SET CustomerType_CompanyCode=NULL, CustomerType_Code=NULL, Unit_CompanyCode=NULL, Unit_Code=NULL WHERE Code='CDT'");
                CashDeskFixture.Exec("GData", "DELETE FROM CustomerType WHERE Code='CDQA'");
                CashDeskFixture.Exec("GData", "DELETE FROM Unit WHERE Code='CDQU'");
            }
        }

        // The shipped pad's Cash in/out (ControlCashIn) opens the money window at the machine's cash
        // desk, which a login finds by its lock key (a real login is refused without it): 80.25
        // typed, OK, is put into the shift in cash.
        [Fact]
        public void CashInOnTheShippedPadIsPutIntoTheShift()
        {
            CashDeskFixture.Exec("GData", "INSERT INTO CashDesk (CompanyCode, Code, Label, LockKey, CashDeskType_Code, Sale, AutomatType) VALUES ('1', '97', 'Front desk', 'CD-97', '0-CEN', 0, 0)");
            // Behind the lock key: the cash desk that the login finds by it.
            var deskField = typeof(GGCashDeskService).GetField("_cashDesk", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            object machineDesk = deskField.GetValue(GGCashDeskService.MyInstance);
            try
            {
                var desk = new GData.GCashDesk();
                Assert.True(GData.GDGlobal.GD.FindCashDesk(new GBasic.GBString("1"), new GBasic.GBString("97"), ref desk));
                deskField.SetValue(GGCashDeskService.MyInstance, desk);
                OnShippedPads((shift, manager, pad) =>
                {
                    // The money window (modal): the amount typed, then OK.
                    using (var money = new Timer { Interval = 300 })
                    {
                        money.Tick += (sender, e) =>
                        {
                            Form window = Application.OpenForms.OfType<Form>().SingleOrDefault(f => f.Name == "FormMoney");
                            if (window == null) return;
                            money.Stop();
                            window.Controls.Find("textBoxAmount", true)[0].Text = 80.25m.ToString(System.Globalization.CultureInfo.CurrentCulture);
                            ((Button)window.Controls.Find("buttonOK", true)[0]).PerformClick();
                        };
                        money.Start();
                        Click(pad, "Cash in/out");
                    }

                    Assert.Equal(80.25, Convert.ToDouble(CashDeskFixture.Scalar("GSale", "SELECT SUM(Amount) FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=? AND PaymentTypeCode='CDCA'", shift.Id, 3)));
                });
            }
            finally
            {
                deskField.SetValue(GGCashDeskService.MyInstance, machineDesk);
                CashDeskFixture.Exec("GData", "DELETE FROM CashDesk WHERE Code='97'");
            }
        }

        // Two key-card day passes of one product type that differ by customer type, the adult's first:
        // the child pass chosen in the catalogue list, then Key card with the card on the desk's
        // coder (the fixture's KDReader), which rebuilds the line from its categories, and Key
        // card again: the line keeps the child pass.
        [Fact]
        public void KeyCardAfterTheChildPassKeepsTheChildPass()
        {
            string[] rows = { "ProductType (CompanyCode, Code, Label) VALUES ('1', 'CDKP', 'Key card passes')",
                "CustomerType (CompanyCode, Code, Label) VALUES ('1', 'CDKA', 'Adult')",
                "CustomerType (CompanyCode, Code, Label) VALUES ('1', 'CDKC', 'Child')",
                "Unit (CompanyCode, Code, Label, RefUnit, NumberOfRefUnit) VALUES ('1', 'CDKU', 'Day', " + (int)GData.GDeclaration.ERefUnit.ERUDay + ", 1)",
                "Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code) VALUES ('1', 'CDKAD', 1, 1, 'Key card pass Adult Day', '1', 'CDKP', '1', 'CDKA', '1', 'CDKU')",
                "Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code) VALUES ('1', 'CDKCD', 1, 1, 'Key card pass Child Day', '1', 'CDKP', '1', 'CDKC', '1', 'CDKU')",
                "ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid) VALUES ('1', '1', 'GESKI', '1', 'CDKAD', 1, 1, 1)",
                "ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid) VALUES ('1', '1', 'GESKI', '1', 'CDKCD', 1, 1, 1)",
                "Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) VALUES ('1', '1', 'CDS', '1', 'CDKAD', 1, '1', 'CDC', 0, 'CDP', '1', '978', 39.5)",
                "Price (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_Cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price) VALUES ('1', '1', 'CDS', '1', 'CDKCD', 1, '1', 'CDC', 0, 'CDP', '1', '978', 19.75)" };
            string[] owned = { "ProductType WHERE Code='CDKP'", "CustomerType WHERE Code IN ('CDKA', 'CDKC')", "Unit WHERE Code='CDKU'", "Ticket WHERE Code IN ('CDKAD', 'CDKCD')",
                "ParamTicket WHERE Ticket_Code IN ('CDKAD', 'CDKCD')", "Price WHERE Ticket_Code IN ('CDKAD', 'CDKCD')" };
            foreach (string row in rows) CashDeskFixture.Exec("GData", "INSERT INTO " + row);
            try
            {
                OnShippedPads((shift, manager, pad) =>
                {
                    var context = (Torvozo.CashDeskApplication.Context)typeof(Torvozo.CashDeskApplication.CashDeskWindowManager)
                        .GetField("_currentContext", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(manager);
                    ChooseProduct(pad, "Key card pass Child Day");
                    Assert.Equal("Key card pass Child Day", manager.CurrentOperationData2ndLine.Text);

                    Click(pad, "Key card");

                    Assert.False(string.IsNullOrEmpty(context.ProductOperation.DataCarrierId));
                    Assert.Equal("1|CDKCD|1", context.ProductOperation.ProductId);
                    Assert.Equal("Key card pass Child Day", manager.CurrentOperationData2ndLine.Text);
                    Assert.Equal("19.75 €", manager.CurrentOperationUnitPrice.Text);
                    Click(pad, "Key card");
                    Assert.Equal("1|CDKCD|1", context.ProductOperation.ProductId);
                });
            }
            finally
            {
                foreach (string t in owned) CashDeskFixture.Exec("GData", "DELETE FROM " + t);
            }
        }
    }
}
