/*
 * Drives the cash desk's startup: it shows a splash screen, signs the user in, prepares the
 * session and then runs the main window until the user leaves. RunApplication calls HandleLogin,
 * an optional data receive and login validation, a SetLogin retry loop, HandlePaymentTerminal in
 * receipts mode and HandleShift, then opens the reports window or the cash desk window. Every step
 * restarts the shared splash through SplasherStart, which works out a percentage and a localized
 * message from the ProgressEnum name. Form_VisibleChanged stops the splash once a window shows.
 * The _stayInApplication flag carries across calls and lets the shift step and window run again.
 */
using System;
using System.Data;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using CrystalDecisions.Shared;
using Torvozo.CashDeskPresentationLayer;
using Torvozo.CashDeskServices;
using Torvozo.Helpers;
using Torvozo.Internationalization;
using Torvozo.Services;
using TorvoZo.Windows.Forms;
using GCashDeskService;
using LoginView = Torvozo.CashDeskServices.LoginView;
using LoginServiceManager = Torvozo.CashDeskServices.LoginServiceManager;
using LoginValidationValueEnum = Torvozo.CashDeskServices.LoginValidationValueEnum;
using LoginValidationView = Torvozo.CashDeskServices.LoginValidationView;

namespace Torvozo.CashDeskApplication
{
	using Application = System.Windows.Forms.Application;
	public class CashDeskLoader : IDisposable
	{
		/// <summary>
		/// Domain number passed to the localized text lookup. Each LocalizationEnum value is an
		/// entry number within this domain.
		/// </summary>
		private const int _cLocalizationDomain = 26;

		/// <summary>
		/// Member names must match the part before the underscore of ProgressEnum names.
		/// SplasherReportProgress finds messages by parsing that text, so renaming either side
		/// silently drops the step message.
		/// </summary>
		internal enum LocalizationEnum
		{
			ErrorLogin = 2,
			ErrorShift = 3,
			ApplicationIsStarting = 7,
			HandleLogin = 8,
			HandleCheckReceiveGD = 9,
			HandleReceiveGD = 10,
			HandleValidateLogin = 11,
			HandlePaymentTerminal = 12,
			HandleShift = 13,
			HandleOpeningCashDeskWindow = 14
		}

		/// <summary>
		/// Set by HandleShift and read by Form_VisibleChanged. When it is true, the shift and
		/// window cycle runs again and the splash is kept alive for it.
		/// </summary>
		private bool _stayInApplication;
		/// <summary>
		/// Eagerly built singleton, so the constructor, and with it the first splash refresh from
		/// ApplicationServiceManager, runs on first access to the type.
		/// </summary>
		private static CashDeskLoader _myInstance = new CashDeskLoader();

		/// <summary>
		/// Looks up localized text in the file named by MyLocalization.MdbFileName, using this
		/// class's domain and the enum's numeric value as the entry.
		/// </summary>
		internal static string FindMessage(LocalizationEnum localizationNumber)
		{
			return LocalizedText.MyInstance.GetLocalizedText(MyLocalization.MdbFileName,
							 _cLocalizationDomain, (int)localizationNumber);
		}

		/// <summary>
		/// Private so that MyInstance is the only instance. The splash data filled here is
		/// refreshed again at the start of RunApplication.
		/// </summary>
		private CashDeskLoader()
		{
			SplashScreenManager = new SplashScreenManager();
			SplashScreenManager.WaitingControl = DisplayedWaitingControlEnum.Both;
			UpdateSplaschScreenManagerFromServices();

			ApplicationMustRestart = false;
		}

		public static CashDeskLoader MyInstance
		{
			get { return _myInstance; }
		}

		#region Properties

		public SplashScreenManager SplashScreenManager { get; private set; }
		/// <summary>
		/// Copied from CashDeskWindowManager after the cash desk window closes, so callers can find
		/// out that a restart was asked for.
		/// </summary>
		public bool ApplicationMustRestart { get; private set; }
		private bool Disposed { get; set; }

		#endregion 

		#region IDisposable Members

		/// <summary>
		/// Releases the shared splasher and the splash manager. RunApplication releases both itself
		/// on a normal finish, and so does Form_VisibleChanged when the cash desk window appears
		/// for the last time.
		/// </summary>
		public void Dispose()
		{
			Splasher.MyInstance.Dispose();
			SplashScreenManager.Dispose();
		}

