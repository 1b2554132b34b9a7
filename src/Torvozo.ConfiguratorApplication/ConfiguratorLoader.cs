/*
 * Runs the configurator's startup as a single eagerly created instance. The constructor fills a
 * SplashScreenManager from the application service, falling back to the entry assembly's
 * attributes for empty values. RunApplication then shows the splash and takes the first company
 * and culture. It runs the login form in its own message loop, creates and finalizes the login,
 * and finally runs the main configurator form. The splash is stopped whenever a watched form
 * becomes visible and restarted after a successful login. Calling RunApplication after Dispose
 * throws.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using TorvoZo.Windows.Forms;

using Torvozo.Services;
using Torvozo.ConfiguratorServices;
using Torvozo.PresentationLayer;
using Torvozo.ConfiguratorPresentationLayer;


namespace Torvozo.ConfiguratorApplication
{
    public class ConfiguratorLoader : IDisposable
    {
        /// <summary>
        /// This is private and runs once, from the static field initializer, so MyInstance is the
        /// only instance.
        /// </summary>
        ConfiguratorLoader()
        {
            this.SplashScreenManager = new SplashScreenManager();
            this.SplashScreenManager.WaitingControl = DisplayedWaitingControlEnum.All;

            // The splash settings are captured at construction. Call this method again to pick up
            // changed service values.
            this.UpdateSplaschScreenManagerFromServices();
        }

        public static ConfiguratorLoader MyInstance
        {
            get { return _myInstance; }
        }


        public SplashScreenManager SplashScreenManager
        {
            get;
            private set;
        }

        Boolean Disposed
        {
            get;
            set;
        }


        /// <summary>
        /// After this call, RunApplication throws ObjectDisposedException.
        /// </summary>
        public void Dispose()
        {
            this.SplashScreenManager.Dispose();
            this.Disposed = true;
        }


        public void UpdateSplaschScreenManagerFromServices()
        {
            Assembly configuratorApplicationAssembly = Assembly.GetEntryAssembly();

            // Information about the application...
            this.SplashScreenManager.ApplicationCopyright = ApplicationServiceManager.MyInstance.GetApplicationCopyright();
            if (String.IsNullOrEmpty(this.SplashScreenManager.ApplicationCopyright))
            {
                this.SplashScreenManager.ApplicationCopyright = ((AssemblyCopyrightAttribute)configuratorApplicationAssembly.GetCustomAttributes(typeof(AssemblyCopyrightAttribute), false)[0]).Copyright;
            }

            this.SplashScreenManager.ApplicationIcon = ApplicationServiceManager.MyInstance.GetApplicationIcon();
            this.SplashScreenManager.ApplicationLogo = ApplicationServiceManager.MyInstance.GetApplicationLogoBig();

            this.SplashScreenManager.ApplicationName = ApplicationServiceManager.MyInstance.GetApplicationName();
            if (String.IsNullOrEmpty(this.SplashScreenManager.ApplicationName))
            {
                this.SplashScreenManager.ApplicationName = ((AssemblyTitleAttribute)configuratorApplicationAssembly.GetCustomAttributes(typeof(AssemblyTitleAttribute), false)[0]).Title;
            }

            this.SplashScreenManager.ApplicationVersion = ApplicationServiceManager.MyInstance.GetApplicationVersion();
            if (String.IsNullOrEmpty(this.SplashScreenManager.ApplicationVersion))
            {
                this.SplashScreenManager.ApplicationVersion = configuratorApplicationAssembly.GetName().Version.ToString();
            }

            // Information about the splash...
            this.SplashScreenManager.SplashIcon = this.SplashScreenManager.ApplicationIcon;

            this.SplashScreenManager.SplashTitle = ApplicationServiceManager.MyInstance.GetApplicationTitle();
            if (String.IsNullOrEmpty(this.SplashScreenManager.SplashTitle))
            {
                // This fallback joins the company attribute and the application name. For example,
                // "Org" and "Configurator" give "Org - Configurator", while an empty company gives
                // "Configurator".
                this.SplashScreenManager.SplashTitle = ((AssemblyCompanyAttribute)configuratorApplicationAssembly.GetCustomAttributes(typeof(AssemblyCompanyAttribute), false)[0]).Company;
                if (this.SplashScreenManager.SplashTitle.Length > 0)
                {
                    this.SplashScreenManager.SplashTitle += " - ";
                }
                // This relies on ApplicationName having been resolved above, fallback included, so
                // the order of these steps matters.
                this.SplashScreenManager.SplashTitle += this.SplashScreenManager.ApplicationName;
            }

            this.SplashScreenManager.CopyrightText = ApplicationServiceManager.MyInstance.GetCopyrightText();
            if (String.IsNullOrEmpty(this.SplashScreenManager.CopyrightText))
            {
                // Falls back to ApplicationCopyright, which already went through its own assembly
                // fallback.
                this.SplashScreenManager.CopyrightText = this.SplashScreenManager.ApplicationCopyright;
            }
        }

        public void RunApplication()
        {
            if (this.Disposed)
            {
                throw new ObjectDisposedException(this.GetType().Name);
            }

            // The splash is shown before any login service call, so the user sees progress during
            // them.
            Splasher.MyInstance.Start(this.SplashScreenManager);

            #region Company ...

            // Only the first company is used. With none, _company stays null and is passed as-is
            // to the login manager and CreateLogin.
            CompanyView[] companyViews = LoginServiceManager.MyInstance.GetCompanies();
            if (companyViews != null && companyViews.Length > 0)
            {
                _company = companyViews[0];
            }

            #endregion

            String progressText = null;
            // Reads a non-public ProgressText property declared on the first open form's own type,
            // through reflection. If no form is open or the property is absent, the text stays
            // null.
            if (System.Windows.Forms.Application.OpenForms.Count > 0)
            {
                Form frm = System.Windows.Forms.Application.OpenForms[0];
                if (frm != null)
                {
                    PropertyInfo propertyInfo = frm.GetType().GetProperty("ProgressText", BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.DeclaredOnly);
                    if (propertyInfo != (PropertyInfo)null)
                    {
                        progressText = (String)propertyInfo.GetValue(frm, null);
                    }
                }
            }

            // Progress advances through fixed steps: 10, 20, 50, 70, 80 and 100.
            Splasher.MyInstance.ReportProgress(10, progressText);


            #region Culture ...

            CultureView currentCultureView = null;
            CultureView[] availableCultureViews = LoginServiceManager.MyInstance.GetCultures();
            if (availableCultureViews != null && availableCultureViews.Length > 0)
            {
                // The first available culture becomes the login culture. It stays null when the
                // service returns none.
                currentCultureView = availableCultureViews[0];
            }

            #endregion
            
            Splasher.MyInstance.ReportProgress(20, progressText);


            #region Login View ...

            LoginView loginView = null;

            // The login form is disposed inside the inner block, but the manager outlives it so
            // its DialogResult and UserView can be read afterwards.
            using (LoginWindowManager loginWindowManager = new LoginWindowManager(_company))
            {
                using (FormLogin formLogin = new FormLogin(loginWindowManager))
                {
                    // Showing the login form stops the splash through Form_VisibleChanged.
                    formLogin.VisibleChanged += new EventHandler(this.Form_VisibleChanged);

                    Splasher.MyInstance.ReportProgress(50, progressText);

                    // Application.Run blocks in a message loop until the login form closes.
                    System.Windows.Forms.Application.Run(formLogin);
                    System.Windows.Forms.Application.DoEvents();
                }

                if (loginWindowManager.DialogResult == DialogResult.OK)
                {
                    // The splash was stopped when the login form appeared, so it is started again
                    // for the rest of startup.
                    Splasher.MyInstance.Start(this.SplashScreenManager);
                    Splasher.MyInstance.ReportProgress(50, progressText);

                    loginView = LoginServiceManager.MyInstance.CreateLogin(_company, loginWindowManager.UserView, currentCultureView);
                }
            }

            // Check login
            if (loginView == null)
            {
                // A cancelled login dialog, or a null result from CreateLogin, ends startup
                // silently after stopping the splash.
                Splasher.MyInstance.Stop();
                return;
            }

            #endregion

            Splasher.MyInstance.ReportProgress(70, progressText);


            #region Login ...

            // A null result counts as success. Only an explicit false stops startup, and its
            // message is shown after the splash is stopped.
            ValidationView loginValidationView = LoginServiceManager.MyInstance.FinalizeLoginProcess(loginView);
            if (loginValidationView != null && !loginValidationView.Value)
            {
                Splasher.MyInstance.Stop();
                StandardMessageBox.Show(loginValidationView.Message, ApplicationServiceManager.MyInstance.GetApplicationTitle(), StandardMessageBoxButtons.Ok, StandardMessageBoxIcon.Error, String.Empty);
                return;
            }
            
            #endregion

            Splasher.MyInstance.ReportProgress(80, progressText);


            #region Show configurator ...

            FormConfigurator configuratorForm = new FormConfigurator(new ConfiguratorWindowManager(loginView));
            // Forces the form's control to be created before the message loop starts.
            configuratorForm.CreateControl();
            configuratorForm.VisibleChanged += new EventHandler(this.Form_VisibleChanged);

            Splasher.MyInstance.ReportProgress(100, progressText);

            // This blocks until the configurator form closes, after which the splash resources are
            // released.
            System.Windows.Forms.Application.Run(configuratorForm);
            System.Windows.Forms.Application.DoEvents();

            Splasher.MyInstance.Dispose();
            this.SplashScreenManager.Dispose();

            #endregion
        }


        /// <summary>
        /// Only reacts when a Form becomes visible. It brings that form to the front and stops the
        /// splash, and ignores the form being hidden.
        /// </summary>
        void Form_VisibleChanged(object sender, EventArgs e)
        {
            if (sender is Form)
            {
                Form form = (Form)sender;
                if (form.Visible)
                {
                    form.Activate();
                    Splasher.MyInstance.Stop();
                }
            }
        }


        /// <summary>
        /// Set in RunApplication and used for both the login window manager and CreateLogin.
        /// </summary>
        CompanyView _company;
        
        /// <summary>
        /// Created during static initialization, which runs the constructor and its service calls
        /// the first time the class is used.
        /// </summary>
        static ConfiguratorLoader _myInstance = new ConfiguratorLoader();
    }
}
