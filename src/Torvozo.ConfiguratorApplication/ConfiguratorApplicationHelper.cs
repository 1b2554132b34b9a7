/*
 * Decides whether the preference object pad may be shown for a login, allowing it unless the
 * service explicitly denies it.
 */
using Torvozo.Services;
using Torvozo.ConfiguratorServices;
using Torvozo.PresentationLayer;
using Torvozo.Application;
using Torvozo.ConfiguratorPresentationLayer;


namespace Torvozo.ConfiguratorApplication
{
    static public class ConfiguratorApplicationHelper
    {
        /// <summary>
        /// Returns false only when the service returns a validation view whose Value is false.
        /// </summary>
        static public bool IsDisplayPreferenceObjectPadAllowed(LoginView login)
        {
            ValidationView validationView = PreferenceServiceManager.MyInstance.GetObjectPadRight(login, ObjectPadFunctionEnum.DisplayPreference);
            return (validationView == null || validationView.Value);
        }
    }
}
