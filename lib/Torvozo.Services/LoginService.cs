using System;
using System.Collections.Generic;
using System.Reflection;
using Torvozo.Helpers;

namespace Torvozo.Services
{
    /// <summary>
    /// The answer to a login attempt.
    /// </summary>
    public enum LoginValidationValueEnum
    {
        Valid = 0,
        CompanyNotValid,
        UserNotValid,
        UserPasswordNotValid,
        MustChangeUserPassword
    }

    [Serializable]
    public class LoginValidationView : BaseView
    {
        public LoginValidationView(LoginValidationValueEnum value)
            : this(value, string.Empty)
        {
        }

        public LoginValidationView(LoginValidationValueEnum value, string message)
        {
            Value = value;
            Message = message;
        }

        public LoginValidationValueEnum Value { get; set; }
        public string Message { get; set; }
    }

    /// <summary>
    /// Who may log in: the companies and cultures offered, the users, the check of a user's
    /// password, and the login made of them.
    /// </summary>
    public interface ILoginService
    {
        CompanyView[] GetCompanies();
        CultureView[] GetCultures();
        LoginValidationView ValidateLogin(CompanyView company, UserView user, string userPassword);
        string TranslateUserId(CompanyView company, string userId);
        UserView GetUser(string userId);
        LoginView CreateLogin(CompanyView company, UserView user, CultureView culture);
        ValidationView FinalizeLoginProcess(LoginView login);
    }

    /// <summary>
    /// Default login service: every question is traced as not implemented and answered with null;
    /// a provider overrides what it serves.
    /// </summary>
    public class LoginService : ILoginService
    {
        private static object NotImplemented(MethodBase method)
        {
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(method);
            }
            return null;
        }

        public virtual CompanyView[] GetCompanies() { return (CompanyView[])NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual CultureView[] GetCultures() { return (CultureView[])NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual LoginValidationView ValidateLogin(CompanyView company, UserView user, string userPassword) { return (LoginValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual string TranslateUserId(CompanyView company, string userId) { return (string)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual UserView GetUser(string userId) { return (UserView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual LoginView CreateLogin(CompanyView company, UserView user, CultureView culture) { return (LoginView)NotImplemented(MethodBase.GetCurrentMethod()); }
        public virtual ValidationView FinalizeLoginProcess(LoginView login) { return (ValidationView)NotImplemented(MethodBase.GetCurrentMethod()); }
    }

    /// <summary>
    /// Forwards the login questions to the registered services: the companies and cultures of all
    /// of them, the finalization that all of them accept, and otherwise the first answer given.
    /// </summary>
    public sealed class LoginServiceManager : ILoginService
    {
        private static LoginServiceManager _myInstance;

        private LoginServiceManager()
        {
        }

        public static LoginServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new LoginServiceManager();
                }
                return _myInstance;
            }
        }

        private List<ILoginService> _registeredServices;

        public List<ILoginService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ILoginService>();
                }
                return _registeredServices;
            }
        }

        public CompanyView[] GetCompanies() { return (CompanyView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod()); }
        public CultureView[] GetCultures() { return (CultureView[])ServicesHelper.CallMethodWithUnion(RegisteredServices, MethodBase.GetCurrentMethod()); }
        public LoginValidationView ValidateLogin(CompanyView company, UserView user, string userPassword) { return (LoginValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), company, user, userPassword); }
        public string TranslateUserId(CompanyView company, string userId) { return (string)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), company, userId); }
        public UserView GetUser(string userId) { return (UserView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), userId); }
        public LoginView CreateLogin(CompanyView company, UserView user, CultureView culture) { return (LoginView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), company, user, culture); }
        public ValidationView FinalizeLoginProcess(LoginView login) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login); }
    }
}
