namespace Torvozo.CashDeskServices
{
	//------------------------- LoginModeEnum --------------------------
	public enum LoginModeEnum
	{
		/// <summary>
		/// Sale is 0, so an unset mode reads as Sale.
		/// </summary>
		Sale = 0,
		Supervisor = 1,
		Adjustment = 2,
		Consulting = 3,
	} //LoginModeEnum
}
