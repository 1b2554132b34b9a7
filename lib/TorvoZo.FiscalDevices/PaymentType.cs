namespace TorvoZo.FiscalDevices
{
    /// <summary>How a payment handed to the fiscal device was made.</summary>
    public enum PaymentType
    {
        Cash,
        CreditCard,
        PaymentCard,
        Other
    }
}
