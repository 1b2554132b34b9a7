/*
 * The main window runs two independent checks, each on its own button. Each click connects,
 * queries, fills a read-only text box and a summary label, then disconnects. The accounting check
 * flags gaps, meaning non-validated days that come before a later validated day. The
 * open-positions check lists every open position.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;

namespace CheckAccount
{
    public partial class frmMain : Form
    {
        public frmMain()
        {
            InitializeComponent();
            txtDays.AddContextMenu();
            txtShifts.AddContextMenu();
        }

        private void frmMain_Shown(object sender, EventArgs e)
        {
            Text = "CheckAccount G7 " + Program.G7Version;
            lblValidationCompta.Text = "";
            lblCheckOpenShifts.Text = "";
        }

        private void cmdCheckAccount_Click(object sender, EventArgs e)
        {
            // On a failed connection the method returns before the cursor or the text box are
            // touched.
            if (!CheckAccount.ConnectDB())
            {
                return;
            }
            Cursor = Cursors.WaitCursor;
            txtDays.ResetText();
            txtDays.SuspendLayout();
            var days = CheckAccount.GetDays();
            bool validated = false;
            var notValidated = new List<string>();
            // Days are walked newest first, and a non-validated day is flagged only once a later
            // validated day has been seen. Example: Mon V, Tue N, Wed V, Thu N flags only Tue,
            // because Thu has no validated day after it. The same AccountDay objects are changed,
            // so Ok = false shows in the loop below.
            foreach (var d in days.Reverse())
            {
                if (validated && (!d.Validated))
                {
                    notValidated.Add(d.Date.ToShortDateString());
                    d.Ok = false;
                }
                if (d.Validated)
                {
                    validated = true;
                }
            }
            foreach (var d in days)
            {
                // Flagged days are shown in red. All other days keep the box's normal text color.
                Helper.AppendText(txtDays, d.ToString(), d.Ok ? txtDays.ForeColor : Color.Red);
            }
            if (notValidated.Count == 0)
            {
                lblValidationCompta.Text = "OK - Pas de trou parmi les journées validées";
            }
            else
            {
                // The list was filled newest first, so it is reversed here to show the dates in
                // calendar order.
                lblValidationCompta.Text = "Journées non validées (trous) : " + string.Join(", ", notValidated.Reverse<string>());
            }
            txtDays.ResumeLayout();
            txtDays.ScrollToCaret();
            CheckAccount.DisconnectDB();
            Cursor = Cursors.Default;
        }

        private void cmdCheckOpenShifts_Click(object sender, EventArgs e)
        {
            if (!CheckSale.ConnectDB())
            {
                return;
            }
            Cursor = Cursors.WaitCursor;
            txtShifts.SuspendLayout();
            txtShifts.ResetText();
            var openShifts = CheckSale.GetOpenShifts();
            foreach (var s in openShifts)
            {
                // Each Shift line ends with "\r\n", so each position takes one line.
                txtShifts.AppendText(s.ToString() + "\r\n");
            }
            if (openShifts.Length == 0)
            {
                lblCheckOpenShifts.Text = "OK - Pas de positions ouvertes";
            }
            else
            {
                lblCheckOpenShifts.Text = "Positions ouvertes : " + openShifts.Length;
            }
            txtShifts.ResumeLayout();
            txtShifts.ScrollToCaret();
            CheckSale.DisconnectDB();
            Cursor = Cursors.Default;
        }
    }

}
