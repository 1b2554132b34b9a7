/*
 * Declares listing reports by type, reading their attribute types and producing a report either as
 * a Crystal Reports document or as an e-mail.
 */
namespace Torvozo.CashDeskServices
{
	//------------------------- CashDesk.IReportService --------------------------
	public interface IReportService
	{
		Torvozo.Services.ReportView[] GetReports(LoginView login, ShiftView shift, Torvozo.Services.ReportTypeEnum reportType);
		Torvozo.Services.AttributeTypeView[] GetReportAttributeTypes(LoginView login, ShiftView shift, Torvozo.Services.ReportView report);
		/// <summary>
		/// The report attributes and the addressee are passed as separate AttributeView arrays;
		/// GetReportEMail takes the same pair.
		/// </summary>
		CrystalDecisions.CrystalReports.Engine.ReportDocument GetReportDocument(LoginView login, ShiftView shift, Torvozo.Services.ReportView report, Torvozo.Services.AttributeView[] attributes, Torvozo.Services.AttributeView[] addressee);
		Torvozo.Services.EMailView GetReportEMail(LoginView login, ShiftView shift, Torvozo.Services.ReportView report, Torvozo.Services.AttributeView[] attributes, Torvozo.Services.AttributeView[] addressee);
	}
}
