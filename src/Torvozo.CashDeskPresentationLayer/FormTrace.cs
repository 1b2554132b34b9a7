/*
 * Shows the trace file named by an ITraceWindowManager: .html and .htm files appear in the web
 * browser control, and any other file appears as read-only text in a text box that covers the same
 * area. DisplayFile runs when the form is shown and again after Clear. It starts
 * AbortableTask_DoWork through an AbortableTask with a waiting form. That work reads
 * Manager.FilePath into _filePath, which the display helpers and the export button then share.
 * Each helper re-invokes itself through Invoke when called from a thread other than the control's
 * owner. The mail and clear buttons delegate to the manager.
 */
namespace Torvozo.CashDeskPresentationLayer
{
	using System;
	using System.Diagnostics;
	using System.Drawing;
	using System.IO;
	using System.Windows.Forms;
	using Torvozo.Internationalization;
	using Torvozo.PresentationLayer;
	using TorvoZo.Resources;
	using TorvoZo.Windows.Forms;

	/// <summary>
	/// Extends the Windows.Forms.Form for displaying trace data.
	/// </summary>
	public partial class FormTrace : SecondaryWindowForm
	{
		#region Fields

		/// <summary>
		/// FindMessage passes this domain together with a LocalizationEnum value to look up
		/// localized text.
		/// </summary>
		private const int _cLocalizationDomain = 28;
		private ITraceWindowManager _manager;
		/// <summary>
		/// Stays empty until AbortableTask_DoWork reads the manager's path. The export handler uses
		/// whatever value it holds at that moment.
		/// </summary>
		private string _filePath = string.Empty;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="FormTrace"/> class.
		/// </summary>
		public FormTrace() : this(null)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="FormTrace"/> class.
		/// </summary>
		/// <param name="manager">The manager providing the data source.</param>
		public FormTrace(ITraceWindowManager manager)
		{
			// Must run first, because every following line sets properties on controls that
			// InitializeComponent creates.
			InitializeComponent();

			// Goes through the property so that base.Manager receives the same instance.
			Manager = manager;

			// Replaces the tooltip texts assigned in InitializeComponent with localized ones.
			toolStripButtonMailTo.ToolTipText = FindMessage(LocalizationEnum.ToolStripButtonMailTo);
			toolStripButtonShowInExternal.ToolTipText = FindMessage(LocalizationEnum.ToolStripButtonShowInExternal);
			toolStripButtonClear.ToolTipText = FindMessage(LocalizationEnum.ToolStripButtonClear);

			// The 32x32 bitmaps replace the button images loaded from the form's resources.
			toolStripButtonShowInExternal.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.View", 32, 32);
			toolStripButtonClear.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Delete", 32, 32);
			toolStripButtonMailTo.Image = ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.At", 32, 32);
		}

		#endregion

		#region Support methods

		private static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName, _cLocalizationDomain, (int)localizationNumber);
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets the manager providing the data source.
		/// </summary>
		/// <value>The manager providing the data source.</value>
		public ITraceWindowManager Manager
		{
			get
			{
				return _manager;
			}
			// Keeps the typed field and base.Manager pointing at the same object; assigning null
			// clears both.
			set
			{
				_manager = value;
				base.Manager = _manager;
			}
		}

		#endregion

		#region Overriden standard methods

		/// <summary>
		/// Calls DisplayFile on every Shown event, after the base handling, so the form already
		/// exists to own the waiting form.
		/// </summary>
		protected override void OnShown(EventArgs e)
		{
			base.OnShown(e);

			DisplayFile();
		}

		#endregion

		#region Support methods

		/// <summary>
		/// With no manager, shows an empty text box. Otherwise it runs the loading work under an
		/// AbortableTask whose waiting form takes its icon and caption from the manager.
		/// </summary>
		private void DisplayFile()
		{
			if (Manager == null)
			{
				webBrowser.Visible = false;
				textBoxTraceData.Visible = true;
				textBoxTraceData.Text = string.Empty;

				return;
			}

			AbortableTask abortableTask = new AbortableTask();
			abortableTask.WaitingFormOwner = this;
			abortableTask.WaitingFormIcon = Manager.TitleIcon;
			abortableTask.WaitingFormCaption = Manager.TitleText;
			abortableTask.WaitingFormMessage = FindMessage(LocalizationEnum.AbortableTaskMessage);
			abortableTask.DoAbortableWork(AbortableTask_DoWork, 0);
		}

