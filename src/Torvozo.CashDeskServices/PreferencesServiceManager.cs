/*
 * Singleton implementing IPreferencesService by forwarding each call to the services in
 * RegisteredServices. Each call passes its arguments packed into an object array, plus its own
 * MethodBase. Rights, writing and the modification check use
 * ServicesHelper.CallMethodWithIntersection, while reading and validating use CallMethod.
 * MyInstance and the list are both created on first access.
 */
using System.Collections.Generic;
using System.Reflection;

using Torvozo.Services;



namespace Torvozo.CashDeskServices
{
	public sealed class PreferencesServiceManager : IPreferencesService
	{
		#region Singleton design pattern, must be top-most within class for C# field initializer compatibility!!
		private static PreferencesServiceManager _myInstance = null;
		public static PreferencesServiceManager MyInstance
		{
			get
			{
				if (_myInstance == null)
				{
					_myInstance = new PreferencesServiceManager();
				}
				return _myInstance;
			}
		}
		private PreferencesServiceManager()
		{
		}
		#endregion



		#region properties
    /// <summary>
    /// Null until RegisteredServices is first read; the getter then creates an empty list for
    /// callers to fill.
    /// </summary>
    private  List<IPreferencesService> _registeredServices;
	  public  List<IPreferencesService> RegisteredServices
	  {
	    get { 
        if (_registeredServices == null)
        {
          _registeredServices = new List<IPreferencesService>();
        }
        return _registeredServices; 
      }
	  }
	  #endregion



		#region IPreferencesService Members

    public ValidationView GetPreferencesRight(LoginView login, PreferencesFunctionEnum function)
    {
      object[] parameter = { login, function };
      return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
    }

		public PreferencesView GetPreferences()
		{
			// No arguments, so a null array rather than an empty one is passed.
			object[] parameter = null;
			return (PreferencesView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public PreferencesView GetPreferences(SettingsLevelEnum levelToUpdate)
		{
			object[] parameter = { levelToUpdate };
			// The level is the only argument and is passed as a one-element array.
			return (PreferencesView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public PreferencesValidationView ValidatePreferences(PreferencesView preferences)
		{
			object[] parameter = { preferences };
			return (PreferencesValidationView)ServicesHelper.CallMethod(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public ValidationView SetPreferences(PreferencesView preferences)
		{
			object[] parameter = { preferences };
			// Setting goes through the intersection helper, while ValidatePreferences above uses
			// CallMethod.
			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		public ValidationView IsPreferencesModificationAllowed(LoginView login)
		{
			object[] parameter = { login };
			return (ValidationView)ServicesHelper.CallMethodWithIntersection(RegisteredServices, MethodBase.GetCurrentMethod(), parameter);
		}

		#endregion
	}

}
