using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Xunit;

namespace CashDesk.Tests
{
    // The CRM's order sheet as the sales screen opens it (the fixture and helpers of CashDeskTests).
    public partial class CashDeskTests
    {
        // The order list of the Orders button (New_Order) of a cashier whose profile may make orders and
        // payments, as GuiData's profile and user editors make them; its Add menu's entries go into menu,
        // and its entry of that text (Order, Order payment) opens the sheet handed to the test, then
        // closed with Cancel if still open.
        void OnNewOrderSheet(List<string> menu, Action<Torvozo.CashDeskServices.LoginView, TorvoZo.Windows.Forms.PropertySheetForm> use, string entry = "Order")
        {
            CashDeskFixture.Exec("GData", "INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'CDORD', 'Orders')");
            foreach (string service in new[] { "SCRMClientManagement", "SCRMOrderManagement", "SCRMOMCreateUpdateTicket", "SCRMOMCreateUpdatePayment" })
                CashDeskFixture.Exec("GData", "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'CDORD', ?)", service);
            CashDeskFixture.Exec("GData", "INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'CDORD', 'Olga', 'Ordo', 1, '1', 'CDORD')");
            try
            {
                InDallaBex(() => OnPad("CDORD", "new_order", (login, shift, manager) =>
                {
                    Exception thrown = null;
                    manager.SecondaryWindowRequired += (sender, e) =>
                    {
                        using (var sheetTimer = new Timer { Interval = 200 })
                        using (var add = new Timer { Interval = 200 })
                        {
                            sheetTimer.Tick += (s, t) =>
                            {
                                var sheet = Application.OpenForms.OfType<TorvoZo.Windows.Forms.PropertySheetForm>().FirstOrDefault();
                                if (sheet == null) return;
                                sheetTimer.Stop();
                                try { use(login, sheet); }
                                catch (Exception ex) { thrown = ex; }
                                // Also after a failed check, so that no question of the sheet waits.
                                try
                                {
                                    if (!sheet.IsDisposed && sheet.Visible)
                                        using (Answer("No")) ((Button)sheet.Controls.Find("buttonCancel", true)[0]).PerformClick();
                                }
                                catch (Exception ex) { thrown = thrown ?? ex; }
                                if (!sheet.IsDisposed) sheet.Hide();
                            };
                            add.Tick += (s, t) =>
                            {
                                add.Stop();
                                var list = Application.OpenForms.Cast<Form>().Last();
                                var items = ToolStrips(list).SelectMany(b => b.Items.OfType<ToolStripSplitButton>()).Where(b => b.Name == "buttonAddSplit").SelectMany(b => b.DropDownItems.Cast<ToolStripItem>()).ToList();
                                menu.AddRange(items.Select(i => i.Text));
                                sheetTimer.Start();
                                try { items.First(i => i.Text == entry).PerformClick(); list.Close(); }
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
                }));
            }
            finally
            {
                foreach (string t in new[] { "Cashier", "Profile" }) CashDeskFixture.Exec("GData", "DELETE FROM " + t + " WHERE Code='CDORD'");
                CashDeskFixture.Exec("GData", "DELETE FROM ProfileService WHERE Profile_Code='CDORD'");
            }
        }

        // The order sheet's tabs, boxes, labels and check boxes read as words, none as a catalogue key ("3 5").
        [Fact]
        public void TheOrderSheetOpenedFromTheCashDeskShowsNoCatalogueKey()
        {
            var key = new Regex(@"^\d+ \d+:?$");
            var menu = new List<string>();
            var sheetTexts = new List<string>();

            OnNewOrderSheet(menu, (login, sheet) => sheetTexts.AddRange(Controls(sheet).Where(c => c is Label || c is TabPage || c is GroupBox || c is CheckBox).Select(c => c.Text.Trim())));

            Assert.Equal(new[] { "Order", "Order payment" }, menu);
            Assert.Contains("Customer:", sheetTexts);
            Assert.Contains("Delivery date unknown", sheetTexts);
            Assert.Empty(sheetTexts.Where(t => key.IsMatch(t)));
        }

        // The sheet's company follows its customer (the order service's company list): a member's
        // company, then none once the customer is changed to one of none, and the order is stored so.
        [Fact]
        public void TheOrderSheetsCompanyFollowsItsCustomer()
        {
            CashDeskFixture.Exec("GData", "INSERT INTO ContractCustomer (CompanyCode, Code, Name) VALUES ('1', 'CDB', 'Birch Club')");
            try
            {
                OnNewOrderSheet(new List<string>(), (login, sheet) =>
                {
                    var crm = login.GetServicesLogin();
                    var member = SaveNewCustomer(login, "Birch", "Mia");
                    member.B2BCustomerId = "1|CDB";
                    Assert.True(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.UpdateObject(crm, member).Value);
                    var loner = SaveNewCustomer(login, "Lone", "Lou");
                    var customer = (TorvoZo.Windows.Forms.OneToOneRelation)sheet.Controls.Find("oneToOneB2CCustomer", true)[0];
                    var company = (TorvoZo.Windows.Forms.OneToOneRelation)sheet.Controls.Find("oneToOneRelationB2BCustomer", true)[0];

                    customer.SelectedObject = new TorvoZo.Windows.Forms.OneToOneRelationStruct(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.GetShortView(crm, member.Id));
                    Assert.Equal("Birch Club", company.SelectedObject.ToString());
                    customer.SelectedObject = new TorvoZo.Windows.Forms.OneToOneRelationStruct(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.GetShortView(crm, loner.Id));
                    Assert.Null(company.SelectedObject);
                    ((Button)sheet.Controls.Find("buttonOK", true)[0]).PerformClick();

                    // The customer's orders, as the order list limited to the customer shows them.
                    Torvozo.CRMServices.OrderServiceManager.MyInstance.SetLimitation(crm, new Torvozo.CRMServices.OrderLimitationView(Torvozo.CRMServices.OrderLimitationEnum.B2CCustomer, loner.Id));
                    var order = (string)Assert.Single(Torvozo.CRMServices.OrderServiceManager.MyInstance.GetDataTable(crm, 1).Rows.Cast<System.Data.DataRow>())["Id"];
                    Torvozo.CRMServices.OrderServiceManager.MyInstance.SetLimitation(crm, null);
                    Assert.Null(((Torvozo.CRMServices.OrderView)Torvozo.CRMServices.OrderServiceManager.MyInstance.GetFullView(crm, order)).B2BCustomerId);
                });
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM ContractCustomer WHERE CompanyCode='1' AND Code='CDB'");
            }
        }

        // The payment sheet (the order list's Add, Order payment) of a member offers its company and
        // stores it; the type DEV (currency to select) offers every currency of the company, and 100
        // Swiss francs are stored in francs and as 90 in the main currency, at the rate that GuiData's
        // exchange rate window writes (1 franc = 0.9 euro).
        [Fact]
        public void TheOrderPaymentSheetOffersTheMembersCompanyAndTheTypesCurrencies()
        {
            // The rate as GuiData's exchange rate window saves it.
            GData.GCurrency franc = new GData.GCurrency(), euro = new GData.GCurrency();
            Assert.True(GData.GDGlobal.GD.FindCurrency(new GBasic.GBString("1"), new GBasic.GBString("756"), ref franc) && GData.GDGlobal.GD.FindCurrency(new GBasic.GBString("1"), new GBasic.GBString("978"), ref euro));
            Assert.True(franc.AddLinkExchangeRateIn(euro, new GBasic.GBDouble(0.9), true));
            try
            {
                OnNewOrderSheet(new List<string>(), (login, sheet) =>
                {
                    var crm = login.GetServicesLogin();
                    // The company as the customer list's company sheet saves it (which also copies it into DallaBex's lists).
                    var club = Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.CreateNewB2BCustomer(crm);
                    club.InternalReference = "CDB";
                    club.LastName = "Birch Club";
                    Assert.True(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.UpdateObject(crm, club).Value);
                    var member = SaveNewCustomer(login, "Birch", "Mia");
                    member.B2BCustomerId = "1|CDB";
                    Assert.True(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.UpdateObject(crm, member).Value);
                    Func<string, TorvoZo.Windows.Forms.OneToOneRelation> relation = name => (TorvoZo.Windows.Forms.OneToOneRelation)sheet.Controls.Find(name, true)[0];
                    Func<string, List<TorvoZo.Windows.Forms.OneToOneRelationStruct>> offered = name => Controls(relation(name)).OfType<ComboBox>().Single().Items.Cast<TorvoZo.Windows.Forms.OneToOneRelationStruct>().ToList();
                    Func<TorvoZo.Windows.Forms.OneToOneRelationStruct, string> id = item => ((Torvozo.Services.ShortView)item.RelatedObject).Id;

                    relation("oneToOneB2CCustomer").SelectedObject = new TorvoZo.Windows.Forms.OneToOneRelationStruct(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.GetShortView(crm, member.Id));
                    Assert.Equal(new[] { "1|CDB" }, offered("oneToOneRelationB2BCustomer").Select(id));
                    relation("oneToOneRelationPaymentType").SelectedObject = offered("oneToOneRelationPaymentType").Single(p => id(p) == "1|DEV");
                    Assert.Equal(new[] { "1|756", "1|826", "1|840", "1|978" }, offered("oneToOneRelationCurrency").Select(id).OrderBy(c => c));
                    relation("oneToOneRelationCurrency").SelectedObject = offered("oneToOneRelationCurrency").Single(c => id(c) == "1|756");
                    ((TorvoZo.Windows.Forms.NumericBox)sheet.Controls.Find("numericBoxCurrencyAmount", true)[0]).Value = 100;
                    ((Button)sheet.Controls.Find("buttonOK", true)[0]).PerformClick();

                    // The customer's payment as the order list limited to the customer shows it, read in DallaBex.
                    Torvozo.CRMServices.OrderServiceManager.MyInstance.SetLimitation(crm, new Torvozo.CRMServices.OrderLimitationView(Torvozo.CRMServices.OrderLimitationEnum.B2CCustomer, member.Id));
                    var listed = (string)Assert.Single(Torvozo.CRMServices.OrderServiceManager.MyInstance.GetDataTable(crm, 1).Rows.Cast<System.Data.DataRow>())["Id"];
                    Torvozo.CRMServices.OrderServiceManager.MyInstance.SetLimitation(crm, null);
                    var workTable = DallaBex.GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent;
                    var company = new GBasic.GBString("1");
                    var code = new GBasic.GBString(((Torvozo.CRMServices.OrderPaymentView)Torvozo.CRMServices.OrderServiceManager.MyInstance.GetFullView(crm, listed)).InternalReference);
                    var payment = new DallaBex.GPaymentOrder();
                    Assert.True(payment.Find(ref workTable, ref company, ref code));
                    Assert.Equal("CDB", payment.ContractCustomer_Code.Value.Trim());
                    Assert.Equal("756", payment.CurrencyCode.Value.Trim());
                    Assert.Equal(100.0, Convert.ToDouble(payment.CurrencyAmount.Value));
                    Assert.Equal(90.0, Convert.ToDouble(payment.Amount.Value), 6);
                }, "Order payment");
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM ExchangeRate WHERE CompanyCode='1' AND TCurrency_Code1='756' AND TCurrency_Code2='978'");
                CashDeskFixture.Exec("GData", "DELETE FROM ContractCustomer WHERE CompanyCode='1' AND Code='CDB'");
            }
        }
    }
}
