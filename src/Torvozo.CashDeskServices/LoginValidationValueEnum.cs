/*
 * Results of a login attempt, with AllIsOK at 0 and the Bad members at 1 to 6, from BadCompany to
 * BadLoginMode.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- LoginValidationValueEnum --------------------------
	public enum LoginValidationValueEnum
	{
		AllIsOK = 0,
		BadCompany,
		BadSaleProfile,
		BadSaleProfilePassword,
		BadUser,
		BadUserPassword,
		BadLoginMode,
		Validated = AllIsOK,
		LoginModeNotAllowed,
		ServerNotAvailable,
		MoreThanOneSimultaneousUse,
		AlreadyInUse,
		/// <summary>
		/// The Invalid names alias the matching Bad members, and Ok, like Validated, is 0.
		/// </summary>
		InvalidUserId = BadUser,
		Ok = AllIsOK,
		InvalidSaleProfilePassword = BadSaleProfilePassword,
		InvalidUserPassword = BadUserPassword,
		InvalidLoginMode = BadLoginMode,
		InvalidSaleProfileId = BadSaleProfile,
	} //LoginValidationValueEnum
}
