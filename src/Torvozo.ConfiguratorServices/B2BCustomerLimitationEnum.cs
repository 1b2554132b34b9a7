/*
 * Lists the kinds of limit for a B2B customer; its one member is None.
 */
namespace Torvozo.ConfiguratorServices
{
    public enum B2BCustomerLimitationEnum
    {
        None
    }
}
