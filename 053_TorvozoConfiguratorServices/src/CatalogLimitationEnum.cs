namespace Torvozo.ConfiguratorServices
{
    public enum CatalogLimitationEnum
    {
        /// <summary>
        /// Only value, so every catalog limitation is None.
        /// </summary>
        None
    }
}
