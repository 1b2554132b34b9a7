/*
 * Shift functions whose right is asked through IShiftService.GetShiftRight. Values 0 to 4 are
 * explicit, and ClearTransaction to CloseShift follow as 5 to 8.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- ShiftFunctionEnum --------------------------
	public enum ShiftFunctionEnum
	{
		ShiftHistory = 0,
		ShiftReports = 1,
		ShiftAccountingDateModification = 2,
		SalesTracking = 3,
		PaymentBalance = 4,
		ClearTransaction,
		PrintShiftReport,
		CloseShiftRollReading,
		CloseShift,
		/// <summary>
		/// ChangeAccountingDate aliases ShiftAccountingDateModification, 2.
		/// </summary>
		ChangeAccountingDate = ShiftAccountingDateModification,
		AdjustClosedShift,
	} //ShiftFunctionEnum
}
