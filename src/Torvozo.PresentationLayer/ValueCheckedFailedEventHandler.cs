namespace Torvozo.PresentationLayer
{
    #region Event Handlers
    #region ValueCheckedFailedEventHandler

    /// <summary>
    /// Delegate defined for the ValueCheckedFailed event
    /// </summary>
    public delegate void ValueCheckedFailedEventHandler(
        object sender, ValueCheckedFailedEventArgs e);
    #endregion
    #endregion
}
