/*
 * Bit flags naming controls of the payment type filter window.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4PaymentTypeFilterWindowEnum : int
    {
        None = 0,

        PaymentType = 0x0001,

        IndifferentAmount = 0x0002,

        Amount = 0x0004,

        Attribute = 0x0008,

        AttributeValue = 0x0010,
        /// <summary>
        /// Plural names get their own bits: PaymentType is 0x0001 and PaymentTypes is 0x0020,
        /// separate flags rather than aliases.
        /// </summary>
        PaymentTypes = 0x0020,
        IndifferentPaymentAmount = 0x0040,
        Attributes = 0x0080,
        AttributeValues = 0x0100,
    }
}
