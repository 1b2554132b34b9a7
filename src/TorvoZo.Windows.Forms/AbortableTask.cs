using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// Runs a long work on a worker thread. When it lasts longer than the timeout, a waiting window
	/// with an abort button is shown; aborting leaves the work to end on its own and tells the
	/// caller it was cancelled.
	/// </summary>
	public class AbortableTask
	{
		public delegate void Worker();

		/// <summary>
		/// Raised on the calling thread before the waiting window is shown, so that its owner,
		/// caption, icon and message can be set.
		/// </summary>
		public event EventHandler WaitingFormIsRequired;

		public Form WaitingFormOwner { get; set; }
		public string WaitingFormCaption { get; set; }
		public Icon WaitingFormIcon { get; set; }
		public string WaitingFormMessage { get; set; }

		private readonly object _waitingFormLock = new object();
		private int? _percentCompleted;

		/// <summary>
		/// Called by the work while it runs: the waiting window shows the message and, on its
		/// progress bar, the percentage completed (0 to 100) from its next refresh on.
		/// </summary>
		public void UpdateWaitingForm(string message, int percentCompleted)
		{
			lock (_waitingFormLock)
			{
				WaitingFormMessage = message;
				_percentCompleted = Math.Max(0, Math.Min(100, percentCompleted));
			}
		}

		/// <summary>
		/// Returns true when the user aborted the work, false when it ended. An exception of the
		/// work is thrown again here.
		/// </summary>
		public bool DoAbortableWork(Worker worker, int timeoutInSeconds)
		{
			return DoAbortableWork(worker, timeoutInSeconds, false, true);
		}

		/// <summary>
		/// As above; the waiting window shows a running progress bar when progressBar is set, and
		/// the abort button only when cancelButton is set.
		/// </summary>
		public bool DoAbortableWork(Worker worker, int timeoutInSeconds, bool progressBar, bool cancelButton)
		{
			Exception failure = null;
			Thread thread = new Thread(() =>
			{
				try
				{
					worker();
				}
				catch (Exception exception)
				{
					failure = exception;
				}
			});
			thread.IsBackground = true;
			thread.Start();

			bool aborted = false;
			if (!thread.Join(TimeSpan.FromSeconds(Math.Max(0, timeoutInSeconds))))
			{
				if (WaitingFormIsRequired != null)
				{
					WaitingFormIsRequired(this, EventArgs.Empty);
				}
				aborted = ShowWaitingForm(thread, progressBar, cancelButton);
			}
			if (!aborted && failure != null)
			{
				throw new InvalidOperationException(failure.Message, failure);
			}
			return aborted;
		}

		private bool ShowWaitingForm(Thread thread, bool progressBar, bool cancelButton)
		{
			using (Form form = new Form())
			using (Label label = new Label())
			using (ProgressBar bar = new ProgressBar())
			using (Button buttonAbort = new Button())
			using (System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer())
			{
				form.Text = WaitingFormCaption ?? string.Empty;
				if (WaitingFormIcon != null) form.Icon = WaitingFormIcon;
				form.FormBorderStyle = FormBorderStyle.FixedDialog;
				form.ControlBox = false;
				form.ShowInTaskbar = false;
				form.StartPosition = WaitingFormOwner != null ? FormStartPosition.CenterParent : FormStartPosition.CenterScreen;
				form.ClientSize = new Size(320, 110);
				label.Text = WaitingFormMessage ?? string.Empty;
				label.Bounds = new Rectangle(12, 12, 296, 50);
				buttonAbort.Text = "Abort";
				buttonAbort.Bounds = new Rectangle(120, 70, 80, 28);
				buttonAbort.DialogResult = DialogResult.Abort;
				form.Controls.Add(label);
				bar.Style = ProgressBarStyle.Marquee;
				bar.Bounds = new Rectangle(12, 44, 296, 18);
				bar.Visible = progressBar;
				buttonAbort.Visible = cancelButton;
				form.Controls.Add(bar);
				form.Controls.Add(buttonAbort);
				form.CancelButton = buttonAbort;
				timer.Interval = 100;
				timer.Tick += (sender, e) =>
				{
					lock (_waitingFormLock)
					{
						label.Text = WaitingFormMessage ?? string.Empty;
						if (_percentCompleted.HasValue)
						{
							bar.Style = ProgressBarStyle.Continuous;
							bar.Value = _percentCompleted.Value;
						}
					}
					if (!thread.IsAlive)
					{
						form.DialogResult = DialogResult.OK;
					}
				};
				timer.Start();
				DialogResult result = WaitingFormOwner != null ? form.ShowDialog(WaitingFormOwner) : form.ShowDialog();
				timer.Stop();
				return result == DialogResult.Abort && thread.IsAlive;
			}
		}
	}
}
