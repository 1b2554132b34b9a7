/*
 * Serializable view of a transaction action holding only an id and display text. The shorter
 * constructors supply a fresh GUID id and empty text.
 */
using System;

using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class TransactionActionView : BaseView
	{
		public TransactionActionView() : this(String.Empty)
		{ }

		public TransactionActionView(String stringRepresentation) : this(Guid.NewGuid().ToString(), stringRepresentation)
		{ }

		public TransactionActionView(String id, String stringRepresentation)
		{
			Id = id;
			base.StringRepresentation = stringRepresentation;
		}
	}
}
