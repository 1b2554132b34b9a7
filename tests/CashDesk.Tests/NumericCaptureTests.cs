using System.Linq;
using System.Windows.Forms;
using Torvozo.PresentationLayer;
using Xunit;

namespace CashDesk.Tests
{
    public class NumericCaptureTests
    {
        // A number beyond the decimal range typed into a numeric field, as the CRM's generic
        // displayer (ControlNumeric) and an additional data's numeric attribute (ControlNumericData)
        // show one, is not taken: the field's value stays.
        [Fact]
        public void ANumberBeyondTheDecimalRangeIsNotTaken()
        {
            var displayed = new NumericControlManager("Persons", 2m, true, false, "N", 0m, 100m, false, false);
            var attribute = new NumericDataControlManager("Persons", 2m, false, false, false, false, 0m, 100m);
            using (Control numeric = new ControlNumeric(displayed))
            using (Control numericData = new ControlNumericData(attribute))
            {
                Box(numeric).Text = new string('9', 30);
                Box(numericData).Text = new string('9', 30);
            }
            Assert.Equal(2m, displayed.Value);
            Assert.Equal(2m, attribute.Value);
        }

        // The keypad's back space key (U+0008, the char that an EmulateKeyPress button of that
        // reference sends) deletes the last character of a text being typed.
        [Fact]
        public void TheBackSpaceKeyDeletesTheLastCharacterOfAText()
        {
            char backSpace = Torvozo.CashDeskApplication.HelperClass.GetCharFromReferenceId("U+0008");

            Assert.Equal("Smit", Torvozo.CashDeskApplication.HelperClass.HandleCharForStrings(backSpace, "Smith", true));
        }

        static TorvoZo.Windows.Forms.NumericBox Box(Control control)
        {
            return control as TorvoZo.Windows.Forms.NumericBox ?? control.Controls.Cast<Control>().Select(Box).FirstOrDefault(b => b != null);
        }
    }
}
