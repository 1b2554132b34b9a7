/*
 * Empty base implementation of IPreferencesService. Every virtual method traces itself through
 * ServicesHelper.TraceMethodNotImplemented when TraceHelper.UseMethodCallTracking is on, then
 * returns null. Derived services override the rights, read, validate, write and permission methods
 * they handle.
 */
using System.Reflection;

using Torvozo.Helpers;
using Torvozo.Services;



namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// This class provides an empty implementation of the services provided by <see cref="IPreferencesService"/>.
	/// It may be used as an optional base class when implementing a <see cref="IPreferencesService"/>.
	/// </summary>
	public class PreferencesService : IPreferencesService
	{
		#region IPreferencesService Members

		public virtual ValidationView GetPreferencesRight(LoginView login, PreferencesFunctionEnum function)
		{
		  if (TraceHelper.UseMethodCallTracking)
		  {
        ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
      }
		  return null;
		}

		public virtual PreferencesView GetPreferences()
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		/// <summary>
		/// Overload keyed by the settings level; like the parameterless GetPreferences, it returns
		/// null here.
		/// </summary>
		public virtual PreferencesView GetPreferences(SettingsLevelEnum levelToUpdate)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		/// <summary>
		/// Returns null rather than a PreferencesValidationView, so no AllIsOK value or failure is
		/// reported.
		/// </summary>
		public virtual PreferencesValidationView ValidatePreferences(PreferencesView preferences)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		public virtual ValidationView SetPreferences(PreferencesView preferences)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		/// <summary>
		/// Returns null as well, the same value GetPreferencesRight gives.
		/// </summary>
		public virtual ValidationView IsPreferencesModificationAllowed(LoginView login)
		{
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		#endregion
	}

}
