using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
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

        [Fact]
        public void ASaleOnTheShippedPadsIsPaidInCashWithChangeIntoTheShiftAndPrinted()
        {
            Assert.True(F.Started.Value, F.Started.Message);
            var login = new LoginView { CompanyId = "1" };
            LoginServiceManager.MyInstance.SetLoginAttribute(login, new AttributeView { AttributeTypeId = "UserAttributeType", Value = "CD" + (DateTime.Now.Ticks % 100000000) });
            LoginServiceManager.MyInstance.ValidateLogin(login);
            // What 009 starts once the login has passed the lock key: the catalogue of the company's
            // tickets and the product services of the cash desk.
            // The catalogue lists a ticket with its customer type and validity unit, as GuiData makes it.
            CashDeskFixture.Exec("GData", "INSERT INTO CustomerType (CompanyCode, Code, Label) VALUES ('1', 'CDA', 'Adult')");
            // Its validity unit is two days, which its parameters take (the editor's unit mode).
            CashDeskFixture.Exec("GData", "INSERT INTO Unit (CompanyCode, Code, Label, RefUnit, NumberOfRefUnit) VALUES ('1', 'CDU', 'Two days', ?, 2)", (int)GData.GDeclaration.ERefUnit.ERUDay);
            CashDeskFixture.Exec("GData", "UPDATE Ticket SET CustomerType_CompanyCode='1', CustomerType_Code='CDA', Unit_CompanyCode='1', Unit_Code='CDU' WHERE Code='CDT'");
            CashDeskFixture.Exec("GData", "UPDATE ParamTicket SET ValidityDateType=? WHERE Ticket_Code='CDT'", (int)GData.GDeclaration.EValidityDateMode.EVDMUnit);
            Assert.True(GData.GDGlobal.GD.ExtractAllTicket(new GBasic.GBString("1"), false));
            if (!Torvozo.ConfiguratorServices.ProductServiceManager.MyInstance.RegisteredServices.Contains(GInventoryService.GProductServiceForCashDesk.MyInstance))
            {
                Torvozo.ConfiguratorServices.ProductServiceManager.MyInstance.RegisteredServices.Add(GInventoryService.GProductServiceForCashDesk.MyInstance);
                Torvozo.ConfiguratorServices.ProductServiceManager.MyInstance.RegisteredServices.Add(GInventoryService.GProductService.MyInstance);
            }
            ShiftView shift = ShiftServiceManager.MyInstance.CreateShift(login);
            Assert.True(ShiftServiceManager.MyInstance.OpenShift(login, shift).Value);
            // The fixture's day pass is priced in its price group "Standard" (the cash desk's own
            // preference, not a pad's).
            string preferences = Path.Combine(F.Root, "LocalIni", "S1", "GUISale", "1");
            Directory.CreateDirectory(preferences);
            File.WriteAllText(Path.Combine(preferences, "GUISale.ini"), "[Sale]\r\nDefaultPriceGroup=CDS\r\n");
            try
            {
                using (var manager = new Torvozo.CashDeskApplication.CashDeskWindowManager(login, shift))
                using (var form = new Torvozo.CashDeskPresentationLayer.FormCashDesk(manager))
                using (var payments = new Timer { Interval = 500 })
                {
                    form.Show();
                    Application.DoEvents();
                    TorvoZo.Windows.Forms.ActionPad pad = manager.CashDeskPad;
                    // The product chosen in the catalogue list (modal) that the pad's Products opens:
                    // its row, then OK.
                    var catalogue = new Timer { Interval = 300 };
                    catalogue.Tick += (sender, e) =>
                    {
                        var window = Application.OpenForms.OfType<Torvozo.PresentationLayer.ObjectPadForm>().SingleOrDefault();
                        if (window == null) return;
                        catalogue.Stop();
                        var grid = (DevExpress.XtraGrid.Views.Grid.GridView)Controls(window).OfType<DevExpress.XtraGrid.GridControl>().Single().MainView;
                        int dayPass = Enumerable.Range(0, grid.RowCount).Single(row => (string)grid.GetRowCellValue(row, "Name") == "Day pass");
                        grid.ClearSelection();
                        grid.FocusedRowHandle = dayPass;
                        grid.SelectRow(dayPass);
                        ((Button)window.Controls.Find("buttonOK", true)[0]).PerformClick();
                    };
                    catalogue.Start();
                    Click(pad, "Products");
                    catalogue.Dispose();
                    Assert.Equal("Day pass", manager.CurrentOperationData2ndLine.Text);
                    // Two day passes, then one more, and the selected line (the first) deleted.
                    Click(pad, "2");
                    Click(pad, "Add line");
                    Click(pad, "Add line");
                    Click(pad, "Delete line");

                    // The payments window (modal): 50 in cash, confirmed, the change confirmed, OK.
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
                }
            }
            finally
            {
                GDevice.GTskPrinting.StopTskPrinting();
                File.Delete(Path.Combine(preferences, "GUISale.ini"));
                CashDeskFixture.Exec("GData", "DELETE FROM CustomerType WHERE Code='CDA'");
                CashDeskFixture.Exec("GData", "DELETE FROM Unit WHERE Code='CDU'");
                CashDeskFixture.Exec("GData", "UPDATE ParamTicket SET ValidityDateType=0 WHERE Ticket_Code='CDT'");
            }
        }
    }
}
