/*
 * Serializable catalog reference holding only an id and a string representation; the parameterless
 * constructor makes a new GUID id and empty text.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class CatalogView : BaseView
	{
		#region Constructors
		public CatalogView()
			: this(Guid.NewGuid().ToString(), String.Empty)
		{
		}
		public CatalogView(String id, String stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}
		#endregion
	}
}
