using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace CashDesk.Tests
{
    // The shift's closing from the sales screen and its history (the fixture and helpers of CashDeskTests).
    public partial class CashDeskTests
    {
        // The sales screen of a cashier on a main pad of one button of that action (its text the
        // action's), which the test clicks once it has set its windows' answers.
        void OnPad(string cashier, string action, Action<LoginView, ShiftView, Torvozo.CashDeskApplication.CashDeskWindowManager> use)
        {
            LoginView login;
            Login(cashier, out login);
            ShiftView shift = ShiftServiceManager.MyInstance.GetCurrentShift(login) ?? ShiftServiceManager.MyInstance.CreateShift(login);
            var pad = new GData.GActionPad();
            pad.CompanyCode.Value = "1";
            pad.Code.Value = "CDPAD";
            pad.Label.Value = "Shift";
            pad.XMLDescription = "<?xml version=\"1.0\" encoding=\"utf-8\"?><MyXaml xmlns:def=\"Definition\" xmlns:ref=\"Reference\" xmlns:torvozo=\"TorvoZo.Windows.Forms\" xmlns=\"System.Windows.Forms\">" +
                "<torvozo:ActionPadContents def:Name=\"theContents\" Version=\"02.00.00\"><Panels><String>CDPAD</String></Panels></torvozo:ActionPadContents>" +
                "<torvozo:ActionPadPanel def:Name=\"CDPAD\" Size=\"600,400\"><torvozo:ActionPadEventDispatcher def:Name=\"ActionPadEventDispatcher\" /><Controls>" +
                "<torvozo:ActionButton def:Name=\"actionButton1\" Location=\"6,6\" Size=\"112,72\" Text=\"" + action + "\" TabIndex=\"0\"><UserTagTable>" +
                "<StringDictionaryEntry Key=\"actionid;" + action + ";0;5f0c2a6e\" Value=\"\" /></UserTagTable></torvozo:ActionButton></Controls>" +
                "<torvozo:ActionButton ref:Name=\"actionButton1\" Click=\"{ActionPadEventDispatcher.Button_Clicked}\" /></torvozo:ActionPadPanel></MyXaml>";
            string preferences = Path.Combine(F.Root, "LocalIni", "S1", "GUISale", "1");
            Directory.CreateDirectory(preferences);
            File.WriteAllText(Path.Combine(preferences, "GUISale.ini"), "[DefaultPads]\r\nCashDesk=CDPAD\r\n");
            try
            {
                Assert.True(pad.Update(true));
                using (var manager = new Torvozo.CashDeskApplication.CashDeskWindowManager(login, shift))
                using (var form = new Form())
                {
                    form.Controls.Add(manager.CashDeskPad);
                    form.Show();
                    use(login, shift, manager);
                }
            }
            finally
            {
                File.Delete(Path.Combine(preferences, "GUISale.ini"));
                CashDeskFixture.Exec("GData", "DELETE FROM ActionPad WHERE Code='CDPAD'");
            }
        }

        // Presses, in the dialogs the cash desk opens from now on, the buttons of these texts, one
        // after the other.
        static Timer Answer(params string[] buttons)
        {
            var pending = new Queue<string>(buttons);
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (Form dialog in Application.OpenForms.Cast<Form>().ToList())
                {
                    Button button = dialog.Controls.OfType<Button>().FirstOrDefault(b => pending.Count > 0 && b.Text == pending.Peek());
                    if (button == null) continue;
                    pending.Dequeue();
                    if (pending.Count == 0) timer.Stop();
                    button.PerformClick();
                    return;
                }
            };
            timer.Start();
            return timer;
        }

        static string Text049(int number)
        {
            return Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText("Torvozo.CashDeskApplication.mdb", 0, number);
        }

        // The close shift button of a cashier whose profile holds the sale: the window asks how to
        // leave, its "close the shift" takes the accounting date chosen and, once confirmed, stops
        // the shift in GSale and hands it with its sale and payments to the accounting.
        [Fact]
        public void TheCloseShiftButtonClosesTheShiftOnTheChosenAccountingDate()
        {
            CashDeskFixture.Exec("GData", "INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'CDSHIFT', 'Shift')");
            CashDeskFixture.Exec("GData", "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'CDSHIFT', 'SSale')");
            CashDeskFixture.Exec("GData", "INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'CDSHIFT', 'Sam', 'Hift', 1, '1', 'CDSHIFT')");
            try
            {
                OnPad("CDSHIFT", "closeshift", (login, shift, manager) =>
                {
                    TransactionView transaction = Sell(login, shift);
                    Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);
                    var button = (TorvoZo.Windows.Forms.ActionButton)manager.CashDeskPad.CurrentPanel.Controls["actionButton1"];
                    Assert.True(button.Enabled);
                    var messages = new List<string>();
                    manager.StandardMessageBoxRequired += (s, e) => { messages.Add(e.Parameters.Text); e.Handled = true; };
                    manager.SecondaryWindowRequired += (s, e) =>
                    {
                        var date = Assert.IsType<Torvozo.CashDeskApplication.AccountingDateSelectionWindowManager>(e.Manager);
                        date.SelectedDateTime = DateTime.Today.AddDays(-1);
                        date.DialogResult = DialogResult.OK;
                    };
                    bool left = false;
                    manager.CloseWindowRequired += (s, e) =>
                    {
                        // As the window's closing asks its manager.
                        using (Answer(Text049(49), Text049(2)))
                            left = manager.FinishProcess();
                    };

                    Click(manager);

                    Assert.True(left);
                    Assert.Contains(Text049(5), messages);
                    Assert.Null(ShiftServiceManager.MyInstance.GetCurrentShift(login));
                    Assert.Equal((int)GSale.GDeclaration.ECashStateStatus.ECSSStop, Convert.ToInt32(CashDeskFixture.Scalar("GSale", "SELECT Status FROM SCashState WHERE InternalRef=?", shift.Id)));
                    Assert.Equal(DateTime.Today.AddDays(-1), Convert.ToDateTime(CashDeskFixture.Scalar("GAccount1", "SELECT AccountingDate FROM CashState WHERE InternalRef=?", shift.Id)));
                    Assert.Equal(60.0, Convert.ToDouble(CashDeskFixture.Scalar("GAccount1", "SELECT SUM(Amount) FROM SaleOperation WHERE CashState_InternalRef=?", shift.Id)));
                    // Its payments too, by payment type (the card's 20, the cash's 50 less the change of 10), where the invoicing reads them.
                    Assert.Equal(20.0, Convert.ToDouble(CashDeskFixture.Scalar("GAccount1", "SELECT SUM(Amount+Difference) FROM PaymentOperation WHERE CashState_InternalRef=? AND PaymentTypeCode='CDCB'", shift.Id)));
                    Assert.Equal(40.0, Convert.ToDouble(CashDeskFixture.Scalar("GAccount1", "SELECT SUM(Amount+Difference) FROM PaymentOperation WHERE CashState_InternalRef=? AND PaymentTypeCode='CDCA'", shift.Id)));
                });
            }
            finally
            {
                foreach (string t in new[] { "Cashier WHERE Code='CDSHIFT'", "ProfileService WHERE Profile_Code='CDSHIFT'", "Profile WHERE Code='CDSHIFT'" })
                    CashDeskFixture.Exec("GData", "DELETE FROM " + t);
            }
        }

        // The close shift button's date window is the shift closing's: its title, hint and header
        // are the shift closing's texts (domain 30), not the plain date window's.
        [Fact]
        public void TheCloseShiftDateWindowShowsTheShiftClosingTexts()
        {
            CashDeskFixture.Exec("GData", "INSERT INTO Profile (CompanyCode, Code, Label) VALUES ('1', 'CDCLOSE', 'Close')");
            CashDeskFixture.Exec("GData", "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES ('1', 'CDCLOSE', 'SSale')");
            CashDeskFixture.Exec("GData", "INSERT INTO Cashier (CompanyCode, Code, Name, Surname, Valid, Profile_CompanyCode, Profile_Code) VALUES ('1', 'CDCLOSE', 'Cleo', 'Close', 1, '1', 'CDCLOSE')");
            try
            {
                OnPad("CDCLOSE", "closeshift", (login, shift, manager) =>
                {
                    string[] texts = null;
                    manager.SecondaryWindowRequired += (s, e) =>
                    {
                        var date = Assert.IsType<Torvozo.CashDeskApplication.AccountingDateSelectionWindowManager>(e.Manager);
                        texts = new[] { date.TitleText, date.DefinitionText, date.GroupBoxHeader };
                        date.DialogResult = DialogResult.Cancel;
                    };
                    manager.CloseWindowRequired += (s, e) =>
                    {
                        using (Answer(Text049(49)))
                            manager.FinishProcess();
                    };

                    Click(manager);

                    Assert.Equal(new[] { 10, 13, 16 }.Select(n => Torvozo.Internationalization.LocalizedText.MyInstance.GetLocalizedText("Torvozo.CashDeskApplication.mdb", 30, n)), texts);
                });
            }
            finally
            {
                foreach (string t in new[] { "Cashier WHERE Code='CDCLOSE'", "ProfileService WHERE Profile_Code='CDCLOSE'", "Profile WHERE Code='CDCLOSE'" })
                    CashDeskFixture.Exec("GData", "DELETE FROM " + t);
            }
        }

        // A cashier whose profile lacks the sale can't close the shift: its button stays disabled.
        [Fact]
        public void TheCloseShiftButtonIsRefusedWithoutTheSaleInTheProfile()
        {
            OnPad("CDCRM", "closeshift", (login, shift, manager) =>
            {
                bool asked = false;
                manager.CloseWindowRequired += (s, e) => asked = true;

                Click(manager);

                Assert.False(((TorvoZo.Windows.Forms.ActionButton)manager.CashDeskPad.CurrentPanel.Controls["actionButton1"]).Enabled);
                Assert.False(asked);
                Assert.NotNull(ShiftServiceManager.MyInstance.GetCurrentShift(login));
            });
        }

        // The sales screen's Reports action opens the reports window on CashChange: its pad (the one
        // [DefaultPads] Report names) offers the shift report on a button of no action.
        [Fact]
        public void TheReportsWindowOffersTheShiftReportOnItsPad()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            var pad = new GData.GActionPad();
            pad.CompanyCode.Value = "1";
            pad.Code.Value = "CDREP";
            pad.Label.Value = "Reports";
            pad.XMLDescription = "<?xml version=\"1.0\" encoding=\"utf-8\"?><MyXaml xmlns:def=\"Definition\" xmlns:ref=\"Reference\" xmlns:torvozo=\"TorvoZo.Windows.Forms\" xmlns=\"System.Windows.Forms\">" +
                "<torvozo:ActionPadContents def:Name=\"theContents\" Version=\"02.00.00\"><Panels><String>CDREP</String></Panels></torvozo:ActionPadContents>" +
                "<torvozo:ActionPadPanel def:Name=\"CDREP\" Size=\"586,152\"><torvozo:ActionPadEventDispatcher def:Name=\"ActionPadEventDispatcher\" /><Controls>" +
                "<torvozo:ActionButton def:Name=\"report1\" Location=\"6,6\" Size=\"138,66\" Text=\"\" TabIndex=\"0\"><UserTagTable>" +
                "<StringDictionaryEntry Key=\"actionid;none;0;7a1c3b01\" Value=\"\" /></UserTagTable></torvozo:ActionButton></Controls>" +
                "<torvozo:ActionButton ref:Name=\"report1\" Click=\"{ActionPadEventDispatcher.Button_Clicked}\" /></torvozo:ActionPadPanel></MyXaml>";
            string preferences = Path.Combine(F.Root, "LocalIni", "S1", "GUISale", "1");
            Directory.CreateDirectory(preferences);
            File.WriteAllText(Path.Combine(preferences, "GUISale.ini"), "[DefaultPads]\r\nReport=CDREP\r\n");
            try
            {
                Assert.True(pad.Update(true));
                using (var manager = new Torvozo.CashDeskApplication.ReportsWindowManager(new Torvozo.CashDeskApplication.Context(login, shift, null, null), ReportTypeEnum.CashChange))
                {
                    var button = (TorvoZo.Windows.Forms.ActionButton)manager.ReportsPad.CurrentPanel.Controls["report1"];
                    Assert.Equal(ReportServiceManager.MyInstance.GetReports(login, shift, ReportTypeEnum.ShiftReport)[0].StringRepresentation, button.Text);
                    Assert.True(button.Enabled);
                }
            }
            finally
            {
                File.Delete(Path.Combine(preferences, "GUISale.ini"));
                CashDeskFixture.Exec("GData", "DELETE FROM ActionPad WHERE Code='CDREP'");
            }
        }

        // The history window groups the shift's rows by transaction under their labels: a sale's
        // (its number, time and amount) and money put in (labelled as a sale, with its comment).
        [Fact]
        public void TheShiftHistoryShowsItsSalesAndMovementsUnderTheirLabels()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);
            Assert.True(TransactionServiceManager.MyInstance.CloseTransaction(login, shift, transaction).Value);
            var movement = new MoneyMovementView("1|", DateTime.Now, 100m, MoneyMovementTypeEnum.InPayment) { Comment = "Float" };
            Assert.True(MoneyServiceManager.MyInstance.AddMoneyMovement(login, shift, movement).Value);

            using (var manager = new Torvozo.CashDeskApplication.ShiftHistoryWindowManager(new Torvozo.CashDeskApplication.Context(login, shift, null, null)))
            using (var form = new Torvozo.CashDeskPresentationLayer.FormShiftHistory(manager))
            {
                form.Show();
                var view = (DevExpress.XtraGrid.Views.Grid.GridView)typeof(Torvozo.CashDeskPresentationLayer.FormShiftHistory)
                    .GetField("gridView", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(form);
                var labels = new List<string>();
                for (int handle = -1; view.IsGroupRow(handle); handle--) labels.Add(view.GetGroupRowDisplayText(handle));

                Assert.Equal(2, labels.Count);
                Assert.Contains(labels, l => l.StartsWith(transaction.TransactionNumber + " - ") && l.EndsWith(" - 60.00 €"));
                Assert.Contains(labels, l => l.EndsWith(" - Float - 100.00 €"));
                Assert.DoesNotContain(labels, l => l.Contains("#@#"));
            }
        }
    }
}
