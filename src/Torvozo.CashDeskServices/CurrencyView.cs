/*
 * Describes a currency and is serializable; the parameterless constructor sets a fresh GUID string
 * as Id and an empty StringRepresentation.
 */
using System;
using Torvozo.Services;

namespace Torvozo.CashDeskServices
{
	[Serializable()]
	public class CurrencyView : BaseView
	{
		public CurrencyView()
			: this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		public CurrencyView(string id, string stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}
	}
}