		#endregion

		/// <summary>
		/// Each splash field comes from ApplicationServiceManager first. When the service returns
		/// null or empty, the value falls back to the entry assembly's attributes; indexing [0]
		/// throws IndexOutOfRangeException if that attribute is absent. The old icon and logo are
		/// disposed before they are replaced.
		/// </summary>
		public void UpdateSplaschScreenManagerFromServices()
		{
			Assembly executingAssembly = Assembly.GetEntryAssembly();

			SplashScreenManager.ApplicationCopyright = ApplicationServiceManager.MyInstance.GetApplicationCopyright();
			if (String.IsNullOrEmpty(SplashScreenManager.ApplicationCopyright))
			{
				SplashScreenManager.ApplicationCopyright =
				((AssemblyCopyrightAttribute)executingAssembly.GetCustomAttributes(
					typeof(AssemblyCopyrightAttribute), false)[0]).Copyright;
			}

			if (SplashScreenManager.ApplicationIcon != null)
				SplashScreenManager.ApplicationIcon.Dispose();
			SplashScreenManager.ApplicationIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();

			if (SplashScreenManager.ApplicationLogo != null)
				SplashScreenManager.ApplicationLogo.Dispose();
			SplashScreenManager.ApplicationLogo = 
				ApplicationServiceManager.MyInstance.GetApplicationLogoBig();

			SplashScreenManager.ApplicationName = ApplicationServiceManager.MyInstance.GetApplicationName();
			if (String.IsNullOrEmpty(SplashScreenManager.ApplicationName))
			{
				SplashScreenManager.ApplicationName = ((AssemblyTitleAttribute)executingAssembly.GetCustomAttributes(
					typeof(AssemblyTitleAttribute), false)[0]).Title;
			}

			SplashScreenManager.ApplicationVersion = ApplicationServiceManager.MyInstance.GetApplicationVersion();
			if (String.IsNullOrEmpty(SplashScreenManager.ApplicationVersion))
			{
				SplashScreenManager.ApplicationVersion = executingAssembly.GetName().Version.ToString();
			}

			if (SplashScreenManager.SplashIcon != null) 
				SplashScreenManager.SplashIcon.Dispose();
			// The splash icon is the same object as the application icon, not a separate copy.
			SplashScreenManager.SplashIcon = SplashScreenManager.ApplicationIcon;

			SplashScreenManager.SplashTitle = ApplicationServiceManager.MyInstance.GetApplicationTitle();
			if (String.IsNullOrEmpty(SplashScreenManager.SplashTitle))
			{
				// The fallback title joins company and application name: company C and name N give
				// "C - N". An empty company gives just N.
				SplashScreenManager.SplashTitle = ((AssemblyCompanyAttribute)executingAssembly.GetCustomAttributes(
					typeof(AssemblyCompanyAttribute), false)[0]).Company;
				if (SplashScreenManager.SplashTitle.Length > 0) 
					SplashScreenManager.SplashTitle += " - ";
				SplashScreenManager.SplashTitle += SplashScreenManager.ApplicationName;
			}

			SplashScreenManager.CopyrightText = ApplicationServiceManager.MyInstance.GetCopyrightText();
			if (String.IsNullOrEmpty(SplashScreenManager.CopyrightText))
				SplashScreenManager.CopyrightText = SplashScreenManager.ApplicationCopyright;
		}

