/*
 * Customer display types; only one member, valued zero, is declared.
 */
namespace Torvozo.CashDeskServices
{
    public enum CustomerDisplayTypeEnum
    {
        TorvozoKC350DN,
    }
}
