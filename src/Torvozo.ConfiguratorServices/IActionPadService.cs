using System;

using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.ConfiguratorServices.ActionPadService :
	///  Diese Serverklasse analysiert alle an den jeweiligen Action Pad gestellten Fragen bzw.
	///  gewählten Aktionen ohne die Entscheidungen zu treffen.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann
	///  weiterarbeitet.
	///  
	///  Siehe: Dotnet-ClientControl.Dialogs.ActionPadForm
	/// </summary>
	public interface IActionPadService : IObjectPadService
	{
		/// <summary>
		/// Query to create a action pad 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new action pad</returns>
		ActionPadView CreateNewActionPad(LoginView login);
	}
}
