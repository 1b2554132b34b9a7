using System.Threading;
using System.Windows.Forms;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Runs the simulator form on its own STA thread with its own message loop; at most one form
    /// exists at a time.
    /// </summary>
    public sealed class CoderSimulatorFormManager
    {
        //
        // NOTE:    Access to the CoderSimulatorForm instance (managed form, member _simulatorForm) is
        //          serialized with the given synchronization synchronizer.
        //          This is meant to avoid the problem if the CoderSimulatorForm is closed (Application.ExitThread())
        //          while a trace entry is written into the UI control.
        //
        private CoderSimulatorForm _simulatorForm;
        private Thread _simulatorFormThread;
        private Synchronizer _simulatorFormSynchronizer = new Synchronizer();

        private ManualResetEvent _simulatorFormOpened = new ManualResetEvent(false);


        public CoderSimulatorFormManager()
        {
        }

        public CoderSimulatorForm ManagedForm
        {
            get 
            {
                Synchronizer synchronizer;
                lock (synchronizer = _simulatorFormSynchronizer)
                {
                    return _simulatorForm;
                }
            }
        }

        public void CreateSimulatorForm(CoderSimulatorDevice parent)
        {
            Synchronizer synchronizer;
            lock (synchronizer = _simulatorFormSynchronizer)
            {
                // Only the first call starts a thread; later calls reuse the existing form and
                // just show it again.
                if (_simulatorForm == null)
                {
                    _simulatorFormThread = new Thread(OperateSimulatorForm);
                    // Makes the form's resource culture match the thread's formatting culture.
                    _simulatorFormThread.CurrentUICulture = _simulatorFormThread.CurrentCulture;
                    _simulatorFormThread.Name = "Coder Simulator Form thread";
                    // Windows Forms needs an STA thread, and the apartment state can only be set
                    // before Start.
                    _simulatorFormThread.SetApartmentState(ApartmentState.STA);
                    // A background thread does not keep the process alive after the simulator form
                    // is left open.
                    _simulatorFormThread.IsBackground = true;

                    _simulatorFormThread.Start(parent);

                    // Waits while holding the lock until the form thread has created and shown the
                    // form, so _simulatorForm is set below and ManagedForm callers wait meanwhile.
                    _simulatorFormOpened.WaitOne();
                }

                if (!_simulatorForm.Visible)
                {
                    _simulatorForm.Show();
                }
            }
        }

        public void CloseSimulatorForm()
        {
            Synchronizer synchronizer;
            lock (synchronizer = _simulatorFormSynchronizer)
            {
                if (_simulatorForm != null)
                {
                    _simulatorForm.CloseWindow();
                    _simulatorForm = null;
                }

                if (_simulatorFormThread != null)
                {
                    // Waits up to 2500 ms for the message loop to end, then aborts the thread.
                    if (_simulatorFormThread.ThreadState == ThreadState.Running)
                    {
                        bool terminated = _simulatorFormThread.Join(2500);
                        if (!terminated)
                        {
                            _simulatorFormThread.Abort();
                        }
                    }
                }
                // Reset so the next CreateSimulatorForm waits for its own new form.
                _simulatorFormOpened.Reset();
            }
        }

        private void OperateSimulatorForm(object state)
        {
            // The form is created on this thread, so the thread running its message loop owns its
            // window.
            _simulatorForm = new CoderSimulatorForm((CoderSimulatorDevice)state);

            // Also create the windows handle "now". There may be a race
            // condition here, because this thread would have to wait until
            // the handle has really been created, and this call could return
            // before that point - but because Control implements
            // ISynchronizeInvoke, the first call to Invoke would block until
            // the handle is created anyway!
            _ = _simulatorForm.Handle;

            _simulatorForm.Show();
            // Signalled only after the handle exists and the form is shown, so the waiting creator
            // gets a ready form.
            _simulatorFormOpened.Set();

            // Blocks here until the form's message loop ends.
            Application.Run(_simulatorForm);
        }
    }
}
