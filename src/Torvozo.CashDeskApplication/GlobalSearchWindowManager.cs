/*
 * Fills the global search window with fixed sample data: three filters whose id and text are both
 * Filter1 to Filter3, and a result table with Id, Name and Description columns.
 */
using System;
using System.Data;
using System.Windows.Forms;

using Torvozo.CashDeskPresentationLayer;
using Torvozo.PresentationLayer;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskApplication
{
	#region Enums ***************************************************************

	#endregion

	#region Classes =============================================================

	#region GlobalSearchWindowManager -----------------------------------------

public class GlobalSearchWindowManager : CashDeskPresentationLayer.GlobalSearchWindowManager
	{
		#region Consts ------------------------------------------------------------

		#endregion

		#region Fields ------------------------------------------------------------

		#endregion

		#region Business Methods --------------------------------------------------

		#endregion

		#region Constructors and Destructor ---------------------------------------

		public GlobalSearchWindowManager() : base()
		{
			this.FilterList = new OneToOneRelationStruct[] { new OneToOneRelationStruct("Filter1", "Filter1"),
															new OneToOneRelationStruct("Filter2", "Filter2"),
															new OneToOneRelationStruct("Filter3","Filter3") };

			this.SearchResultDataTable = new DataTable();
			this.SearchResultDataTable.Columns.Add("Id");
			this.SearchResultDataTable.Columns.Add("Name");
			this.SearchResultDataTable.Columns.Add("Description");

			// Adds ten rows for i from 0 to 9; the row for 3, for example, holds Result3, Result3
			// and This is my result 3.
			for (Int32 i = 0; i < 10; i++)
			{
				this.SearchResultDataTable.Rows.Add(new Object[] { "Result" + i.ToString(), "Result" + i.ToString(), "This is my result " + i.ToString() });
			}
		}

		#endregion

		#region Methods -----------------------------------------------------------

		#endregion
	}

	#endregion

	#endregion
}
