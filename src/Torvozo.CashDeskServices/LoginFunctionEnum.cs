/*
 * Login-level functions with explicit values 0 to 6 for the first seven, while
 * LockAndUnlockApplication, ExitApplication and AccessRightManagement follow as 7, 8 and 9.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- LoginFunctionEnum --------------------------
	public enum LoginFunctionEnum
	{
		Supervisor = 0,
		Adjustment = 1,
		Consulting = 2,
		AutoLogonModification = 3,
		LoginUseDetails = 4,
		LockApplication = 5,
		NegativeSale = 6,
		LockAndUnlockApplication,
		ExitApplication,
		AccessRightManagement,
		/// <summary>
		/// NegativeSales is an alias of NegativeSale, 6.
		/// </summary>
		NegativeSales = NegativeSale,
		LockWorkstation,
		Details,
	} //LoginFunctionEnum
}
