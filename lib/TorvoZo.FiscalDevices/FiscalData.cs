using System;

namespace TorvoZo.FiscalDevices
{
    /// <summary>What a call on the device gave back.</summary>
    public class MethodResult
    {
        public MethodResult(bool methodSuccessful)
        {
            MethodSuccessful = methodSuccessful;
        }

        public bool MethodSuccessful { get; }
    }

    /// <summary>The customer printed on a receipt.</summary>
    public class Contact
    {
        public Contact(string name, string address1, string address2, string town, string postCode, string country, string taxNumber)
        {
            Name = name;
            Address1 = address1;
            Address2 = address2;
            Town = town;
            PostCode = postCode;
            Country = country;
            TaxNumber = taxNumber;
        }

        public string Name { get; }
        public string Address1 { get; }
        public string Address2 { get; }
        public string Town { get; }
        public string PostCode { get; }
        public string Country { get; }
        public string TaxNumber { get; }
    }

    /// <summary>The head of a receipt: when, which voucher, for whom, whether a copy, and the sale's reference.</summary>
    public class TransactionData
    {
        public TransactionData(DateTime date, string voucher, Contact contact, bool isDuplicate, string reference)
        {
            Date = date;
            Voucher = voucher;
            Contact = contact;
            IsDuplicate = isDuplicate;
            Reference = reference;
        }

        public DateTime Date { get; }
        public string Voucher { get; }
        public Contact Contact { get; }
        public bool IsDuplicate { get; }
        public string Reference { get; }
    }

    public enum ItemType
    {
        Ticket
    }

    /// <summary>A discount on one receipt line.</summary>
    public class Discount
    {
        public Discount(decimal amount, string label)
        {
            Amount = amount;
            Label = label;
        }

        public decimal Amount { get; }
        public string Label { get; }
    }

    /// <summary>A receipt line for a ticket; CustomInformation holds one text per ticket unit.</summary>
    public class SkiItem
    {
        public SkiItem(string id, string code, string label, string description, decimal unitPrice, decimal amount, string taxId, ItemType type, Discount discount, string[] customInformation)
        {
            Id = id;
            Code = code;
            Label = label;
            Description = description;
            UnitPrice = unitPrice;
            Amount = amount;
            TaxId = taxId;
            Type = type;
            Discount = discount;
            CustomInformation = customInformation;
        }

        public string Id { get; }
        public string Code { get; }
        public string Label { get; }
        public string Description { get; }
        public decimal UnitPrice { get; }
        public decimal Amount { get; }
        public string TaxId { get; }
        public ItemType Type { get; }
        public Discount Discount { get; }
        public string[] CustomInformation { get; }
    }

    /// <summary>An amount paid in a foreign currency, with the currency's ISO code.</summary>
    public class ForeignCurrencyAmount
    {
        public ForeignCurrencyAmount(decimal amount, string isoCode)
        {
            Amount = amount;
            IsoCode = isoCode;
        }

        public decimal Amount { get; }
        public string IsoCode { get; }
    }

    /// <summary>A payment line of a receipt.</summary>
    public class Payment
    {
        public Payment(decimal amount, PaymentType type, string code, string label, ForeignCurrencyAmount foreignAmount, decimal change)
        {
            Amount = amount;
            Type = type;
            Code = code;
            Label = label;
            ForeignAmount = foreignAmount;
            Change = change;
        }

        public decimal Amount { get; }
        public PaymentType Type { get; }
        public string Code { get; }
        public string Label { get; }
        public ForeignCurrencyAmount ForeignAmount { get; }
        public decimal Change { get; }
    }

    /// <summary>Who opens a shift on the device, and the shift's reference.</summary>
    public class Cashier
    {
        public Cashier(string name, string code, string shiftReference)
        {
            Name = name;
            Code = code;
            ShiftReference = shiftReference;
        }

        public string Name { get; }
        public string Code { get; }
        public string ShiftReference { get; }
    }
}
