/*
 * A modal dialog for choosing one printer image name and an X/Y position in millimetres.
 * TestPrintImage builds the form, loads its localized texts, fills the list and shows it modally.
 * Print packs the choices into a PrintImageParam and passes it to the callback the caller
 * supplied.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace GDrvPF4USB
{
    public partial class frmPrintImage : Form
    {
        #region Fields

        /// <summary>
        /// Only TestPrintImage assigns this, and cmdPrint_Click calls it.
        /// </summary>
        private DelegatePrintImage _printImageFunction;

        #endregion

        #region Messagges

        private enum MsgEnum
        {
            Title = 0,
            lblImage = 1,
        };

        static private string FindMsg(MsgEnum msg)
        {
            // Texts for this dialog come from message group 1, indexed by the MsgEnum value.
            return GGlobal.MMessage.FindMessage(1, (int)msg);
        }

        #endregion

        #region Constructors and Destructor

        public frmPrintImage()
        {
            InitializeComponent();
        }

        internal static void TestPrintImage(string[] images, DelegatePrintImage printImageFunction)
        {
            frmPrintImage frm = new frmPrintImage();
            frm._printImageFunction = printImageFunction;

            // load messages
            frm.Text = FindMsg(MsgEnum.Title);
            frm.lblImage.Text = FindMsg(MsgEnum.lblImage);
            frm.cmdClose.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose);
            frm.cmdPrint.Text = GGlobal.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint);

            frm.cboImage.Items.AddRange(images);
            // With no images, Print is disabled, so cmdPrint_Click never reads a missing
            // selection.
            if (frm.cboImage.Items.Count > 0)
                frm.cboImage.SelectedIndex = 0;
            else
                frm.cmdPrint.Enabled = false;

            frm.ShowDialog();
            // Disposed explicitly because a form closed after ShowDialog is hidden rather than
            // disposed.
            frm.Dispose();
        }

        #endregion

        #region Event Handlers

        private void frmPrintImage_Load(object sender, EventArgs e)
        {

        }

        private void cmdPrint_Click(object sender, EventArgs e)
        {
            // The NumericUpDown decimals are truncated to int millimetres.
            PrintImageParam param = new PrintImageParam((int)updX.Value, (int)updY.Value, (string)cboImage.SelectedItem);
            Cursor = this.Cursor = Cursors.WaitCursor;
            // This runs synchronously on the UI thread, so the wait cursor stays up for the whole
            // callback.
            _printImageFunction.Invoke(param);
            Cursor = this.Cursor = Cursors.Default;
        }

        #endregion
    }
}
