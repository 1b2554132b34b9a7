using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace CashDesk.Tests
{
    public partial class CashDeskTests
    {
        // A refused login (an unknown cashier) in the cash desk's login window, shown as CashDeskLoader
        // shows it: the refusal's message is shown and the window stays open for another try.
        [Fact]
        public void ARefusedLoginKeepsTheLoginWindowOpenWithItsMessage()
        {
            Assert.True(F.Started.Value, F.Started.Message);
            var messages = new List<string>();
            bool openAfterRefusal = false;
            using (var manager = new Torvozo.CashDeskApplication.LoginWindowManager(null, null, Torvozo.CashDeskApplication.LoginWindowManager.LoginWindowManagerUsageEnum.NormalLogin))
            using (var window = new Torvozo.CashDeskPresentationLayer.FormLogin(manager))
            using (var typing = new Timer { Interval = 200 })
            using (var answering = new Timer { Interval = 100 })
            using (var giveUp = new Timer { Interval = 20000 })
            {
                // The message box (Mono's MessageBoxForm) is read and answered.
                answering.Tick += (sender, e) =>
                {
                    foreach (Form form in Application.OpenForms)
                    {
                        if (form.GetType().Name != "MessageBoxForm") continue;
                        messages.Add((string)form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form));
                        form.Close();
                        return;
                    }
                };
                typing.Tick += (sender, e) =>
                {
                    typing.Stop();
                    window.Controls.Find("textBoxUser", true)[0].Text = "NOBODY";
                    window.Controls.Find("textBoxUserPassword", true)[0].Text = "secret";
                    ((Button)window.Controls.Find("buttonOK", true)[0]).PerformClick();
                    openAfterRefusal = !window.IsDisposed && window.Visible;
                    if (!window.IsDisposed) ((Button)window.Controls.Find("buttonCancel", true)[0]).PerformClick();
                };
                giveUp.Tick += (sender, e) => { if (!window.IsDisposed) window.Dispose(); };
                answering.Start();
                typing.Start();
                giveUp.Start();

                Application.Run(window);
            }

            Assert.True(openAfterRefusal);
            Assert.Equal(new[] { "The user is not valid." }, messages);
        }
    }
}
