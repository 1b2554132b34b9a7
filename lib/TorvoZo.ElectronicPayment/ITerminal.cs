namespace TorvoZo.ElectronicPayment
{
    /// <summary>
    /// A payment terminal plug-in, created by name from its assembly.
    /// </summary>
    public interface ITerminal
    {
    }

    /// <summary>
    /// Implemented by terminals that offer a choice of payment modes.
    /// </summary>
    public interface IPaymentSelector
    {
        PaymentSelector[] GetPaymentSelectors();
    }

    /// <summary>
    /// A payment mode offered by a terminal: the text shown and the code sent back.
    /// </summary>
    public class PaymentSelector
    {
        public PaymentSelector(string label, string code)
        {
            Label = label;
            Code = code;
        }

        public string Label { get; }
        public string Code { get; }

        public override string ToString()
        {
            return Label;
        }
    }
}
