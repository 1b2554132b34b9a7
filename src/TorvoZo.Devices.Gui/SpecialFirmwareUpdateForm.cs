/*
 * Runs a batch file in a hidden window on a background worker while a fixed dialog with no control
 * box is displayed, then turns the outcome into the dialog result. Showing the form starts the
 * worker, which waits up to 60 seconds, judges the exit code and shows an error message on
 * failure. The completion handler maps the success flag to OK or No and closes the form.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;

namespace TorvoZo.Devices.Gui
{
    public partial class SpecialFirmwareUpdateForm : Form
    {
        private string _batchFileName;
        private BackgroundWorker _backgroundWorker;
        private CultureInfo _cultureInfo;
        

        public SpecialFirmwareUpdateForm(string batchFileName)
        {
            if (String.IsNullOrEmpty(batchFileName))
            { 
                throw new ArgumentNullException("batchFileName"); 
            }
            _batchFileName = batchFileName;
            // Stored so the worker thread can use the same UI culture for the localized message
            // strings.
            _cultureInfo = Thread.CurrentThread.CurrentUICulture;

            InitializeComponent();

            
            _backgroundWorker = new BackgroundWorker();
            _backgroundWorker.DoWork += this.backgroundWorker_DoWork;
            _backgroundWorker.RunWorkerCompleted += this.backgroundWorker_RunWorkerCompleted;
        }

        private void SpecialFirmwareUpdateForm_Shown(object sender, EventArgs e)
        {
            // Starting here rather than in the constructor means the dialog is already visible
            // when the batch file runs.
            _backgroundWorker.RunWorkerAsync();
        }

        private void backgroundWorker_DoWork(object sender, DoWorkEventArgs args)
        {
            Thread.CurrentThread.CurrentUICulture = _cultureInfo;
          
            var processStartInfo = new ProcessStartInfo(_batchFileName);
            processStartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            bool failure = false;
            try
            {
                using (var process = Process.Start(processStartInfo))
                {
                    // Returns when the process exits or the timeout passes; HasExited tells which.
                    process.WaitForExit(60 * 1000); // wait 60 seconds             

                    if (process.HasExited)
                    {
                        var retCode = process.ExitCode;
                        // Any exit code other than this one value counts as failure, zero
                        // included.
                        if (retCode != 47110815)
                        {
                            failure = true;
                        }
                    }
                    else
                    {
                        // Still running after the timeout: its window is asked to close and the
                        // handle is released, and the run counts as failed.
                        process.CloseMainWindow();
                        process.Close();
                        failure = true;
                    }
                }
            }
            catch
            {
                // Errors such as the file failing to start become a failure result instead of
                // reaching the completion handler as an exception.
                failure = true;
            }
            
            if (failure)
            {
                MessageBox.Show(Properties.Resources.FirmwareUpdateFailed, Properties.Resources.FirmwareUpdateErrorDlgCaption,
                                MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

            args.Result = (!failure);
        }

        private void backgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs args)
        {
            if (args.Error != null)
            {
                throw args.Error;
            }

            // DoWork sets Result on each path that returns normally, so the cast holds when Error
            // is null.
            DialogResult = (bool)args.Result ? DialogResult.OK : DialogResult.No;
            Close();
        }
        
    }
}
