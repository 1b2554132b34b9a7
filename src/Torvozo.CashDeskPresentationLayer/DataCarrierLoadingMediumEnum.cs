/*
 * Ways to load data carrier information, passed to the view window manager and carried by its
 * event args; values run consecutively from 0.
 */
namespace Torvozo.CashDeskPresentationLayer
{
    public enum DataCarrierLoadingMediumEnum
    {
        FromLastUsedMedium = 0,

        FromAvailableMedia,

        FromUserCapture,
        CardHolder,
        TravelRollComponent,
        Transceiver,
        OrderRollComponent,
        Compact,
        Assisted,
        ExternalId,
        Barcode,
        BarcodeAndRfCard,
        RfCard,
    }
}
