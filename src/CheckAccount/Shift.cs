/*
 * Holds one open cash position read by CheckSale and formats it as one line of text.
 */
using System;

namespace CheckAccount
{
    class Shift
    {
        public string UserCode { get; set; }
        public string CashDeskModelCode { get; set; }
        public string CashDeskCode { get; set; }
        public int PositionNumber { get; set; }
        public DateTime AccountingDate { get; set; }
        public DateTime CreationDate { get; set; }
    
        public override string ToString()
        {
            var ShiftCode = $"{UserCode}-{CashDeskModelCode}-{CashDeskCode}-{PositionNumber}";
            // The code "U1-M-C1-3" is padded to 20 characters, followed by the creation date and
            // time and the accounting date.
            return $"{ShiftCode,-20}  Création:{CreationDate:g} - Comptable:{AccountingDate:d}";
        }
    }
}
