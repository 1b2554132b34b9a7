using System;
using System.Reflection;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class ActionPadServiceManager : ObjectPadServiceManager, IActionPadService
    {
        // static instance
        private static ActionPadServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private ActionPadServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static ActionPadServiceManager MyInstance
        {
            get
            {
                // Lazy creation with no lock, so two threads calling at first use could each build
                // an instance.
                if (_myInstance == null)
                {
                    _myInstance = new ActionPadServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Create new action pad (activities, groups, boarding action, ...)
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Action pad</returns>
        public ActionPadView CreateNewActionPad(LoginView login)
        {
            // Argument order must match the parameter list, because the call is matched by
            // reflection on the current method.
            object[] arguments = 
			{
				login
			};
            // Dispatch goes by the current method's signature to the registered services. Renaming
            // this method without renaming the service method breaks the match.
            return (ActionPadView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
    }
}
