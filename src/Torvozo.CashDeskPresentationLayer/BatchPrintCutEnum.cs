namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>enumaration of batch print cut modes</summary>
    public enum BatchPrintCutEnum
    {
        /// <summary>cut after every ticket</summary>
        EveryTicket,

        /// <summary>cut after a product operation</summary>
        ProductOperation,

        /// <summary>cut after an order</summary>
        Order
    }
}