		/// <summary>
		/// Startup runs in order: login, data receive check, login registration, payment terminal,
		/// then the shift and window loop. Returning early at any point ends startup without
		/// opening the main window. Throws ObjectDisposedException once Disposed is true.
		/// </summary>
		public void RunApplication()
		{
			if (Disposed) throw new ObjectDisposedException(GetType().Name);

			if (TraceHelper.UseMethodCallTracking)
				TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
			try
			{
				bool applicationExitRequested = false;

				// Refreshes the splash data, since services may give other values now than they
				// did when the singleton was built.
				UpdateSplaschScreenManagerFromServices();

				SplasherStart(ProgressEnum.ApplicationIsStarting_0);

				SplasherStart(ProgressEnum.HandleLogin_300);
				LoginView login;
				// A null result means the login was cancelled or failed; HandleLogin has already
				// shown any message.
				if ((login = HandleLogin(SplashScreenManager.SplashTitle)) == null)
					return;

				SplasherStart(ProgressEnum.HandleCheckReceiveGD_400);
				// Revalidation of the login happens only when the check says to receive and
				// ReceiveGD reports success. A failed receive shows its message and startup goes
				// on to SetLogin.
				if (GGCashDeskService.MyInstance.CheckReceiveGD(login))
				{
					SplasherStart(ProgressEnum.HandleReceiveGD_450);

					ValidationView validationView = GGCashDeskService.MyInstance.ReceiveGD(login);
					if (validationView != null)
					{
						if (!validationView.Value)
						{
							Splasher.MyInstance.Stop();
							StandardMessageBox.Show(validationView.Message, SplashScreenManager.SplashTitle);
						}
						else
						{
							LoginValidationView loginValidationView = 
								LoginServiceManager.MyInstance.ValidateLogin(login);
							if (loginValidationView != null)
							{
								// Any result other than Validated, including server or mode
								// problems, ends startup after the message.
								if (loginValidationView.Value != LoginValidationValueEnum.Validated)
								{
									Splasher.MyInstance.Stop();
									StandardMessageBox.Show(
										loginValidationView.Message, 
										SplashScreenManager.SplashTitle);
									return;
								}
							}
						}
					}
				}

				SplasherStart(ProgressEnum.HandleValidateLogin_500);
				ValidationView verifyLoginView;
				// Repeats SetLogin while it returns a failed view. OK on the warning retries the
				// call and Cancel leaves. A null view counts as success and ends the loop.
				do
				{
					verifyLoginView = LoginServiceManager.MyInstance.SetLogin(login);
					if (verifyLoginView != null && !verifyLoginView.Value)
					{
						Splasher.MyInstance.Stop();

						if (StandardMessageBox.Show(verifyLoginView.Message,
								SplashScreenManager.SplashTitle, StandardMessageBoxButtons.OKCancel,
								StandardMessageBoxIcon.Warning) == StandardMessageBoxButtons.Cancel)
							return;
					}
				}
				while (verifyLoginView != null && !verifyLoginView.Value);

				// The payment terminal is set up only for receipts shifts. Its outcome never stops
				// startup.
				if (login != null && login.LoginMode == LoginModeEnum.ReceiptsShift)
				{
					SplasherStart(ProgressEnum.HandlePaymentTerminal_700);
					HandlePaymentTerminal(SplashScreenManager.SplashTitle, login);
				}

				_stayInApplication = true;
				while (_stayInApplication)
				{
					// Cleared before each pass, so the loop repeats only when HandleShift sets the
					// flag again and, for the cash desk, no restart was asked for.
					_stayInApplication = false;

					SplasherStart(ProgressEnum.HandleShift_1100);
					ShiftView shift = null;
					HandleShift(SplashScreenManager.SplashTitle, login, out shift,
								out _stayInApplication, out applicationExitRequested);

					if (applicationExitRequested)
						return;

					SplasherStart(ProgressEnum.HandleOpeningCashDeskWindow_1200);
					// Reports archive mode opens a report window built on a context with login and
					// shift and no transaction. It never sets ApplicationMustRestart.
					if (login.LoginMode == LoginModeEnum.ReportsArchive)
					{
						using (ReportsWindowManager windowManager =
							new ReportsWindowManager(new Context(login, shift, null, null),
															ReportTypeEnum.Receipt))
						{
							using (FormReports form = new FormReports(windowManager))
							{
								form.CreateControl();
								// Subscribed before Application.Run so the splash stops as soon as
								// the form shows. It is detached after the loop so the handler
								// does not stay on a disposed form.
								form.VisibleChanged += Form_VisibleChanged;

								SplasherStart(ProgressEnum.XXEnd_1300);
								Application.Run(form);
								// Handles messages still queued after the form's loop ends, before
								// the form is disposed.
								Application.DoEvents();

								form.VisibleChanged -= Form_VisibleChanged;
							}
						}
					}
					else
					{
						using (CashDeskWindowManager windowManager = new CashDeskWindowManager(login, shift))
						{
							using (FormCashDesk form = new FormCashDesk(windowManager))
							{
								form.CreateControl();
								form.VisibleChanged += Form_VisibleChanged;

								SplasherStart(ProgressEnum.XXEnd_1300);
								Application.Run(form);
								Application.DoEvents();

								form.VisibleChanged -= Form_VisibleChanged;
							}

							// A restart asked for by the cash desk window ends the loop even when
							// the shift step asked to stay.
							ApplicationMustRestart = windowManager.ApplicationMustRestart;
							_stayInApplication = _stayInApplication && !windowManager.ApplicationMustRestart;
						}
					}
				}

				// Only reached when the loop ends normally. The early returns above leave the
				// splash to Dispose.
				Splasher.MyInstance.Dispose();
				SplashScreenManager.Dispose();
			}
			finally
			{
				if (TraceHelper.UseMethodCallTracking)
					TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
			}
		}

