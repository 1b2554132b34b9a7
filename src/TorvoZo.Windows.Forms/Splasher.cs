using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// The waiting controls a splash screen shows below its texts.
	/// </summary>
	[Flags]
	public enum DisplayedWaitingControlEnum
	{
		None = 0,
		ProgressBar = 1,
		ProgressText = 2,
		Both = ProgressBar | ProgressText,
		All = Both
	}

	/// <summary>
	/// What a splash screen shows: the application's name, version, logo and copyright, its own
	/// title and icon, and the waiting controls.
	/// </summary>
	public class SplashScreenManager : IDisposable
	{
		public string ApplicationCopyright { get; set; }
		public Icon ApplicationIcon { get; set; }
		public Image ApplicationLogo { get; set; }
		public string ApplicationName { get; set; }
		public string ApplicationVersion { get; set; }
		public string CopyrightText { get; set; }
		public Icon SplashIcon { get; set; }
		public string SplashTitle { get; set; }
		public DisplayedWaitingControlEnum WaitingControl { get; set; }

		public void Dispose()
		{
			ApplicationIcon = null;
			ApplicationLogo = null;
			SplashIcon = null;
		}
	}

	/// <summary>
	/// Shows one splash screen at a time, on the thread that starts it, while the application
	/// starts up; progress reports repaint it at once.
	/// </summary>
	public class Splasher : IDisposable
	{
		private static readonly Splasher _myInstance = new Splasher();
		private SplashForm _splashForm;

		private Splasher()
		{
		}

		public static Splasher MyInstance
		{
			get { return _myInstance; }
		}

		/// <summary>
		/// Shows the splash of the given manager; a splash already shown is replaced.
		/// </summary>
		public void Start(SplashScreenManager splashScreenManager)
		{
			Stop();
			_splashForm = new SplashForm(splashScreenManager);
			_splashForm.Show();
			_splashForm.Refresh();
			System.Windows.Forms.Application.DoEvents();
		}

		/// <summary>
		/// Moves the progress bar to the given percentage and shows the text; does nothing while no
		/// splash is shown.
		/// </summary>
		public void ReportProgress(int percentage, string progressText)
		{
			if (_splashForm == null)
			{
				return;
			}
			_splashForm.SetProgress(percentage, progressText);
			_splashForm.Refresh();
			System.Windows.Forms.Application.DoEvents();
		}

		public void Stop()
		{
			if (_splashForm != null)
			{
				SplashForm splashForm = _splashForm;
				_splashForm = null;
				splashForm.Close();
				splashForm.Dispose();
			}
		}

		public void Dispose()
		{
			Stop();
		}

		/// <summary>
		/// The splash window: title, logo, name and version, copyright, and the waiting controls
		/// the manager asks for.
		/// </summary>
		private class SplashForm : Form
		{
			private readonly ProgressBar _progressBar = new ProgressBar();
			private readonly Label _progressLabel = new Label();

			public SplashForm(SplashScreenManager manager)
			{
				FormBorderStyle = FormBorderStyle.FixedDialog;
				StartPosition = FormStartPosition.CenterScreen;
				ControlBox = false;
				ShowInTaskbar = true;
				ClientSize = new Size(420, 260);
				Text = manager.SplashTitle;
				if (manager.SplashIcon != null)
				{
					Icon = manager.SplashIcon;
				}

				PictureBox logo = new PictureBox();
				logo.Bounds = new Rectangle(10, 10, 400, 110);
				logo.SizeMode = PictureBoxSizeMode.Zoom;
				logo.Image = manager.ApplicationLogo;
				Controls.Add(logo);

				Label name = new Label();
				name.Bounds = new Rectangle(10, 125, 400, 24);
				name.Font = new Font(Font.FontFamily, 12F, FontStyle.Bold);
				name.Text = manager.ApplicationName;
				Controls.Add(name);

				Label version = new Label();
				version.Bounds = new Rectangle(10, 150, 400, 20);
				version.Text = manager.ApplicationVersion;
				Controls.Add(version);

				Label copyright = new Label();
				copyright.Bounds = new Rectangle(10, 172, 400, 20);
				copyright.Text = manager.CopyrightText;
				Controls.Add(copyright);

				_progressLabel.Bounds = new Rectangle(10, 200, 400, 20);
				_progressLabel.Visible = (manager.WaitingControl & DisplayedWaitingControlEnum.ProgressText) != 0;
				Controls.Add(_progressLabel);

				_progressBar.Bounds = new Rectangle(10, 225, 400, 20);
				_progressBar.Visible = (manager.WaitingControl & DisplayedWaitingControlEnum.ProgressBar) != 0;
				Controls.Add(_progressBar);
			}

			/// <summary>
			/// The text shown under the progress bar; the loaders read it to report progress again
			/// without changing it.
			/// </summary>
			private string ProgressText
			{
				get { return _progressLabel.Text; }
			}

			public void SetProgress(int percentage, string progressText)
			{
				_progressBar.Value = Math.Max(_progressBar.Minimum, Math.Min(_progressBar.Maximum, percentage));
				_progressLabel.Text = progressText;
			}
		}
	}
}
