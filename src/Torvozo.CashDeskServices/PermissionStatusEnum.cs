/*
 * States of a permission, numbered from Issued at 0 to Expired at 6.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- PermissionStatusEnum --------------------------
	public enum PermissionStatusEnum
	{
		Issued = 0,
		Delivered = 1,
		Produced = 2,
		Consumed = 3,
		Blocked = 4,
		Renewed = 5,
		Expired = 6,
	} //PermissionStatusEnum
}