		private void FormReports_Shown(object sender, EventArgs e)
		{
			FormReports formReports = (FormReports)sender;

			string tempFileName = Path.GetTempFileName();

			Thread.Sleep(100);
			formReports.Manager.Report.ExportToDisk(ExportFormatType.CrystalReport, tempFileName);
			Thread.Sleep(100);
			File.Delete(tempFileName);

			formReports.Close();
		}
		
		/// <summary>
		/// Tries automatic logon first and shows the login window only when none exists or its
		/// validation fails. Returns null when the user cancels or no login results. Otherwise it
		/// switches the UI culture to the login's culture and returns the login.
		/// </summary>
		private LoginView HandleLogin(string applicationTitle)
		{
			if (TraceHelper.UseMethodCallTracking)
				TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
			try
			{
				LoginView loginView = LoginServiceManager.MyInstance.GetAutoLogon();
				LoginValidationView loginValidationView = null;
				if (loginView != null)
				{
					loginValidationView = LoginServiceManager.MyInstance.ValidateLogin(loginView);
				}

				// An auto logon whose validation returns null is accepted without showing the
				// window.
				if (loginView == null ||
					loginValidationView != null && loginValidationView.Value != LoginValidationValueEnum.Validated)
				{
					using (LoginWindowManager manager = new LoginWindowManager(loginView, loginView,
						LoginWindowManager.LoginWindowManagerUsageEnum.NormalLogin))
					{
						if (loginValidationView != null)
						{
							// Puts focus on the login window control that matches the failure
							// reason. Any other non-validated reason focuses resuming a receipts
							// shift.
							switch (loginValidationView.Value)
							{
								case LoginValidationValueEnum.LoginModeNotAllowed:
									manager.FocusedControl =
										Controls4LoginWindowEnum.RadioButtonReportsArchiveAndCreateShift;
									break;
								case LoginValidationValueEnum.ServerNotAvailable:
									manager.FocusedControl = Controls4LoginWindowEnum.ComboBoxServerId;
									break;
								case LoginValidationValueEnum.MoreThanOneSimultaneousUse:
									manager.FocusedControl =
										Controls4LoginWindowEnum.RadioButtonReceiptsShiftAndContinueShift;
									break;
								case LoginValidationValueEnum.AlreadyInUse:
									manager.FocusedControl =
										Controls4LoginWindowEnum.RadioButtonReceiptsShiftAndNewShift;
									break;
								default:
									manager.FocusedControl =
										Controls4LoginWindowEnum.RadioButtonReceiptsShiftAndResumeShift;
									break;
							}
						}

						using (FormLogin form = new FormLogin(manager))
						{
							form.CreateControl();
							form.VisibleChanged += Form_VisibleChanged;
							Application.Run(form);
							Application.DoEvents();
							form.VisibleChanged -= Form_VisibleChanged;

							if (manager.DialogResult == DialogResult.Cancel)
							{
								Splasher.MyInstance.Stop();
								return null;
							}

							// Restarts the splash after the login window closes, because the
							// window's appearance stopped it.
							SplasherStart(ProgressEnum.HandleLogin_360);
							loginView = manager.ValidatedLogin;
						}
					}
				}

				if (loginView == null)
				{
					Splasher.MyInstance.Stop();
					StandardMessageBox.Show(FindMessage(LocalizationEnum.ErrorLogin), applicationTitle,
						StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning);
					return null;
				}
				else
				{
					CultureView cultureView = LoginServiceManager.MyInstance.GetCulture(loginView,
												loginView.CultureId);
					if (cultureView != null)
					{
						// The culture changes only on the current thread, which runs all later
						// windows. The tag comes from the server's culture record.
						Thread.CurrentThread.CurrentUICulture =
							System.Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag(cultureView.IetfLanguageTag);
					}
				}

				return loginView;
			}
			finally
			{
				if (TraceHelper.UseMethodCallTracking)
					TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
			}
		}

