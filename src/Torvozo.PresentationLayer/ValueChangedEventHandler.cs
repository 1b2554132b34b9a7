namespace Torvozo.PresentationLayer
{
    #region Event Handlers
    #region ValueChangedEventHandler

    /// <summary>
    /// Delegate defined for the ValueChanged event
    /// </summary>
    public delegate void ValueChangedEventHandler(object sender, ValueChangedEventArgs e);
    #endregion
    #endregion
}
