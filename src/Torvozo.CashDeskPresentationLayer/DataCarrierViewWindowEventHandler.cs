namespace Torvozo.CashDeskPresentationLayer
{
    /// <summary>represents the method that will handle the data carrier view window event</summary>
    /// <param name="sender">sender</param>
    /// <param name="e">a data carrier view window event</param>
    public delegate void DataCarrierViewWindowEventHandler(object sender, DataCarrierViewWindowEventArgs e);
}
