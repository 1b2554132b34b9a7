using System;
using System.ComponentModel;
using System.Drawing;
using CrystalDecisions.Shared;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.ReportSource;

namespace Torvozo.CashDeskApplication.Reports
{
	/// <summary>
	/// For more information, see these examples on how to use a reports caching flyweight factory:
	/// http://support.businessobjects.com/communityCS/TechnicalPapers/cs_customreportcachingstrategy.pdf
	/// http://support.businessobjects.com/communityCS/TechnicalPapers/rd_ePlatformCaching_withCFFactory.pdf
	/// http://support.businessobjects.com/communityCS/TechnicalPapers/rdnet_ePlatformCachingWithCFFactory.pdf
	/// http://support.businessobjects.com/communityCS/TechnicalPapers/cs_reportcaching.pdf
	/// http://support.businessobjects.com/communityCS/TechnicalPapers/rd_cachingwinforms_whitepaper.pdf
	/// </summary>
	[ToolboxBitmap(typeof(ExportOptions), "report.bmp")]
	public class CachedBlankReport : Component, ICachedReport
	{
		public CachedBlankReport()
		{
		}

		#region ICachedReport Members

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool IsCacheable
		{
			get
			{
				// The setter ignores assignments, so this report is always cacheable and the value
				// cannot be switched off from the designer.
				return true;
			}
			set
			{
			}
		}
		
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool ShareDBLogonInfo
		{
			get
			{
				// Always false, and assignments are ignored, so database logon info is never
				// shared between cached copies.
				return false;
			}
			set
			{
			}
		}
		
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual TimeSpan CacheTimeOut
		{
			get
			{
				// Always the shared default timeout; assigned values are discarded.
				return CachedReportConstants.DEFAULT_TIMEOUT;
			}
			set
			{
			}
		}
		
		public virtual ReportDocument CreateReport()
		{
			BlankReport report = new BlankReport();
			// Passing on the component site keeps the created report tied to the same designer or
			// container.
			report.Site = this.Site;
			return report;
		}

		public virtual string GetCustomizedCacheKey(RequestContext request)
		{
			// We are caching only one report document, so we always return a 
			// null reference for a cache key.
			return null;
		}
		
		#endregion
	}
}
