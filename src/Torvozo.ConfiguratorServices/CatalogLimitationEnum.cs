namespace Torvozo.ConfiguratorServices
{
    public enum CatalogLimitationEnum
    {
        /// <summary>
        /// All catalogs.
        /// </summary>
        None,
        /// <summary>
        /// Only the catalogs whose ids the limitation gives.
        /// </summary>
        AllowLimitation
    }
}
