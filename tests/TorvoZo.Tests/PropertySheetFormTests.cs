using System.IO;
using TorvoZo.Windows.Forms;
using Xunit;

namespace TorvoZo.Tests
{
    public class PropertySheetFormTests
    {
        // A sheet of the suite: read-only or editable, with the help file it names.
        private sealed class Sheet : PropertySheetControl
        {
            private readonly bool _readOnly;
            private readonly string _helpFile;

            public Sheet(bool readOnly, string helpFile)
            {
                _readOnly = readOnly;
                _helpFile = helpFile;
            }

            public override bool IsReadOnly { get { return _readOnly; } }
            public override string HelpFilePath { get { return _helpFile; } }
        }

        // The form first shows a closed shift (read-only), then the open one, whose help file is
        // installed: it is edited with OK, Cancel and Apply, and its help is offered.
        [Fact]
        public void AnEditableSheetWithItsHelpFileGetsItsButtonsAfterAReadOnlyOne()
        {
            string help = Path.GetTempFileName();
            try
            {
                using (var form = new PropertySheetForm())
                {
                    form.PropertySheetControl = new Sheet(true, null);
                    form.PropertySheetControl = new Sheet(false, help);

                    Assert.Equal(SecondaryWindowForm.ValidationButtonsEnum.ButtonOKButtonCancelButtonApply | SecondaryWindowForm.ValidationButtonsEnum.Help, form.ValidationButtons);
                }
            }
            finally
            {
                File.Delete(help);
            }
        }
    }
}