		/// <summary>
		/// Loops until the terminal initializes, the service returns null, or the user picks
		/// Cancel. Retry calls InitPaymentTerminal again. No outcome is reported back to the
		/// caller.
		/// </summary>
		private void HandlePaymentTerminal(string applicationTitle, LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
				TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
			try
			{
				while (true)
				{
					ValidationView validationView = ElectronicPaymentServiceManager.MyInstance.InitPaymentTerminal(login);

					if (validationView == null)
						break;

					if (validationView.Value)
						return;

					Splasher.MyInstance.Stop();
					StandardMessageBoxButtons standardMessageBoxButtons =
						StandardMessageBox.Show(validationView.Message, applicationTitle,
							MessageBoxButtons.RetryCancel);

					// The splash is restarted before checking the button, so after Cancel it is
					// still showing for the next step.
					SplasherStart(ProgressEnum.HandlePaymentTerminal_750);
					if (standardMessageBoxButtons == StandardMessageBoxButtons.Cancel)
						break;
				}
			}
			finally
			{
				if (TraceHelper.UseMethodCallTracking)
					TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
			}
		}

		/// <summary>
		/// Fills the shift to work with and two flags. applicationExitIsNeeded tells the caller to
		/// stop. stayInApplication asks RunApplication to run the shift and window cycle again
		/// after the window closes. All outputs start cleared so every early return leaves them
		/// defined.
		/// </summary>
		private void HandleShift(string applicationTitle, LoginView login, out ShiftView shift,
								out bool stayInApplication, out bool applicationExitIsNeeded)
		{
			if (TraceHelper.UseMethodCallTracking)
				TraceHelper.TraceMethodEntered(MethodInfo.GetCurrentMethod());
			try
			{
				shift = null;
				stayInApplication = false;
				applicationExitIsNeeded = false;

				ValidationView validationViewOfShiftValidity =
					ShiftServiceManager.MyInstance.ValidateCurrentShift(login);
				if (validationViewOfShiftValidity != null && !validationViewOfShiftValidity.Value)
				{
					Splasher.MyInstance.Stop();
					StandardMessageBox.Show(validationViewOfShiftValidity.Message, 
											applicationTitle, StandardMessageBoxButtons.OK,
											StandardMessageBoxIcon.Warning);
					applicationExitIsNeeded = true;
					return;
				}

				// With no current shift, only new shift and reports archive modes may pick one.
				// Other modes go straight to the error below.
				shift = ShiftServiceManager.MyInstance.GetCurrentShift(login);

				if (shift == null)
				{
					if (login.LoginMode == LoginModeEnum.NewShift ||
						login.LoginMode == LoginModeEnum.ReportsArchive)
					{
						bool retry = true;
						while (retry)
						{
							retry = false;

							if (login.LoginMode == LoginModeEnum.ReportsArchive ||
								login.LoginMode == LoginModeEnum.NewShift)
							{
								using (SelectShiftWindowManager selectShiftWindowManager =
									new SelectShiftWindowManager(login))
								{
									// With accounting dates available, the dedicated shift
									// selection window is used. Otherwise a generic object picker
									// lists shifts.
									if (selectShiftWindowManager.AccountingDates != null)
									{
										using (FormSelectShift form = new FormSelectShift(selectShiftWindowManager))
										{
											form.CreateControl();
											form.VisibleChanged += Form_VisibleChanged;
											shift = null;
											Application.Run(form);
											Application.DoEvents();
											form.VisibleChanged -= Form_VisibleChanged;
										}

										// Closing the selection window other than with OK exits
										// the application instead of retrying.
										if (selectShiftWindowManager.DialogResult != DialogResult.OK)
										{
											Splasher.MyInstance.Stop();
											applicationExitIsNeeded = true;
											return;
										}

										if (selectShiftWindowManager.SelectedShift != null &&
											!String.IsNullOrEmpty(selectShiftWindowManager.SelectedShift.Identifier))
										{
											shift = ShiftServiceManager.MyInstance.GetShift(login,
												selectShiftWindowManager.SelectedShift.Identifier);
										}

										if (shift != null)
											stayInApplication = selectShiftWindowManager.GoBackAfterAction;
									}
									else
									{
										using (ShiftObjectPadWindowManager objectPadWindowManager =
											new ShiftObjectPadWindowManager(login.GetServicesLogin()))
										{
											using (ObjectPadForm form = new ObjectPadForm(objectPadWindowManager))
											{
												form.StartPosition = FormStartPosition.CenterScreen;
												form.CreateControl();

												shift = null;
												Splasher.MyInstance.Stop();
												Application.Run(form);
												Application.DoEvents();
												// None counts as cancel too, so a picker closed
												// without a choice exits.
												if (objectPadWindowManager.DialogResult == DialogResult.Cancel ||
													objectPadWindowManager.DialogResult == DialogResult.None)
												{
													Splasher.MyInstance.Stop();
													applicationExitIsNeeded = true;
													return;
												}

												// Exactly one selected id loads a shift. Zero or
												// several leave shift null, so the error-and-retry
												// path below runs.
												if (objectPadWindowManager.SelectedIds != null &&
													objectPadWindowManager.SelectedIds.Length == 1)
												{
													shift = ShiftServiceManager.MyInstance.GetShift(login,
															(string)objectPadWindowManager.SelectedIds[0]);
												}

												if (shift != null)
													stayInApplication = true;
											}
										}
									}
								}
							}

							// A failed pick shows the shift error and runs the selection again
							// instead of exiting.
							if (shift == null)
							{
								retry = true;

								// Anticipating the appear of a form,
								// make relaunching without closing and opening splasher
								SplasherClose();

								StandardMessageBox.Show(FindMessage(LocalizationEnum.ErrorShift), applicationTitle,
									StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning);
							}
							else if (login.LoginMode != LoginModeEnum.ReportsArchive)
							{
								// Si la signature est invalide,
								// erreur et reproposer la sélection d'un poste

								// Anticipating the appear of a form,
								// make relaunching without closing and opening splasher
								ValidationView verifyShiftView =
									ShiftServiceManager.MyInstance.VerifyShiftSignature(login, shift);
								// An invalid signature clears the shift and offers the selection
								// again.
								if (verifyShiftView != null && !verifyShiftView.Value)
								{
									SplasherClose();

									StandardMessageBox.Show(verifyShiftView.Message, applicationTitle,
										StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Error);
									shift = null;
									retry = true;
								}
							}
						}
					}
				}

				// Reached in modes that may not select a shift when there is no current one, and
				// the application then exits.
				if (shift == null)
				{
					Splasher.MyInstance.Stop();
					StandardMessageBox.Show(FindMessage(LocalizationEnum.ErrorShift), applicationTitle,
						StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Warning);
					applicationExitIsNeeded = true;
					return;
				}

				// Archive mode skips signature checking because it only reads reports.
				if (login.LoginMode != LoginModeEnum.ReportsArchive)
				{
					ValidationView verifyShiftView =
						ShiftServiceManager.MyInstance.VerifyShiftSignature(login, shift);
					if (verifyShiftView != null && !verifyShiftView.Value)
					{
						SplasherClose();

						StandardMessageBox.Show(verifyShiftView.Message, applicationTitle,
												StandardMessageBoxButtons.OK, StandardMessageBoxIcon.Error);
						applicationExitIsNeeded = true;
						return;
					}
				}

				// Opening the shift is the last step. If it fails, shift is reset to null and exit
				// is requested.
				ValidationView openShiftView = ShiftServiceManager.MyInstance.OpenShift(login, shift);

				if (openShiftView != null && !openShiftView.Value)
				{
					Splasher.MyInstance.Stop();

					StandardMessageBox.Show(openShiftView.Message,
											applicationTitle, StandardMessageBoxButtons.OK,
											StandardMessageBoxIcon.Warning);
					shift = null;
					applicationExitIsNeeded = true;
					return;
				}
			}
			finally
			{
				if (TraceHelper.UseMethodCallTracking)
					TraceHelper.TraceMethodLeft(MethodInfo.GetCurrentMethod());
			}
		}

