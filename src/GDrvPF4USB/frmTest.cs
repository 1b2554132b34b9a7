/*
 * A test window for the printer driver. Each button sends text commands through the driver and
 * reads the ASCII reply, chunk by chunk, until it ends with an "Ok" line, then appends the reply
 * to a read-only text box. SetVerbose runs before every command: it purges the channel and sets
 * sysvar(18) to 10 or 0. A command sequence stops at the first step that fails. Print Image gets
 * the printer's image list, then opens frmPrintImage with PrintImage as its callback.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Text;

namespace GDrvPF4USB
{
    public partial class frmTest : Form
    {
        #region Fields

        /// <summary>
        /// Only the constructor that takes a driver sets this; LoadMessages and every test read
        /// through it.
        /// </summary>
        F4UsbPrinterDriver _printerDriver;

        #endregion

        #region Messagges

        /// <summary>
        /// FindMsg passes each value as the message index in group 0, so renumbering changes which
        /// text is shown.
        /// </summary>
        enum MsgEnum
        {
            Title = 0,
            cmdPrinterInfo = 1,
            cmdSendCommand = 2,
            cmdPrintSample = 3,
            cmdPrintImage = 4,
            cmdLoadFile = 5,
            errSendCommand = 6,
        };

        /// <summary>
        /// Chooses whether the trailing "Ok" line is kept in or removed from the displayed reply.
        /// </summary>
        enum SendCommandFlags
        {
            WaitAnswerKeepOK = 0,
            WaitAnswerSuppressOK = 1,
        };

        private string FindMsg(MsgEnum msg)
        {
            return GGlobal.MMessage.FindMessage(0, (int)msg);
        }

        #endregion

        #region Constructors and Destructor

        public frmTest()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Chains to this() so the controls exist before the driver is stored.
        /// </summary>
        public frmTest(F4UsbPrinterDriver printerDriver) : this()
        {
            _printerDriver = printerDriver;
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();    // close this window
        }

        private void frmTest_Load(object sender, EventArgs e)
        {
            LoadMessages();
        }

        private void LoadMessages()
        {
            // The title joins the printer type label with the localized title text.
            Text = _printerDriver.Printer.PrinterType.Label + " - " + FindMsg(MsgEnum.Title);
            cmdLoadFile.Text = FindMsg(MsgEnum.cmdLoadFile);
            cmdPrinterInfo.Text = FindMsg(MsgEnum.cmdPrinterInfo);
            cmdPrintSample.Text = FindMsg(MsgEnum.cmdPrintSample);
            cmdPrintImage.Text = FindMsg(MsgEnum.cmdPrintImage);
            cmdSendCommand.Text = FindMsg(MsgEnum.cmdSendCommand);
            cmdClose.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose);
            cmdClear.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear);
        }

        #endregion

        #region Tests

        private void cmdLoadFile_Click(object sender, EventArgs e)
        {
            // Sends sysvar(18)=0 without reading a reply, and stops here if the command cannot be
            // sent.
            if (!SetVerbose(false))
                return;

            // select file name
            OpenFileDialog dlg = new OpenFileDialog();
            if (dlg.ShowDialog() != DialogResult.OK)
                return;

            // set waitcursor and clear display during the process
            Cursor = this.Cursor = Cursors.WaitCursor;
            ClearDisplay();

            // A load failure is shown and clears this flag, so the "Files" listing below is
            // skipped.
            bool loaded = true;
            try
            {
                _printerDriver.LoadFileIntoPrinter(dlg.FileName);
            }
            catch (Exception ex)
            {
                // show the error and skip file dir read command
                MessageBox.Show(ex.Message);
                loaded = false;
            }

            if (loaded)
                SendCommandWaitAnswer("Files");

            // Load exceptions are caught above, so the cursor is always restored here.
            Cursor = this.Cursor = Cursors.Default;
        }

        private void cmdPrinterInfo_Click(object sender, EventArgs e)
        {
            // The using block restores the cursor even on the early returns below.
            using (new WaitCursor(this))
            {
                ClearDisplay();
                // Sends ?version$(0), (1) and (2) in turn, and stops at the first one that fails.
                for (int i = 0; i < 3; i++)
                {
                    if (!SendCommandWaitAnswer("?version$({0})", i))     // -> Firmware Version
                        return;
                }

                if (!SendCommandWaitAnswer("? functest$(\"head\")"))
                    return;

                Display("");
                // Quotes the driver's communication channel value inside the Setup Write command.
                SendCommandWaitAnswer("Setup Write \"" + _printerDriver.PrinterCommChannel + "\"");

                Display("");
                SendCommandWaitAnswer("Files");                      // -> Files

            }
        }

        private void cmdSendCommand_Click(object sender, EventArgs e)
        {
            Cursor = this.Cursor = Cursors.WaitCursor;
            // The typed text is sent as is, not through String.Format, so braces in it are not
            // read as placeholders. The command is echoed and the "Ok" line is kept.
            SendCommand(true, SendCommandFlags.WaitAnswerKeepOK, txtCommand.Text.Trim());
            Cursor = this.Cursor = Cursors.Default;
        }

        private void cmdClear_Click(object sender, EventArgs e)
        {
            ClearDisplay();
        }

        #endregion

        #region Common methods for tests

        /// <summary>
        /// The command is built with String.Format, sent without an echo, and the "Ok" line is
        /// removed from the reply.
        /// </summary>
        private bool SendCommandWaitAnswer(string format, params object[] args)
        {
            return SendCommand(false, SendCommandFlags.WaitAnswerSuppressOK, String.Format(format, args));
        }

        /// <summary>
        /// Order: switch verbose on, optionally echo, send, then read the reply with a 2000 ms read
        /// timeout. Returns false when sending fails or no reply arrives.
        /// </summary>
        private bool SendCommand(bool displayCommand, SendCommandFlags flags, string command)
        {
            if (!SetVerbose(true))
                return false;

            if (displayCommand)
                Display(command);
            if (!_printerDriver.SendCommand(command))
            {
                MessageBox.Show(FindMsg(MsgEnum.errSendCommand), this.Text);
                return false;
            }
            return ReadAllData(2000, flags == SendCommandFlags.WaitAnswerSuppressOK);
        }

        private bool SetVerbose(bool mode)
        {
            // Discards waiting input, so the next read holds only the answer to the command sent
            // here.
            _printerDriver._comm.Purge();

            string command = String.Format("sysvar(18)={0}", mode ? 10 : 0);
            if (!_printerDriver.SendCommand(command))
            {
                MessageBox.Show(FindMsg(MsgEnum.errSendCommand), this.Text);
                return false;
            }
            // When turning verbose off, no reply is read and success means only that the command
            // was sent. When turning it on, the answer is read with a 500 ms timeout and the "Ok"
            // is removed.
            return !mode || ReadAllData(500, true);
        }

        private bool ReadAllData(int timeout, bool bSuppressOK)
        {
            // Returns false only when ReadStringFromDevice got no data at all; an empty reply left
            // after removing "Ok" is treated as success.
            string text = ReadStringFromDevice(timeout, bSuppressOK);
            if (text == null)
                return false;

            // CrLf convert for text box
            text = text.TrimEnd('\n').Replace("\n", "\r\n");
            
            // don't display anything if empty string returned
            if (!String.IsNullOrEmpty(text))
                Display(text);
            return true;
        }

        /// <summary>
        /// Each loop pass appends one chunk and then normalizes the whole text, so a CR/LF pair
        /// split across chunks is still joined. For example, "...\r" followed by "\nOk\r\n" becomes
        /// "...\nOk\n".
        /// </summary>
        private string ReadStringFromDevice(int timeout, bool bSuppressOK)
        {
            string resultText = String.Empty;

            bool success = false;
            do    // read all data in to resultText - as long as they come
            {
                byte[] buf = _printerDriver._comm.ReadData(timeout);
                if (buf != null && buf.Length > 0)
                {
                    resultText += Encoding.ASCII.GetString(buf);
                    resultText = resultText.Replace("\r\n", "\n");
                }
                else
                {
                    // no more data available - may be an error
                    break;
                }

                // Reading stops on a trailing "\nOk\n"; otherwise it continues until a read
                // returns no data.
                if (resultText.EndsWith("\nOk\n"))
                    success = true;

            } while (!success);

            // Replace removes every "\nOk\n" in the text, not only the last one.
            if (success && bSuppressOK)
                resultText = resultText.Replace("\nOk\n", "");

            // Null is returned only when nothing arrived. Text without an "Ok" is returned as
            // received.
            if (String.IsNullOrEmpty(resultText) && !success)
            {
                // there is no any answer
                MessageBox.Show(FindMsg(MsgEnum.errSendCommand), this.Text);
                return null;
            }
            return resultText;
        }

        public void Display(string msg)
        {
            DisplayRaw(msg + "\r\n");
        }

        /// <summary>
        /// Appends by moving the caret to the end and replacing the empty selection, rather than
        /// reassigning Text.
        /// </summary>
        public void DisplayRaw(string msg)
        {
            txtDisplay.SelectionStart = txtDisplay.Text.Length;
            txtDisplay.SelectedText = msg;
        }

        public void ClearDisplay()
        {
            txtDisplay.ResetText();
        }

        public void Display(string format, params object[] args)
        {
            Display(String.Format(format, args));
        }

        /// <summary>
        /// Any cut value other than -1 sends "cut 0 on"; -1 sends "cut off".
        /// </summary>
        private bool SendCutterMode()
        {
            // switch of the cutter mode
            if (_printerDriver.Printer.cut != -1)
            {
                // turn cutter on
                return SendCommandWaitAnswer("cut 0 on");
            }
            else
            {
                // turn cutter off
                return SendCommandWaitAnswer("cut off");
            }
        }

        /// <summary>
        /// Sends y before x, each offset by the printer's dy or dx and multiplied by 8. For
        /// example, dy=2, y=20, dx=1, x=25 gives "pp 176,208".
        /// </summary>
        private bool SendPosition(int x, int y)
        {
            // print position command
            return SendCommandWaitAnswer("pp {0},{1}", (_printerDriver.Printer.dy + y) * 8, (_printerDriver.Printer.dx + x) * 8);
        }

        #endregion

        #region Test 'PrintImage'

        /// <summary>
        /// A null list means a command failed, and nothing is shown; an empty list opens the dialog
        /// with Print disabled.
        /// </summary>
        private void cmdPrintImage_Click(object sender, EventArgs e)
        {
            // on PrintImage
            string[] images = GetImages();
            if (images == null)
                return;

            // show print sample
            frmPrintImage.TestPrintImage(images, PrintImage);
        }

        /// <summary>
        /// Sends the setup commands, position, image and "pf" in order. Returns false at the first
        /// command that fails.
        /// </summary>
        private bool PrintImage(PrintImageParam param)
        {
            if (!SendCutterMode())
                return false;   // any error

            int an = 1, dir = 1;
            // Image names ending in ".2" are sent with an 7 and dir 4; all others use 1 and 1.
            if (param.Image.EndsWith(".2"))
            {
                an = 7;
                dir = 4;
            }

            if (!SendCommandWaitAnswer("cll"))
                return false;   // any error

            // turn clip mode ON
            if (!SendCommandWaitAnswer("clip on"))
                return false;

            // set up angle and dir
            if (!SendCommandWaitAnswer("an {0}", an))
                return false;
            if (!SendCommandWaitAnswer("dir {0}", dir))
                return false;

            // print position command
            if (!SendPosition(param.X, param.Y))
                return false;

            // print image command
            if (!SendCommandWaitAnswer("primage \"{0}\"", param.Image))
                return false;

            // call PF command
            return SendCommandWaitAnswer("pf");
        }

        /// <summary>
        /// Reads the "images" reply with "Ok" removed, then splits it into lines and the lines into
        /// space-separated names. The final element after the last newline is skipped, and the loop
        /// stops at the first blank line. For example, "A.1 B.2\nC.1\n" yields A.1, B.2, C.1.
        /// </summary>
        private string[] GetImages()
        {
            if (!SetVerbose(true))
                return null;

            // list images command
            if (!_printerDriver.SendCommand("images"))
            {
                MessageBox.Show(FindMsg(MsgEnum.errSendCommand), this.Text);
                return null;
            }

            // read answer until 'ok'
            List<string> res = new List<string>();
            string s = ReadStringFromDevice(2000, true);
            if (s == null)
                return null;

            string[] lines = s.Split('\n');
            for (int i = 0; i < (lines.Length - 1); i++)
            {
                string line = lines[i].Trim(' ');
                if (String.IsNullOrEmpty(line))
                    break;

                string[] words = line.Split(' ');
                foreach (string w in words)
                {
                    if (!String.IsNullOrEmpty(w))
                    {
                        res.Add(w);
                    }
                }
            }

            return res.ToArray();
        }

        /// <summary>
        /// Prints a line from position 0,0 with "prline 896,100", then at 25,20 with dir 4 prints
        /// the printer name and sends "pf". Any failing step ends the sequence, and the cursor is
        /// restored by the using block.
        /// </summary>
        private void cmdPrintSample_Click(object sender, EventArgs e)
        {
            using (new WaitCursor(this))
            {
                if (!SendCutterMode())
                    return;   // any error

                if (!SendCommandWaitAnswer("cll"))
                    return;

                // turn clip mode ON
                if (!SendCommandWaitAnswer("clip on"))
                    return;

                // default angle and dir
                if (!SendCommandWaitAnswer("an {0}", 1))
                    return;
                if (!SendCommandWaitAnswer("dir {0}", 1))
                    return;

                // print position command
                if (!SendPosition(0, 0))
                    return;

                // print line command
                if (!SendCommandWaitAnswer("prline {0},100", 28 * 32))
                    return;

                // print position command
                if (!SendPosition(25, 20))
                    return;

                // adjust dir
                if (!SendCommandWaitAnswer("dir {0}", 4))
                    return;

                // print text command
                if (!SendCommandWaitAnswer("pt \"{0}\"", _printerDriver.Printer.PrinterName))
                    return;

                // call PF command
                SendCommandWaitAnswer("pf");
            }
        }

        #endregion
    }
}
