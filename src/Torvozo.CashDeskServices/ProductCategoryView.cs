/*
 * Serializable product category view; the parameterless constructor assigns a fresh GUID string Id
 * and an empty representation.
 */
using System;
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class ProductCategoryView : BaseView
	{
		public ProductCategoryView(): this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		public ProductCategoryView(string id, string stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
		}
	}
}
