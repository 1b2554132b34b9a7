using System;
using System.ComponentModel;
using System.Drawing;
using TorvoZo.Resources;

namespace TorvoZo.Windows.Forms
{
	/// <summary>
	/// The paper lights of the cash desk screen, one per issuing device.
	/// </summary>
	[Flags]
	public enum CashDeskPanelLights
	{
		None = 0,
		Device2Paper = 2,
		Device3Paper = 4
	}

	/// <summary>
	/// Base of the main cash desk screen: a scaling panel with the lights of the devices and the
	/// backgrounds shared with the other cash desk panels.
	/// </summary>
	public class CashDeskPanelBase : ScalingPanel
	{
		private CashDeskPanelLights _activeCashDeskPanelLights;

		/// <summary>Background of the panels listing operations or payments.</summary>
		public static Image ProductionListBackground
		{
			get { return UniversalResourceAccessor.GetBitmap(typeof(CashDeskPanelBase).Assembly, "ProductionListBackground.png"); }
		}

		/// <summary>Background of the panels showing the current operation.</summary>
		public static Image CurrentOperationBackground
		{
			get { return UniversalResourceAccessor.GetBitmap(typeof(CashDeskPanelBase).Assembly, "CurrentOperationBackground.png"); }
		}

		/// <summary>
		/// The lights shown on.
		/// </summary>
		[DefaultValue(CashDeskPanelLights.None)]
		public CashDeskPanelLights ActiveCashDeskPanelLights
		{
			get { return _activeCashDeskPanelLights; }
			set { _activeCashDeskPanelLights = value; Invalidate(); }
		}
	}
}
