/*
 * Bit flags naming the transaction filter window's controls, each number or amount field paired
 * with an indifferent option.
 */
using System;

namespace Torvozo.CashDeskPresentationLayer
{
    [Flags]
    public enum Controls4TransactionFilterWindowEnum : int
    {
        None = 0,

        IndifferentNumber = 0x0001, 

        Number = 0x0002,

        IndifferentAmount = 0x0004, 

        Amount = 0x0008
    }
}
