using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using Torvozo.Helpers;

namespace Torvozo.Services
{
    /// <summary>
    /// Who the application is: name, title, icon, logos, copyright and version.
    /// </summary>
    public interface IApplicationService
    {
        string GetApplicationName();
        string GetApplicationTitle();
        Icon GetApplicationIcon();
        Image GetApplicationLogoSmall();
        Image GetApplicationLogoBig();
        string GetApplicationCopyright();
        string GetApplicationVersion();
        string GetCopyrightText();
        ValidationView GetApplicationRight(ApplicationFunctionEnum applicationFunction);
        string GetHelpFilePath(LoginView login);
        ValidationView IsApplicationConfigurationLevelChoiceAllowed();
        ValidationView IsApplicationSoftwareUpdateAllowed(LoginView login);
        ValidationView IsApplicationSoftwareUpdateAvailable();
        ValidationView UpdateApplicationSoftware();
        ValidationView DoNotUpdateApplicationSoftware();
    }

    /// <summary>
    /// Default application service: every question is traced as not implemented and answered with
    /// null; a provider overrides what it serves.
    /// </summary>
    public class ApplicationService : IApplicationService
    {
        private static object NotImplemented(MethodBase method)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(method);
            }
            return null;
        }

        public virtual string GetApplicationName() { return (string)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual string GetApplicationTitle() { return (string)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual Icon GetApplicationIcon() { return (Icon)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual Image GetApplicationLogoSmall() { return (Image)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual Image GetApplicationLogoBig() { return (Image)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual string GetApplicationCopyright() { return (string)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual string GetApplicationVersion() { return (string)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual string GetCopyrightText() { return (string)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView GetApplicationRight(ApplicationFunctionEnum applicationFunction) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual string GetHelpFilePath(LoginView login) { return (string)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView IsApplicationConfigurationLevelChoiceAllowed() { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView IsApplicationSoftwareUpdateAllowed(LoginView login) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView IsApplicationSoftwareUpdateAvailable() { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView UpdateApplicationSoftware() { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView DoNotUpdateApplicationSoftware() { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
    }

    /// <summary>
    /// Forwards the application questions to the registered services; the first answer given is
    /// kept.
    /// </summary>
    public sealed class ApplicationServiceManager : IApplicationService
    {
        private static ApplicationServiceManager _myInstance;

        private ApplicationServiceManager()
        {
        }

        public static ApplicationServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new ApplicationServiceManager();
                }
                return _myInstance;
            }
        }

        private List<IApplicationService> _registeredServices;

        public List<IApplicationService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IApplicationService>();
                }
                return _registeredServices;
            }
        }

        private object Call(MethodBase method)
        {
            return ServicesHelper.CallMethod(RegisteredServices, method);
        }

        public string GetApplicationName() { return (string)Call(MethodBase.GetCurrentMethod()); }
        public string GetApplicationTitle() { return (string)Call(MethodBase.GetCurrentMethod()); }
        public Icon GetApplicationIcon() { return (Icon)Call(MethodBase.GetCurrentMethod()); }
        public Image GetApplicationLogoSmall() { return (Image)Call(MethodBase.GetCurrentMethod()); }
        public Image GetApplicationLogoBig() { return (Image)Call(MethodBase.GetCurrentMethod()); }
        public string GetApplicationCopyright() { return (string)Call(MethodBase.GetCurrentMethod()); }
        public string GetApplicationVersion() { return (string)Call(MethodBase.GetCurrentMethod()); }
        public string GetCopyrightText() { return (string)Call(MethodBase.GetCurrentMethod()); }
        public ValidationView GetApplicationRight(ApplicationFunctionEnum applicationFunction) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), applicationFunction); }
        public string GetHelpFilePath(LoginView login) { return (string)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), login); }
        public ValidationView IsApplicationConfigurationLevelChoiceAllowed() { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod()); }
        public ValidationView IsApplicationSoftwareUpdateAllowed(LoginView login) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login); }
        public ValidationView IsApplicationSoftwareUpdateAvailable() { return (ValidationView)Call(MethodBase.GetCurrentMethod()); }
        public ValidationView UpdateApplicationSoftware() { return (ValidationView)Call(MethodBase.GetCurrentMethod()); }
        public ValidationView DoNotUpdateApplicationSoftware() { return (ValidationView)Call(MethodBase.GetCurrentMethod()); }
    }
}

namespace Torvozo.Services
{
    /// <summary>
    /// The application functions whose right is asked of the application service.
    /// </summary>
    public enum ApplicationFunctionEnum
    {
        ActionPad = 0,
        CashDeskActionPadGenerateAllowEmptyListOfData,
        BibCustomRightSet
    }
}
