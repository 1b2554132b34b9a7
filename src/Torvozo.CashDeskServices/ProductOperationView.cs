/*
 * Serializable description of one product operation line: product, catalog, categories,
 * quantities, validity dates, price and amount, plus links to customer, data carrier, application
 * and source. Constructors set Id and representation; the parameterless one uses a fresh GUID.
 */
using System;
using Torvozo.Services;
namespace Torvozo.CashDeskServices
{
	[Serializable]
	public class ProductOperationView : BaseView
	{
		public ProductOperationView(): this(Guid.NewGuid().ToString(), string.Empty)
		{
		}

		public ProductOperationView(string id, string stringRepresentation)
		{
			Id = id;
			StringRepresentation = stringRepresentation;
			// Both flags start true, so a new view pairs them with UnitPrice 0 and ValidityEndDate
			// at default(DateTime) until callers set these values.
			NoUnitPrice = true;
			NoValidityEndDate = true;
		}

		public string PrimaryShortStringRepresentation { get; set; }
		public string SecondaryShortStringRepresentation { get; set; }

		public ProductOperationTypeEnum Type { get; set; }
		public string MainProductOperationId { get; set; }
		public string CatalogId { get; set; }
		public string PriceCategoryId { get; set; }
		public string ProductCategoryId { get; set; }
		public string ConsumerCategoryId { get; set; }
		public string ValidityCategoryId { get; set; }
		public string ProductId { get; set; }
		public int Quantity { get; set; }
		public int QuantityPerMainProduct { get; set; }
		public bool Deposit { get; set; }
		public DateTime ValidityStartDate { get; set; }
		public bool NoValidityEndDate { get; set; }
		public DateTime ValidityEndDate { get; set; }
		public string CurrencyId { get; set; }
		public decimal UnitPrice { get; set; }
		public bool NoUnitPrice { get; set; }
		public decimal Amount { get; set; }

		public string B2CCustomerId { get; set; }
		public decimal VariableValue { get; set; }
		public string ApplicationId { get; set; }
		public string DataCarrierId { get; set; }
		public string SourceId { get; set; }
		/// <summary>
		/// Left null by the constructors, so readers must check it before iterating.
		/// </summary>
		public string[] SourceParameterIds { get; set; }
		public IssuingMediaTypeEnum PreferredIssuingMediaType { get; set; }
		public bool ForceManualFeed { get; set; }
		public bool OrderVoucher { get; set; }
	}
}