		/// <summary>
		/// When any form becomes visible, the splash stops and the form is pulled to the front. On
		/// the cash desk window with no later cycle pending, splash resources are released because
		/// no later step will use them.
		/// </summary>
		private void Form_VisibleChanged(object sender, EventArgs e)
		{
			if (sender is Form)
			{
				Form form = (Form)sender;

				if (form.Visible)
				{
					Splasher.MyInstance.Stop();

					if (sender is FormCashDesk && !_stayInApplication)
					{
						Splasher.MyInstance.Dispose();
						SplashScreenManager.Dispose();
					}

					form.Activate();
					form.Select();
					form.Focus();
					form.BringToFront();
				}
			}
		}

		/// <summary>
		/// Every step shows the shared splash again before reporting, because earlier message boxes
		/// or windows may have stopped it.
		/// </summary>
		private void SplasherStart(ProgressEnum progressEnum)
		{
			Splasher.MyInstance.Start(SplashScreenManager);

			SplasherReportProgress(progressEnum);
		}

		/// <summary>
		/// The pause before stopping lets the waiting animation end before a message box appears.
		/// </summary>
		private void SplasherClose()
		{
			// To leave time to end the waiting animation
			Thread.Sleep(100);
			Splasher.MyInstance.Stop();
		}

		/// <summary>
		/// Each name holds a step and its progress point after the underscore. The point is read
		/// back from the name as text, so XXEnd_1300 must stay the largest value and keep its
		/// suffix.
		/// </summary>
		internal enum ProgressEnum
		{
			ApplicationIsStarting_0=0,
			HandleLogin_300=300,
			HandleLogin_330=330,
			HandleLogin_350=350,
			HandleLogin_360=360,
			HandleCheckReceiveGD_400=400,
			HandleReceiveGD_450=450,
			HandleValidateLogin_500=500,
			HandlePaymentTerminal_700=700,
			HandlePaymentTerminal_750=750,
			HandleShift_1100=1100,
			HandleShift_1150 = 1150,
			HandleOpeningCashDeskWindow_1200=1200,
			XXEnd_1300=1300
		}

