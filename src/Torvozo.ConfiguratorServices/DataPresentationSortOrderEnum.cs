namespace Torvozo.ConfiguratorServices
{
	/// <summary>
	/// Sort order used on presentation services list
	/// </summary>
	public enum DataPresentationSortOrderEnum
	{
		/// <summary>
		/// Sort with the representation
		/// </summary>
		Representation,

		/// <summary>
		/// Sort with the configurated order
		/// </summary>
		Custom,
	}
}
