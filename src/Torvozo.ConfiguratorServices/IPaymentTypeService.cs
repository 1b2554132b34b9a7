namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	///  Vgl. Torvozo.Configurator.PaymentTypeService :
	///  Diese Serverklasse analysiert alle an den jeweiligen Payment-Editor gestellten Fragen bzw. gewählten Aktionen
	///  ohne die Entscheidungen zu treffen.
	/// 
	///  Die entgegengenommenen Eingaben, insbesondere die Auswahl von Objekten,
	///  gibt es an den Aufrufer weiter. Dieser entscheidet, ob und ggf. wie er dann weiterarbeitet.
	///  
	///  Siehe: Client.PaymentForm
	/// </summary>
	public interface IPaymentTypeService : Torvozo.Services.IObjectPadService
	{
		/// <summary>
		/// Query to create a new paymentType 
		/// </summary>
		/// <param name="login">LoginView</param>
		/// <returns>The new payment type</returns>
		PaymentTypeView CreateNewPaymentType(Torvozo.Services.LoginView login);
	}
}
