using System;
using System.Diagnostics;

namespace TorvoZo.ElectronicPayment
{
    /// <summary>
    /// A payment terminal plug-in, created by name from its assembly.
    /// </summary>
    public interface ITerminal
    {
        event EventHandler<TraceEventArgs> Trace;
        bool BeginInstall(TerminalConfiguration configuration);
        void EndInstall();
        TransactionResult Debit(TransactionData transaction);
        void Cancel();
    }

    /// <summary>Where a terminal is reached (port or address) and its device id.</summary>
    public class TerminalConfiguration
    {
        public string CommunicationChannel { get; set; }
        public string DeviceId { get; set; }
    }

    /// <summary>A trace line of the terminal, with its level.</summary>
    public class TraceEventArgs : EventArgs
    {
        public TraceEventArgs(TraceLevel level, string message)
        {
            Level = level;
            Message = message;
        }

        public TraceLevel Level { get; }
        public string Message { get; }
    }

    /// <summary>A payment asked of the terminal.</summary>
    public class TransactionData
    {
        public TransactionData(decimal amount)
        {
            Amount = amount;
        }

        public decimal Amount { get; }
    }

    /// <summary>What the terminal answers to a transaction.</summary>
    public abstract class TransactionResult
    {
    }

    /// <summary>The transaction went through.</summary>
    public class TransactionDoneResult : TransactionResult
    {
    }

    /// <summary>The transaction was refused, with the terminal's rejection code.</summary>
    public class TransactionFailedResult : TransactionResult
    {
        public TransactionFailedResult(int rejectionCode)
        {
            RejectionCode = rejectionCode;
        }

        public int RejectionCode { get; }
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