		/// <summary>
		/// Builds the splash text and percentage from the enum name. HandleReceiveGD_450 does not
		/// parse as a LocalizationEnum, so it is cut to "HandleReceiveGD", which gives the second
		/// line, and 450/1300*100 truncates to 34. XXEnd_1300 finds no message and gives 100.
		/// </summary>
		private void SplasherReportProgress(ProgressEnum progressEnum)
		{
			string message = String.Empty;

			if (!String.IsNullOrEmpty(SplashScreenManager.ApplicationName))
			{
				message = SplashScreenManager.ApplicationName;
				// Souhait de ne pas afficher [...] is starting en anglais par exemple,
				// c'était affiché au dessus de traduit parce qu'on fait un + après
				message = message + " " + FindMessage(LocalizationEnum.ApplicationIsStarting);
			}

			if (progressEnum != ProgressEnum.ApplicationIsStarting_0)
			{
				String text = progressEnum.ToString();
				// Exact names parse first. Otherwise the part before the underscore is tried, and
				// ApplicationIsStarting marks "no step message".
				if (!EnumHelper.EnumTryParse<LocalizationEnum>(text, out LocalizationEnum l))
				{
					l = LocalizationEnum.ApplicationIsStarting;
					if (text.Contains("_"))
					{
						text = text.Substring(0, text.IndexOf('_'));
					}
					if (!EnumHelper.EnumTryParse<LocalizationEnum>(text, out l))
					{
						l = LocalizationEnum.ApplicationIsStarting;
					}
				}

				if (l != LocalizationEnum.ApplicationIsStarting)
				{
					message += "\n";
					message += FindMessage(l);
				}
			}

			int progressPourcentage = 0;
			String progressPourcentageText = progressEnum.ToString();
			if (progressPourcentageText.Contains("_"))
			{
				progressPourcentageText = progressPourcentageText.Substring(
								progressPourcentageText.IndexOf('_') + 1);
				if (!Int32.TryParse(progressPourcentageText, out progressPourcentage))
					progressPourcentage = 0;

				int progressEndNumber;
				if (!Int32.TryParse(
						ProgressEnum.XXEnd_1300.ToString().Substring(
							ProgressEnum.XXEnd_1300.ToString().IndexOf('_') + 1), out progressEndNumber))
					progressEndNumber = 1;

				// Decimal division keeps the fraction until the final cast, which truncates.
				// HandleLogin_360 gives 27.
				progressPourcentage = (int)((decimal)progressPourcentage / (decimal)progressEndNumber * 100 );
			}
			Splasher.MyInstance.ReportProgress(progressPourcentage, message);
		}
	}
}
