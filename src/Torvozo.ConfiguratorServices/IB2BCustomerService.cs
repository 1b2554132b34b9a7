using System;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.ConfiguratorServices.B2BCustomerService :
	///  Diese Serverklasse analysiert alle an den jeweiligen Action Pad gestellten Fragen bzw.
	///  gewählten Aktionen ohne die Entscheidungen zu treffen.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann
	///  weiterarbeitet.
	///  
	///  Siehe: Dotnet-ClientControl.Dialogs.B2BCustomerForm
	/// </summary>
	public interface IB2BCustomerService : Torvozo.Services.IObjectPadService
	{
		/// <summary>
		/// Query to create a new B2BCustomer 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new B2BCustomer.</returns>
		B2BCustomerView CreateNewB2BCustomer(Torvozo.Services.LoginView login);
	}
}
