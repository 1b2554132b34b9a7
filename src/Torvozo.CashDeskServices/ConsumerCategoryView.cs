/*
 * Serializable consumer category view; the parameterless constructor uses a fresh GUID string as
 * Id and an empty string representation.
 */
using System;
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class ConsumerCategoryView : BaseView
	{
		public ConsumerCategoryView(): this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		public ConsumerCategoryView(string id, string stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}
	}
}
