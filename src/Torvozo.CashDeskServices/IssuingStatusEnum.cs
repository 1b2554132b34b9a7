/*
 * States of an issuing job, with explicit values 0 to 4 from IssuingNotDone to IssuingDone.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- IssuingStatusEnum --------------------------
	public enum IssuingStatusEnum
	{
		IssuingNotDone = 0,
		IssuingInWaitingQueue = 1,
		IssuingInProgress = 2,
		IssuingError = 3,
		IssuingDone = 4,
		Incomplete,
		NotStarted,
		/// <summary>
		/// InProgress and Done alias IssuingInProgress (2) and IssuingDone (4).
		/// </summary>
		InProgress = IssuingInProgress,
		Done = IssuingDone,
		None,
		Finish,
		Failed,
	} //IssuingStatusEnum
}
