using System;
using System.IO;
using GCashDeskService;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace CashDesk.Tests
{
    public partial class CashDeskTests
    {
        // A day pass whose key-card support CDQ (on the card desk's coder) is on its GESKI entry only,
        // priced in "Standard" by an entry with no support (as GuiData's Tickets > New makes it), sold
        // on the card read at the desk of cash desk 98: the print task codes it on that card, and its
        // permission is at the access control (the HS2 stand-in of GSDControl.ini).
        [Fact]
        public void AKeyCardTicketWithItsSupportOnItsGeskiEntryIsCodedOnTheCard()
        {
            Assert.Equal(1, SellOnTheCardDesk("KGD", "'1', 'CDQ'", "", 1));
        }

        // A ticket with neither support nor layout, sold on a key card, goes to the first printer,
        // the virtual printer, which can't code a card: it is not issued (no bare form feed), and
        // the desk says why.
        [Fact]
        public void AKeyCardLineWithoutLayoutIsNotIssuedOnAPrinterThatCantCodeIt()
        {
            CashDeskFixture.Exec("GData", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code) VALUES ('1', 'KNL', 1, 1, 'Unlaid pass', '1', 'CDK')");
            CashDeskFixture.Exec("GData", "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, Tax_CompanyCode, TaxCode) VALUES ('1', '1', 'CDS', '1', 'KNL', 1, 1, 1, '1', 'EXO')");
            try
            {
                LoginView login;
                ShiftView shift = NewShift(out login);
                TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
                var line = new ProductOperationView { ProductId = "1|KNL|1", StringRepresentation = "Unlaid pass", PriceCategoryId = "1|CDS", Quantity = 1, ValidityStartDate = DateTime.Today, NoValidityEndDate = true, DataCarrierId = "12-34567-4" };

                IssuingView issuing = IssuingServiceManager.MyInstance.StartTicketsIssuing(login, shift, transaction, line);

                Assert.Equal(IssuingStatusEnum.Finish, issuing.Status);
                Assert.False(string.IsNullOrEmpty(issuing.WarningMessage));
                Assert.False(GTSKPrinting.GGTskPrinting.ServeNext(new GDevice.GDevGlobal().GDev, GTSKPrinting.GGTskPrinting.CreatePrinterDriver));
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM ParamTicket WHERE Ticket_Code='KNL'");
                CashDeskFixture.Exec("GData", "DELETE FROM Ticket WHERE Code='KNL'");
            }
        }
    }
}
