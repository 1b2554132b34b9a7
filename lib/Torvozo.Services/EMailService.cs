using System;
using System.Collections.Generic;
using System.Reflection;

namespace Torvozo.Services
{
    /// <summary>
    /// How e-mails are sent: the SMTP server and port, the account, encryption and the sender.
    /// </summary>
    [Serializable]
    public class EMailConfigurationView : BaseView
    {
        public string SMTPServerAddress { get; set; }
        public int SMTPPortNumber { get; set; }
        public string Login { get; set; }
        public string Password { get; set; }
        public bool UseSSLEncryption { get; set; }
        public string ShipperAddress { get; set; }
        public string FeedbackEMailAddress { get; set; }
    }

    public interface IEMailService
    {
        EMailConfigurationView GetEMailConfiguration();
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
    }
}
