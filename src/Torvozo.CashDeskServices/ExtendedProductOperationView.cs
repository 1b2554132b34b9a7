/*
 * Serializable view pairing a product operation with an array of attribute views. No constructor
 * sets either one, so both start null until assigned.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class ExtendedProductOperationView : BaseView
	{
		#region Constructors
		public ExtendedProductOperationView()
			: this(Guid.NewGuid().ToString(), String.Empty)
		{
		}
		public ExtendedProductOperationView(String id, String stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}
		#endregion



		#region Properties
		public ProductOperationView ProductOperation { get; set; }
		public AttributeView[] AttributeViews { get; set; }
		#endregion
	}
}
