using System.Reflection;
using System.Windows.Forms;
using GBasic;
using Xunit;

namespace CheckAccount.Tests
{
    // Both jobs of frmMain, run as its buttons run them, on the databases made by db/setup.
    public class CheckAccountTests
    {
        static CheckAccountTests()
        {
            // The program's own start: version check from GBasic.ini, then GB.Init.
            Assert.True((bool)typeof(Program).GetMethod("InitUI", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null));
        }

        static void Exec(string dsn, params string[] queries)
        {
            var mdb = new GMDB();
            Assert.True(mdb.Init(dsn));
            foreach (var q in queries) Assert.True(mdb.ExecuteQuery(q));
            mdb.Dispose();
        }

        static T Field<T>(Form f, string name) => (T)f.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f);

        static void Click(Form f, string handler) =>
            f.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new object[] { null, System.EventArgs.Empty });

        [Fact]
        public void AccountingDaysShowTheGapInRed()
        {
            // Day 2 has one row without the valid flag (64) between validated days 1 and 3; day 4 is the open day.
            Exec("GAccount1", "DELETE FROM CashState",
                "INSERT INTO CashState (AccountingDate, CashDeskCode, Status) VALUES ('2026-12-01','C1',64), ('2026-12-02','C1',0), ('2026-12-02','C2',64), ('2026-12-03','C1',64), ('2026-12-04','C1',1)");
            using (var form = new frmMain())
            {
                Click(form, "cmdCheckAccount_Click");
                var box = Field<RichTextBox>(form, "txtDays");
                var gap = new System.DateTime(2026, 12, 2).ToShortDateString();
                Assert.Equal(4, box.Lines.Length - 1);
                Assert.EndsWith(gap, Field<Label>(form, "lblValidationCompta").Text);
                box.Select(box.Text.IndexOf(gap), 1);
                Assert.Equal(System.Drawing.Color.Red.ToArgb(), box.SelectionColor.ToArgb());
                Assert.Contains("NON VALID", box.Lines[3]);
            }
        }

        [Fact]
        public void OpenShiftsAreListed()
        {
            Exec("GSale", "DELETE FROM SOperation", "DELETE FROM SCashState",
                "INSERT INTO SCashState (UserCode, CashDeskCode, CashDeskModelCode, PositionNumber, CreationDate, AccountingDate, Status, InternalRef) VALUES ('U1','C2','M',3,'2026-12-14 08:00','2026-12-14',1,'T1'), ('U2','C1','M',1,'2026-12-13 08:00','2026-12-13',2,'T2')");
            using (var form = new frmMain())
            {
                Click(form, "cmdCheckOpenShifts_Click");
                Assert.StartsWith("U1-M-C2-3 ", Field<RichTextBox>(form, "txtShifts").Text);
                Assert.Equal("Positions ouvertes : 1", Field<Label>(form, "lblCheckOpenShifts").Text);
            }
        }

        [Fact]
        public void CopyFromAnEmptyBoxDoesNothing()
        {
            // The boxes' "Copier" menu, before any check has filled them.
            using (var form = new frmMain())
                Field<RichTextBox>(form, "txtDays").ContextMenuStrip.Items[0].PerformClick();
        }
    }
}
