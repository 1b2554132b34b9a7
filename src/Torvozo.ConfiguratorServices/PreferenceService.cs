using System.Collections.Generic;
using System.Reflection;
using TorvoZo.Windows.Forms;
using Torvozo.Helpers;
using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// Default services above the ObjectPadService class
	/// </summary>
	public class PreferenceService : ObjectPadService, IPreferenceService
	{
		/// <summary>
        /// Create new cash desk preference (cash desk preference pad, main one or root topic
		/// </summary>
		/// <param name="login">User credential</param>
		/// <returns>Preference pad</returns>
        public virtual PreferenceView CreateNewCashDeskPreference(LoginView login)
		{
			// Every method in this stub class traces only when tracking is on, then returns null.
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		/// <summary>
        /// Create new sale profile preference (sale profile preference pad, main one or root topic
		/// </summary>
		/// <param name="login">User credential</param>
		/// <returns>Preference pad</returns>
		public virtual PreferenceView CreateNewSaleProfilePreference(LoginView login)
		{
			// The trace records the current method, so each stub shows up under its own name.
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

		/// <summary>
		/// Create new user preference (user pad, main one or root topic
		/// </summary>
		/// <param name="login">User credential</param>
		/// <returns>Preference pad</returns>
		public virtual PreferenceView CreateNewUserPreference(LoginView login)
		{
			// A user preference is not created by default.
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}
		
		/// <summary>
		/// Get preference right
		/// </summary>
		/// <param name="login">User credential</param>
		/// <returns>Preference pad</returns>
        public virtual ValidationView GetPreferenceRight(LoginView login, PreferenceFunctionEnum function)
		{
			// The function argument is ignored here. Null means no right is reported.
			if (TraceHelper.UseMethodCallTracking)
			{
				ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
			}
			return null;
		}

        /// <summary>
        /// Get current preferences applied at our level
        /// </summary>
        /// <param name="login">user credential</param>
        /// <returns>Preferences applied for this cash desk</returns>
        public virtual PreferenceView GetCurrentPreference(LoginView login)
        {
            // Callers must handle a null preference.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }
        
        /// <summary>
        /// Get a filtered data list
        /// </summary>
        /// <param name="login">User credential</param>
        /// <param name="preferences">Preference use to filter the list</param>
        /// <param name="preferenceDataList">List kind you want to have</param>
        /// <returns>The desired list</returns>
        public virtual ShortView[] GetListItem(LoginView login, PreferenceView preferences, PreferenceDataListEnum preferenceDataList)
        {
            // This overload filters by a preference object. Null is returned, not an empty array.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        /// <summary>
        /// Get a filtered data list
        /// </summary>
        /// <param name="login">User credential</param>
        /// <param name="level">Level use to filter the list</param>
        /// <param name="preferenceDataList">List kind you want to have</param>
        /// <returns>The desired list</returns>
        public virtual ShortView[] GetListItem(LoginView login, SettingsLevelEnum level, PreferenceDataListEnum preferenceDataList)
        {
            // This overload filters by settings level. It also returns null rather than an empty
            // array.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }

        /// <summary>
        /// Get the issuing right
        /// </summary>
        /// <param name="login">credential</param>
        /// <returns>The right</returns>
        public virtual ValidationView GetIssuingRight(LoginView login)
        {
            // No issuing right is given by default.
            if (TraceHelper.UseMethodCallTracking)
            {
                ServicesHelper.TraceMethodNotImplemented(MethodBase.GetCurrentMethod());
            }
            return null;
        }
    }
}
