/*
 * Kinds of data a presentation list can show, numbered 0 (ProductCategories) to 7 (SaleProfiles).
 */
namespace Torvozo.ConfiguratorServices
{
	public enum DataPresentationTypeEnum : int
	{
		ProductCategories, ConsumerCategories, ValidityCategories,
		PriceCategories, Products, B2BCustomers, PaymentTypes, SaleProfiles,
	}
}
