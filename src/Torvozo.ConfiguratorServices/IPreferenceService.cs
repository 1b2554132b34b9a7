using System;

using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.ConfiguratorServices.PreferenceService :
	///  Diese Serverklasse analysiert alle an den jeweiligen Action Pad gestellten Fragen bzw.
	///  gewählten Aktionen ohne die Entscheidungen zu treffen.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann
	///  weiterarbeitet.
	///  
	///  Siehe: Dotnet-ClientControl.Dialogs.PreferenceForm
	/// </summary>
	public interface IPreferenceService : IObjectPadService
	{
		/// <summary>
		/// Query to create a cash desk preference 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new preference.</returns>
		PreferenceView CreateNewCashDeskPreference(LoginView login);

		/// <summary>
		/// Query to create a sale profile preference 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new preference.</returns>
		PreferenceView CreateNewSaleProfilePreference(LoginView login);

		/// <summary>
		/// Query to create a user preference 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new preference.</returns>
		PreferenceView CreateNewUserPreference(LoginView login);

		/// <summary>
		/// Get the righ to create an preference 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <param name="function">PreferenceFunctionEnum</param>
		/// <returns>ValidationView</returns>
		ValidationView GetPreferenceRight(LoginView login, PreferenceFunctionEnum function);

		/// <summary>
		/// Get the current preference
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>PreferenceView</returns>
		PreferenceView GetCurrentPreference(LoginView login);

		/// <summary>
		/// Get a list of specific items of a preference
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <param name="preference">>PreferenceView</param>
		/// <param name="preferenceDataList">PreferenceDataListEnum</param>
		/// <returns>ShortView[]</returns>
		ShortView[] GetListItem(LoginView login, PreferenceView preference, PreferenceDataListEnum preferenceDataList);

		/// <summary>
		/// Get a list of specific items of a preference
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <param name="level">SettingsLevelEnum</param>
		/// <param name="preferencesDataList">PreferenceDataListEnum</param>
		/// <returns>ShortView[]</returns>
		ShortView[] GetListItem(LoginView login, SettingsLevelEnum level, PreferenceDataListEnum preferencesDataList);

		/// <summary>
		/// Get the information if the registered user is entitled to serve at a defined cash desk
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>ValidationView</returns>
		ValidationView GetIssuingRight(LoginView login);
	}
}
