/*
 * Four attribute editing modes, valued zero to three in declared order.
 */
namespace Torvozo.CashDeskServices
{
	/// <summary>
	/// AttributeEditionModeEnum.
	/// </summary>
	public enum AttributeEditionModeEnum
	{
		Creation,
		Modification,
		AttributesForProductAttributesOrigin,
		NormalMode,
	}
}
