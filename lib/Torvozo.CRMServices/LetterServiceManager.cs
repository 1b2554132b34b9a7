using System.Collections.Generic;
using System.Reflection;
using Torvozo.Services;

namespace Torvozo.CRMServices
{
    /// <summary>
    /// Forwards the letter configuration questions to the registered services: the modification right is what all of them grant, any other answer is the first one given.
    /// </summary>
    public sealed class LetterServiceManager : ILetterService
    {
        private static LetterServiceManager _myInstance;

        private LetterServiceManager()
        {
        }

        public static LetterServiceManager MyInstance
        {
            get
            {
                if (_myInstance == null)
                {
                    _myInstance = new LetterServiceManager();
                }
                return _myInstance;
            }
        }

        private List<ILetterService> _registeredServices;

        public List<ILetterService> RegisteredServices
        {
            get
            {
                if (_registeredServices == null)
                {
                    _registeredServices = new List<ILetterService>();
                }
                return _registeredServices;
            }
        }

        public LetterConfigurationView GetLetterConfiguration() { return (LetterConfigurationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod()); }
        public AttributeTypeView[] GetLetterConfigurationDefaultTemplates() { return (AttributeTypeView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod()); }
        public ValidationView IsLetterConfigurationModificationAllowed(LoginView login) { return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), login); }
        public ValidationView SetLetterConfiguration(LetterConfigurationView letterConfiguration) { return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), letterConfiguration); }
        public LetterConfigurationValidationView ValidateLetterConfiguration(LetterConfigurationView letterConfiguration) { return (LetterConfigurationValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), letterConfiguration); }
    }
}
