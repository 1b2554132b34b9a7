using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Torvozo.CashDeskServices;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace CashDesk.Tests
{
    // The sales screen's connection area and supervisor mode (the fixture and helpers of CashDeskTests).
    public partial class CashDeskTests
    {
        // The connection area's second line (the cashier's name) is read again on each refresh.
        [Fact]
        public void TheConnectionLineShowsTheCashiersNameOnceOnEveryRefresh()
        {
            OnMainPad("new_b2ccustomer", (login, manager) =>
            {
                Assert.Equal(new[] { "Clara", "Clara" }, new[] { manager.Connection2ndLine.Text, manager.Connection2ndLine.Text });
            });
        }

        // The supervisor button: a supervisor whose login window has let him in (behind the lock key)
        // but who has no shift open at this desk is refused, and the screen stays the cashier's.
        [Fact]
        public void ASupervisorWithoutAShiftAtTheDeskLeavesTheScreenToTheCashier()
        {
            OnPad("CD" + (DateTime.Now.Ticks % 100000000), "switchloginmodesupervisor", (login, shift, manager) =>
            {
                LoginView supervisor;
                Login("CDS" + (DateTime.Now.Ticks % 10000000), out supervisor);
                supervisor.LoginMode = LoginModeEnum.Supervisor;
                var messages = new List<string>();
                manager.StandardMessageBoxRequired += (s, e) => { messages.Add(e.Parameters.Text); e.Handled = true; };
                manager.SecondaryWindowRequired += (s, e) =>
                {
                    var window = Assert.IsType<Torvozo.CashDeskApplication.LoginWindowManager>(e.Manager);
                    typeof(Torvozo.CashDeskApplication.LoginWindowManager).GetProperty("ValidatedLogin").SetValue(window, supervisor);
                    window.DialogResult = DialogResult.OK;
                };

                Click(manager);

                Assert.Single(messages);
                var context = (Torvozo.CashDeskApplication.Context)typeof(Torvozo.CashDeskApplication.CashDeskWindowManager)
                    .GetField("_currentContext", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(manager);
                Assert.Same(login, context.Login);
            });
        }
    }
}