		/// <summary>
		/// Re-reads FilePath on every call so that Clear can pick up a changed file. A missing or
		/// empty path returns without touching the controls, so whatever was shown before stays
		/// visible.
		/// </summary>
		private void AbortableTask_DoWork()
		{
			if(Manager == null)
			{
				return;
			}
 
			_filePath = null;
			_filePath = Manager.FilePath;

			if (string.IsNullOrEmpty(_filePath) || !File.Exists(_filePath))
			{
				return;
			}

			// The extension is lowercased before the comparison, so "trace.HTML" gives ".html" and
			// opens in the browser.
			if (Path.GetExtension(_filePath).ToLower() == ".html" || Path.GetExtension(_filePath).ToLower() == ".htm")
			{
				// The browser and the text box share the same location and size, so visibility
				// alone decides which one the user sees.
				SetWebBrowserBrowseFilePath();
				SetTextBoxInvisible();
			}
			else
			{
				SetTextBoxReadFilePath();
				SetWebBrowserInvisible();
			}
		}

		private void SetWebBrowserBrowseFilePath()
		{
			// Invoke re-enters this same method on the owning thread, and the return keeps the
			// body from running twice.
			if (webBrowser.InvokeRequired)
			{
				this.Invoke(new MethodInvoker(SetWebBrowserBrowseFilePath));
				return;
			}

			try
			{
				webBrowser.Visible = true;
				webBrowser.Navigate(_filePath);
				webBrowser.Refresh();
			}
			catch
			{
				// If navigation throws, the raw file text is shown instead.
				SetTextBoxReadFilePath();
				SetWebBrowserInvisible();
			}
		}

		private void SetWebBrowserInvisible()
		{
			if (webBrowser.InvokeRequired)
			{
				this.Invoke(new MethodInvoker(SetWebBrowserInvisible));
				return;
			}

			webBrowser.Visible = false;
		}

		private void SetTextBoxReadFilePath()
		{
			// Checks the text box rather than the browser, though both belong to the same form
			// thread.
			if (textBoxTraceData.InvokeRequired)
			{
				this.Invoke(new MethodInvoker(SetTextBoxReadFilePath));
				return;
			}

			textBoxTraceData.Visible = true;

			try
			{
				// Any read failure leaves the text box visible but empty.
				textBoxTraceData.Text = File.ReadAllText(_filePath);
			}
			catch
			{
				textBoxTraceData.Text = string.Empty;
			}
		}

		private void SetTextBoxInvisible()
		{
			if (textBoxTraceData.InvokeRequired)
			{
				this.Invoke(new MethodInvoker(SetTextBoxInvisible));
				return;
			}

			textBoxTraceData.Visible = false;
		}

		#endregion

		#region User input handlers

		private void toolStripButtonShowInExternal_Click(object sender, EventArgs e)
		{
			try
			{
				// Opens the file with the program the shell associates with it. Start can return
				// null when no new process is created, hence the check. The wait lasts at most
				// 2000 ms, and exceptions are logged rather than shown.
				using (Process process = Process.Start(_filePath))
				{
					if (process != null)
					{
						process.WaitForInputIdle(2000);
					}
				}
			}
			catch (Exception ex)
			{
				PresentationLayerHelper.WriteException(ex);
			}
		}

		private void toolStripButtonMailTo_Click(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.SendTraceByMail();
			}
		}

		/// <summary>
		/// Asks the manager to clear the data, then reloads, so the view reflects the cleared file.
		/// </summary>
		private void toolStripButtonClear_Click(object sender, EventArgs e)
		{
			if (Manager != null)
			{
				Manager.ClearTraceData();
			}
			DisplayFile();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}

			base.Dispose(disposing);

			// Runs after base disposal and resets both the field and base.Manager.
			Manager = null;
		}
		
		/// <summary>
		/// Each value is an entry number within _cLocalizationDomain.
		/// </summary>
		private enum LocalizationEnum
		{
			ToolStripButtonShowInExternal = 0,
			ToolStripButtonMailTo = 1,
			ToolStripButtonClear = 2,
			AbortableTaskMessage = 3
		}

		#endregion
	}
}
