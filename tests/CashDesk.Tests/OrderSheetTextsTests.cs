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
        // The order list of the Orders button (New_Order), its Add menu's Order: the menu's entries and the
        // sheet's tabs, boxes, labels and check boxes read as words, none as a catalogue key ("3 5").
        [Fact]
        public void TheOrderSheetOpenedFromTheCashDeskShowsNoCatalogueKey()
        {
            var key = new Regex(@"^\d+ \d+:?$");
            var menu = new List<string>();
            var sheetTexts = new List<string>();
            // A cashier whose profile may make orders, as GuiData's profile and user editors make them.
            CashDeskFixture.Exec("GData", "INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'CDORD', 'Orders')");
            foreach (string service in new[] { "SCRMClientManagement", "SCRMOrderManagement", "SCRMOMCreateUpdateTicket" })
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
                                sheetTexts.AddRange(Controls(sheet).Where(c => c is Label || c is TabPage || c is GroupBox || c is CheckBox).Select(c => c.Text.Trim()));
                                using (Answer("No"))
                                {
                                    try { ((Button)sheet.Controls.Find("buttonCancel", true)[0]).PerformClick(); }
                                    catch (Exception ex) { thrown = ex; }
                                }
                                if (!sheet.IsDisposed) sheet.Hide();
                            };
                            add.Tick += (s, t) =>
                            {
                                add.Stop();
                                var list = Application.OpenForms.Cast<Form>().Last();
                                var items = ToolStrips(list).SelectMany(b => b.Items.OfType<ToolStripSplitButton>()).Where(b => b.Name == "buttonAddSplit").SelectMany(b => b.DropDownItems.Cast<ToolStripItem>()).ToList();
                                menu.AddRange(items.Select(i => i.Text));
                                sheetTimer.Start();
                                try { items.First().PerformClick(); list.Close(); }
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

            Assert.Equal(new[] { "Order", "Order payment" }, menu);
            Assert.Contains("Customer:", sheetTexts);
            Assert.Contains("Delivery date unknown", sheetTexts);
            Assert.Empty(sheetTexts.Where(t => key.IsMatch(t)));
        }
    }
}
