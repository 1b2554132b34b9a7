/*
 * Declares the shift lifecycle for a cash desk, and extends IObjectPadService. It covers getting,
 * creating and opening a shift, setting its accounting date and closing it. Shift history,
 * filters, turnover and transaction cancellation are also done within a shift. Every member takes
 * the login, and most also take the shift they act on, which comes from GetShift, GetCurrentShift
 * or CreateShift.
 */
using System;
using System.Data;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.IShiftService --------------------------
	public interface IShiftService : IObjectPadService
	{
		/// <summary>
		/// The function to check is a ShiftFunctionEnum value, and the answer comes back as a
		/// ValidationView.
		/// </summary>
		Torvozo.Services.ValidationView GetShiftRight(LoginView login, ShiftView shift, ShiftFunctionEnum function);
		ShiftPreferenceView GetShiftPreference(LoginView login, ShiftView shift);
		/// <summary>
		/// Turnover comes back as a decimal in the main currency.
		/// </summary>
		decimal GetShiftTurnoverInMainCurrency(LoginView login, ShiftView shift);
		ShiftView GetShift(LoginView login, string shiftId);
		Torvozo.Services.ValidationView VerifyShiftSignature(LoginView login, ShiftView shift);
		Torvozo.Services.ValidationView ValidateCurrentShift(LoginView login);
		ShiftView GetCurrentShift(LoginView login);
		ShiftView CreateShift(LoginView login);
		Torvozo.Services.ValidationView RemoveAdjustments(LoginView login, ShiftView shift);
		Torvozo.Services.ValidationView OpenShift(LoginView login, ShiftView shift);
		/// <summary>
		/// GetClosedShifts below takes one accounting date, such as one of the dates returned here.
		/// </summary>
		DateTime[] GetAccountingDates(LoginView login);
		ShiftView[] GetClosedShifts(LoginView login, DateTime accountingDate);
		Torvozo.Services.DateAttributeTypeView GetAccountingDateFilter(LoginView login, ShiftView shift);
		Torvozo.Services.ValidationView SetShiftAccountingDate(LoginView login, ShiftView shift, DateTime accountingDate);
		/// <summary>
		/// skipTransmission is passed by the caller, and ValidateCloseShift offers a separate
		/// check.
		/// </summary>
		Torvozo.Services.ValidationView CloseShift(LoginView login, ShiftView shift, bool skipTransmission);
		Torvozo.Services.ValidationView ValidateCloseShift(LoginView login, ShiftView shift);
		FilterView[] GetShiftFilters(LoginView login, ShiftView shift);
		FilterView GetShiftFilter(LoginView login, string filterId);
		Torvozo.Services.AttributeTypeView[] GetShiftFilterAttributeTypes(LoginView login, ShiftView shift, FilterView filter);
		/// <summary>
		/// Setting one filter attribute returns an array of attribute types rather than a
		/// ValidationView.
		/// </summary>
		Torvozo.Services.AttributeTypeView[] SetShiftFilterAttribute(LoginView login, ShiftView shift, FilterView filter, Torvozo.Services.AttributeView attribute);
		int GetFinishedTransactionCount(LoginView login, ShiftView shift);
		Torvozo.Services.ValidationView ValidateCancelTransaction(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToCancel);
		/// <summary>
		/// mode is a TransactionCancellationModeEnum, which holds plain values rather than bits,
		/// and the result is the product operations produced.
		/// </summary>
		ProductOperationView[] CancelTransaction(LoginView login, ShiftView shift, TransactionView transaction, TransactionView transactionToCancel, TransactionCancellationModeEnum mode);
		/// <summary>
		/// The caller supplies the DataTable named objectTable, and the method returns an int.
		/// </summary>
		int GetShiftHistory(LoginView login, ShiftView shift, FilterView filter, Torvozo.Services.AttributeView[] attributes, DataTable objectTable);
		/// <summary>
		/// Returns the items as a System.Data.DataTable.
		/// </summary>
		System.Data.DataTable GetShiftItems(LoginView login, ShiftView shift, TransactionView transaction);
	}
}
