/*
 * Serializable view of a B2C customer that may carry a B2B customer id and a family id. Both stay
 * null unless the four-argument constructor supplies them, and only the class itself can set them
 * after construction.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class B2CCustomerView : BaseView
	{
		#region Constructors
		public B2CCustomerView()
			: this(Guid.NewGuid().ToString(), String.Empty)
		{
		}
		public B2CCustomerView(String id, String stringRepresentation)
			: this(id, stringRepresentation, (String)null, (String)null)
		{
		}
		public B2CCustomerView(String id, String stringRepresentation, String b2bCustomerId, String familyId)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			B2BCustomerId = b2bCustomerId;
			FamilyId = familyId;
		}
		#endregion



		#region Properties
		public String B2BCustomerId { get; private set; }
		public String FamilyId { get; private set; }
		#endregion
	}
}
