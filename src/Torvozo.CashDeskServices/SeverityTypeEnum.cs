/*
 * Message severity ordered Info 0, Warning 1 and Error 2, so a greater value is more severe.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- SeverityTypeEnum --------------------------
	public enum SeverityTypeEnum
	{
		Info = 0,
		Warning = 1,
		Error = 2,
	} //SeverityTypeEnum
}
