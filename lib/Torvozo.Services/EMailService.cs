using System;
using System.Collections.Generic;
using System.Reflection;

namespace Torvozo.Services
{
    /// <summary>
    /// How e-mails are sent: the SMTP server and port, the account, encryption and the sender.
    /// </summary>
    [Serializable]
    public class EMailConfigurationView : ConfigurationView
    {
        public EMailConfigurationView(SettingsLevelEnum level)
            : base(Guid.NewGuid().ToString(), string.Empty, level)
        {
        }

        public string SMTPServerAddress { get; set; }
        public int SMTPPortNumber { get; set; }
        public string Login { get; set; }
        public string Password { get; set; }
        public bool UseSSLEncryption { get; set; }
        public string ShipperAddress { get; set; }
        public string FeedbackEMailAddress { get; set; }
    }

    /// <summary>
    /// What is missing in an e-mail configuration.
    /// </summary>
    public enum EMailConfigurationValidationValueEnum
    {
        Valid,
        MissingSMTPServer,
        MissingPort,
        MissingLogin,
        MissingPassword,
        MissingEMailAddressShipper,
        MissingEMailAddressFeedback
    }

    /// <summary>
    /// The answer of the check of an e-mail configuration: what is missing and the message to show.
    /// </summary>
    [Serializable]
    public class EMailConfigurationValidationView : BaseView
    {
        public EMailConfigurationValidationView(EMailConfigurationValidationValueEnum value, string message)
        {
            Value = value;
            Message = message;
        }

        public EMailConfigurationValidationValueEnum Value { get; set; }
        public string Message { get; set; }
    }

    public interface IEMailService
    {
        EMailConfigurationView GetEMailConfiguration();
        EMailConfigurationView GetEMailConfiguration(SettingsLevelEnum levelToUpdate);
        EMailConfigurationValidationView ValidateEMailConfiguration(EMailConfigurationView eMailConfigurationView);
        ValidationView SetEMailConfiguration(EMailConfigurationView eMailConfigurationView);
        ValidationView IsEMailConfigurationModificationAllowed(LoginView login);
        ValidationView SendEMail(EMailConfigurationView eMailConfigurationView, EMailView eMail);
    }

    /// <summary>
    /// Forwards the e-mail questions to the registered services; the first answer given is kept.
    /// </summary>
    public sealed class EMailServiceManager : IEMailService
    {
        private static EMailServiceManager _myInstance;

        private EMailServiceManager()
        {
        }

        public static EMailServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new EMailServiceManager();
                }
                return _myInstance;
            }
        }

        private List<IEMailService> _registeredServices;

        public List<IEMailService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<IEMailService>();
                }
                return _registeredServices;
            }
        }

        public EMailConfigurationView GetEMailConfiguration()
        {
            return (EMailConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod());
        }

        /// <summary>
        /// The configuration with the settings kept at the level given applied.
        /// </summary>
        public EMailConfigurationView GetEMailConfiguration(SettingsLevelEnum levelToUpdate)
        {
            return (EMailConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), levelToUpdate);
        }

        public EMailConfigurationValidationView ValidateEMailConfiguration(EMailConfigurationView eMailConfigurationView)
        {
            return (EMailConfigurationValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), eMailConfigurationView);
        }

        public ValidationView SetEMailConfiguration(EMailConfigurationView eMailConfigurationView)
        {
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), eMailConfigurationView);
        }

        /// <summary>
        /// Allowed only when every registered service allows it.
        /// </summary>
        public ValidationView IsEMailConfigurationModificationAllowed(LoginView login)
        {
            return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login);
        }

        /// <summary>
        /// Sends the e-mail through the configuration given; the first registered service that
        /// answers has sent it.
        /// </summary>
        public ValidationView SendEMail(EMailConfigurationView eMailConfigurationView, EMailView eMail)
        {
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), eMailConfigurationView, eMail);
        }
    }
}
