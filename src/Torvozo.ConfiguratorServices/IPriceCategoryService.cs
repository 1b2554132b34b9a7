using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.ConfiguratorServices.PriceCategoryService :
	///  Diese Serverklasse analysiert alle an den jeweiligen PriceCategory-Editor gestellten Fragen bzw. gewählten Aktionen
	///  ohne die Entscheidungen zu treffen.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann weiterarbeitet.
	///  
	///  Siehe: Dotnet-ClientControl.Dialogs.PriceCategoryForm
	/// </summary>
	public interface IPriceCategoryService : IObjectPadService
	{
		/// <summary>
		///  Query to create a new price category
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new price category.</returns>
		PriceCategoryView CreateNewPriceCategory(LoginView login);
	}
}
