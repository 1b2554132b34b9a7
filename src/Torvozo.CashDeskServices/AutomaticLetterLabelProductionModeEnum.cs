/*
 * Three moments for automatic letter label production, valued zero to two.
 */
namespace Torvozo.CashDeskServices
{
    public enum AutomaticLetterLabelProductionModeEnum
    {
        AfterEachReservation,
        AtTheEndOfTheBatch,
        AtConformityChecking
    }
}
