/*
 * Modes a user can log in with: Sale to Consulting are 0 to 3, and the rest count on from
 * ReceiptsShift at 4 to Issuing at 21.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- LoginModeEnum --------------------------
	public enum LoginModeEnum
	{
		Sale = 0,
		Supervisor = 1,
		Adjustment = 2,
		Consulting = 3,
		ReceiptsShift,
		ReportsArchive,
		NewShift,
		SimpleLogin,
		OrderProcessing2,
		UnbalancedClosing,
		Cashier,
		SelfService,
		CashDeskAutomaton,
		AdjustmentWithVirtualCommands,
		SimulationLogin,
		Autologon,
		Technician,
		Witness,
		BackOffice,
		CashDeskClerk,
		CashDeskManager,
		Issuing,
		/// <summary>
		/// Consultation is an alias of Consulting (3), placed last so it shifts no other value.
		/// </summary>
		Consultation = Consulting,
	} //LoginModeEnum
}
