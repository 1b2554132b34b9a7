/*
 * Issuing functions; the first three have explicit values 0 to 2, and ClearIssuing,
 * ModifyIssuingStatus and Create continue at 3, 4 and 5.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- IssuingFunctionEnum --------------------------
	public enum IssuingFunctionEnum
	{
		ManualDuplicateTicket = 0,
		ManualIssuing = 1,
		IssuingDefectsReport = 2,
		ClearIssuing,
		ModifyIssuingStatus,
		Create,
	} //IssuingFunctionEnum
}
