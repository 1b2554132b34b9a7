using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.CashDeskApplication.Reports
{
	/// <summary>
	/// The blank report that CachedBlankReport creates: a report without content (its .rpt and
	/// designer class did not come with the code).
	/// </summary>
	public class BlankReport : ReportDocument
	{
	}
}
