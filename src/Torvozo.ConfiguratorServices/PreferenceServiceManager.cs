using System.Collections.Generic;
using System.Reflection;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
    /// <summary>
    /// Instanciate all registered or default services
    /// </summary>
    public sealed class PreferenceServiceManager : ObjectPadServiceManager, IPreferenceService
    {
        // static instance
        private static PreferenceServiceManager _myInstance;

        /// <summary>
        /// Constructor hidden cause the class is "static equivalent" in an OOP Context
        /// </summary>
        private PreferenceServiceManager()
        {
        }

        /// <summary>
        /// Return instance
        /// </summary>
        public static PreferenceServiceManager MyInstance
        {
            get
            {
                // Lazy singleton with no locking.
                if (_myInstance == null)
                {
                    _myInstance = new PreferenceServiceManager();
                }
                return _myInstance;
            }
        }

        /// <summary>
        /// Create new cash desk preference (cash desk preference pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Preference pad</returns>
        public PreferenceView CreateNewCashDeskPreference(LoginView login)
        {
            // One-element array matching the login parameter.
            object[] arguments = 
				{
					login
				};
            // Matched by method name and signature, so CreateNewCashDeskPreference must keep the
            // same shape as on IPreferenceService.
            return (PreferenceView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
        
        /// <summary>
		/// Create new sale profile preference (sale profile preference pad, main one or root topic
		/// </summary>
		/// <param name="login">User credential</param>
		/// <returns>Preference pad</returns>
		public PreferenceView CreateNewSaleProfilePreference(LoginView login)
		{
			// Same dispatch pattern as the other methods: the arguments follow parameter order.
			object[] arguments = 
			{
				login
			};
			return (PreferenceView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
		}

        /// <summary>
        /// Create new user preference (user pad, main one or root topic
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Preference pad</returns>
        public PreferenceView CreateNewUserPreference(LoginView login)
        {
            object[] arguments = 
				{
					login
				};
            // The cast needs a registered service returning PreferenceView or null.
            return (PreferenceView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
        
        /// <summary>
        /// Get preference right
        /// </summary>
        /// <param name="login">User credential</param>
        /// <returns>Preference pad</returns>
        public ValidationView GetPreferenceRight(LoginView login, PreferenceFunctionEnum function)
        {
            // The login and function values must be in this order to match the service signature.
            object[] arguments =
            {
                login, function
            };
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }

        /// <summary>
        /// Get current preferences applied at our level
        /// </summary>
        /// <param name="login">user credential</param>
        /// <returns>Preferences applied for this cash desk</returns>
        public PreferenceView GetCurrentPreference(LoginView login)
        {
            // Forwards the login only; the service decides which level applies.
            object[] arguments = 
            {
				login
			};
            return (PreferenceView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }

        /// <summary>
        /// Get a filtered data list
        /// </summary>
        /// <param name="preference">Preference use to filter the list</param>
        /// <param name="preferenceDataList">List kind you want to have</param>
        /// <returns>The desired list</returns>
        public ShortView[] GetListItem(LoginView login, PreferenceView preference, PreferenceDataListEnum preferenceDataList)
        {
            // The preference overload of GetListItem. Overload resolution depends on the current
            // method's parameter types, so both overloads must stay distinct.
            object[] arguments = 
			{
				login, preference, preferenceDataList 
			};
            return (ShortView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }

        /// <summary>
        /// Get a filtered data list
        /// </summary>
        /// <param name="level">Level use to filter the list</param>
        /// <param name="preferenceDataList">List kind you want to have</param>
        /// <returns>The desired list</returns>
        public ShortView[] GetListItem(LoginView login, SettingsLevelEnum level, PreferenceDataListEnum preferenceDataList)
        {
            // The level overload. The second argument is a SettingsLevelEnum rather than a
            // PreferenceView.
            object[] arguments =
			{
				login, level, preferenceDataList
			};
            return (ShortView[])ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }

        /// <summary>
        /// Get the issuing right
        /// </summary>
        /// <param name="login">credential</param>
        /// <returns>The right</returns>
        public ValidationView GetIssuingRight(LoginView login)
        {
            object[] arguments =
            {
                login
            };
            // The result may be null if no service answers.
            return (ValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), arguments);
        }
    }
}
