/*
 * Serializable e-mail with an address and a body. Constructors chain down to the four-argument
 * one; with no arguments the id is a new GUID, the text is empty, and address and body are null.
 */
using System;
using Torvozo.Services;


namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class EMailView : BaseView
	{
		#region Constructors
		public EMailView()
			: this(Guid.NewGuid().ToString(), String.Empty)
		{
		}
		public EMailView(String id, String stringRepresentation)
			: this(id, stringRepresentation, (String)null, (String)null)
		{
		}
		public EMailView(String id, String stringRepresentation, String eMail, String body)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			Email = eMail;
			Body = body;
		}
		#endregion



		#region Properties
		public String Email { get; set; }
		public String Body { get; set; }
		#endregion
	}
}
