/*
 * Chooses between one export file per day or per day and batch.
 */
namespace Torvozo.CashDeskServices
{
    public enum AutomaticDataExportProductionModeEnum
    {
        OneFilePerDay,
        OneFilePerDayAndBatch
    }
}
