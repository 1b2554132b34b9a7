using Torvozo.Services;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.Configurator.CatalogService :
	///  Diese Serverklasse analysiert alle an den jeweiligen Katalog-Editor gestellten Fragen bzw. gewählten Aktionen
	///  ohne die Entscheidungen zu treffen.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann weiterarbeitet.
	///  
	///  Siehe: Client.ConfigurationForm
	/// </summary>
	public interface ICatalogService : IObjectPadService
	{
		/// <summary>
		/// Creates a catalog for the given login, like the other CreateNew calls of the pad
		/// services; per the summary, the caller decides whether to continue with it.
		/// </summary>
		CatalogView CreateNewCatalog(LoginView login);
	}
}
