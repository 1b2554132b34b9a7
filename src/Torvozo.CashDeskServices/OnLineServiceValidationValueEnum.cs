/*
 * Results of checking one online service's settings, with AllIsOK at 0 and the server, port,
 * protocol, address and timeout problems at 1 to 5.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- OnLineServiceValidationValueEnum --------------------------
	public enum OnLineServiceValidationValueEnum
	{
		AllIsOK = 0,
		BadServer,
		BadPortNumber,
		SecuredProtocolNotSupported,
		BadServiceAddress,
		BadTimeout,
	} //OnLineServiceValidationValueEnum
}
