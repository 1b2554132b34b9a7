/*
 * Declares lookups for one ticket by id, in full or as a short view, setting its string
 * representations, and listing its actions and reports.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.ITicketService --------------------------
	public interface ITicketService
	{
		TicketView GetTicket(LoginView login, string ticketId);
		/// <summary>
		/// Returns a Torvozo.Services.ShortView instead of a full TicketView for the same id.
		/// </summary>
		Torvozo.Services.ShortView GetTicketShortView(LoginView login, string ticketId);
		Torvozo.Services.ValidationView SetTicketStringRepresentations(LoginView login, TicketView ticketView);
		TransactionActionView[] GetTicketActions(LoginView login, ShiftView shift, TicketView ticket);
		/// <summary>
		/// GetLinkedReportDocument below takes hyperlink click arguments in place of a ticket.
		/// </summary>
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetTicketReport(LoginView login, ShiftView shift, TransactionView transaction, TicketView ticket);
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetLinkedReportDocument(LoginView login, ShiftView shift, TorvoZo.Windows.Forms.HyperLinkClickEventArgs e);
	}
}
