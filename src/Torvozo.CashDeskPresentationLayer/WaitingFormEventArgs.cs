using System;

using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>
    /// Carries the data for a waiting dialog around an abortable task, and on return reports
    /// whether the user cancelled it.
    /// </summary>
    public class WaitingFormEventArgs : EventArgs
    {
        /// <summary>initializes a new instance of this class</summary>
        /// <param name="abortableTask">an abortable task</param>
        /// <param name="worker">a worker</param>
        /// <param name="timeoutInSeconds">timeout in seconds</param>
        /// <param name="progressBar">true if progress bar available</param>
        public WaitingFormEventArgs(AbortableTask abortableTask, AbortableTask.Worker worker, int timeoutInSeconds, bool progressBar)
            : this(abortableTask, worker, timeoutInSeconds, progressBar, true)
        {
        }

        /// <summary>initializes a new instance of this class</summary>
        /// <param name="abortableTask">an abortable task</param>
        /// <param name="worker">a worker</param>
        /// <param name="timeoutInSeconds">timeout in seconds</param>
        /// <param name="progressBar">true if progress bar available</param>
        /// <param name="cancelButton">true if cancel button should be available</param>
        public WaitingFormEventArgs(AbortableTask abortableTask, AbortableTask.Worker worker, int timeoutInSeconds, bool progressBar, bool cancelButton)
        {
            // The four-argument constructor passes true for cancelButton, so the cancel button is
            // shown unless a caller turns it off.
            AbortableTask = abortableTask;
            Worker = worker;
            TimeoutInSeconds = timeoutInSeconds;
            ProgressBar = progressBar;
            CancelButton = cancelButton;
            // Only CancelledByUser has a public setter, so the dialog can report a cancel back to
            // the code that raised the event.
            CancelledByUser = false;
        }

        /// <summary>gets teh timeout in seconds</summary>
        public int TimeoutInSeconds { get; private set; }

        /// <summary>true if progress bar available</summary>
        public bool ProgressBar { get; private set; }

        /// <summary>gets an abortable task</summary>
        public AbortableTask AbortableTask { get; private set; }

        /// <summary>gets an worker</summary>
        public AbortableTask.Worker Worker { get; private set; }

        /// <summary>true if cancel button should be available</summary>
        public bool CancelButton { get; private set; }

        /// <summary>true if cancelled by User</summary>
        public bool CancelledByUser { get; set; }
    }
}
