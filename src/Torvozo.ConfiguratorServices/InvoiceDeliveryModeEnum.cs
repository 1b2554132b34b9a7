using System;

namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// As flags, Paper | Email gives 3, meaning both delivery modes at once.
	/// </summary>
	[Flags]
	public enum InvoiceDeliveryModeEnum : int
	{
    /// <summary>
    /// The customer receives the invoice by mail
    /// </summary>
    Paper = 1,
		Email = 2,
		PaperAndEmail = Paper | Email,
	}
}
