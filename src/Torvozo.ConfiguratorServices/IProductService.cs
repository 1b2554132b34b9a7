using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.ConfiguratorServices.ProductService :
	///  Diese Serverklasse analysiert alle an den jeweiligen Produkt-Editor gestellten Fragen bzw. gewählten Aktionen
	///  ohne die Entscheidungen zu treffen.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann weiterarbeitet.
	///  
	///  Siehe: Dotnet-ClientControl.Dialogs.ProductForm
	/// </summary>
	public interface IProductService : IObjectPadService
	{
		/// <summary>
		/// Query to create a new product 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new product</returns>
		ProductView CreateNewProduct(LoginView login);
	}
}
