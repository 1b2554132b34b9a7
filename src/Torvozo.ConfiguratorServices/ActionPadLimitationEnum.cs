/*
 * Lists the kinds of limit an action pad can carry; its one member is None.
 */
namespace Torvozo.ConfiguratorServices
{
    public enum ActionPadLimitationEnum
    {
        None
    }
}
