using System.Windows.Forms;
using TorvoZo.Windows.Forms;
using Xunit;

namespace TorvoZo.Tests
{
    public class SecondaryWindowTests
    {
        private sealed class ShiftWindowManager : SecondaryWindowManager
        {
            public ShiftWindowManager(string title)
            {
                TitleText = title;
            }

            public void AskForDetails(SecondaryWindowManager details)
            {
                OnSecondaryWindowRequired(new SecondaryWindowEventArgs(details));
            }
        }

        /// <summary>
        /// Shows the requested window for its manager, closes it by its first shown validation
        /// button and keeps the result on the manager, as the windows of the suite do.
        /// </summary>
        private static void ShowRequestedWindow(object sender, SecondaryWindowEventArgs e)
        {
            using (SecondaryWindowForm form = new SecondaryWindowForm())
            {
                form.Manager = e.Manager;
                form.Shown += (s, a) =>
                {
                    Assert.Equal(e.Manager.TitleText, form.Text);
                    IButtonControl button = form.AcceptButton ?? form.CancelButton;
                    button.PerformClick();
                };
                e.Manager.DialogResult = form.ShowDialog();
            }
        }

        [Fact]
        public void ASecondaryWindowRequestedAndShown()
        {
            ShiftWindowManager owner = new ShiftWindowManager("Shift");
            SecondaryWindowManager details = new ShiftWindowManager("Shift details");
            owner.SecondaryWindowRequired += ShowRequestedWindow;

            owner.AskForDetails(details);

            Assert.Equal(DialogResult.OK, details.DialogResult);
        }

        [Fact]
        public void AWindowWithOnlyCloseEndsCancelled()
        {
            ShiftWindowManager owner = new ShiftWindowManager("Shift");
            SecondaryWindowManager details = new ShiftWindowManager("Shift history");
            details.ValidationLayout = SecondaryWindowForm.ValidationLayoutEnum.ButtonClose;
            owner.SecondaryWindowRequired += ShowRequestedWindow;

            owner.AskForDetails(details);

            Assert.Equal(DialogResult.Cancel, details.DialogResult);
        }
    }
}
