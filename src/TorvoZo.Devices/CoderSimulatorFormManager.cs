using System.Windows.Forms;

namespace TorvoZo.Devices
{
    /// <summary>
    /// Shows the simulator form on the thread that creates it, whose message loop serves it; at
    /// most one form exists at a time.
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
        private Synchronizer _simulatorFormSynchronizer = new Synchronizer();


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
                // Only the first call creates the form; later calls reuse the existing form and
                // just show it again.
                if (_simulatorForm == null)
                {
                    // The form lives on the calling thread, the application's window thread, whose
                    // loop serves it: Mono's X11 driver reads every thread's events from one
                    // connection, and with a loop of its own the form's scrolling could wait forever
                    // for an event that the other loop had taken.
                    _simulatorForm = new CoderSimulatorForm(parent);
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
            }
        }
    }
}
