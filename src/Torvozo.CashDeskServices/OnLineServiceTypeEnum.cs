/*
 * The two kinds of online service: Standard at 0 and Extended at 1.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- OnLineServiceTypeEnum --------------------------
	public enum OnLineServiceTypeEnum
	{
		Standard = 0,
		Extended = 1,
	} //OnLineServiceTypeEnum
}
