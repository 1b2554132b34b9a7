/*
 * Declares two serializable BaseView types for data-carrier applications and permissions. Each is
 * built either from an explicit id and display text, or without arguments, which sets a new GUID
 * string as Id and empty text.
 */
using System;
using CrystalDecisions.CrystalReports.Engine;
using Torvozo.Helpers;
using Torvozo.Services;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class DataCarrierApplicationView : BaseView
	{
		public DataCarrierApplicationView() : this(Guid.NewGuid().ToString(), String.Empty) { }

		public DataCarrierApplicationView(string id, string stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}
	}

	[Serializable]
	public class DataCarrierPermissionView : BaseView
	{
		public DataCarrierPermissionView() : this(Guid.NewGuid().ToString(), String.Empty) { }

		public DataCarrierPermissionView(string id, string stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}
	}
}
