using System.IO;
using System.Linq;
using Torvozo.CashDeskServices;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace CashDesk.Tests
{
    // A ticket with a layout (a printing format linked to it, as GuiData's ticket editor links it)
    // is queued with the layout's fields.
    public partial class CashDeskTests
    {
        [Fact]
        public void TheTicketsOfALineCarryTheirLayoutsFields()
        {
            var format = new GData.GPrintingFormat { XDim = 50, YDim = 30, PrinterType_Code = GDevice.GDeclaration.EPrinterType.EPTVirtualPrinter };
            format.CompanyCode.Value = "1";
            format.Code.Value = "CDL";
            format.Label.Value = "Day pass layout";
            var field = new GData.GTextField { InfoCode = GData.GDeclaration.EInfoCode.EICTicketLabel, XPos = 1, YPos = 1, XDim = 4, YDim = 4 };
            field.CompanyCode.Value = "1";
            field.PrintingFormat_Code.Value = "CDL";
            field.Font.Value = "Arial";
            field.Label.Value = "Ticket";
            var ticket = new GData.GTicket();
            bool commit = true;
            try
            {
                Assert.True(format.AddNew(ref commit), "format " + GData.GDGlobal.GD.Error.message.Message);
                Assert.True(field.AddNew(ref commit), "field " + GData.GDGlobal.GD.Error.message.Message);
                Assert.True(GData.GDGlobal.GD.FindTicket(new GBasic.GBString("1"), new GBasic.GBString("CDT"), 1, ref ticket));
                Assert.True(ticket.LinkPrintingFormat(GData.GDeclaration.EPFType.EPFTSale, format.CompanyCode, format.Code, true), "link " + GData.GDGlobal.GD.Error.message.Message);
                LoginView login;
                ShiftView shift = NewShift(out login);
                TransactionView transaction = Sell(login, shift);
                string wait = Path.Combine(F.Root, "PRINT", "WAIT");
                string[] before = Directory.Exists(wait) ? Directory.GetFiles(wait) : new string[0];

                IssuingServiceManager.MyInstance.StartBatchTicketsIssuing(login, shift, transaction, TransactionServiceManager.MyInstance.GetProductOperations(login, shift, transaction));

                var request = new GDevice.GRequest();
                string queued = Directory.GetFiles(wait).Except(before).First();
                Assert.True(new GDevice.GDevGlobal().GDev.FindRequest(ref queued, ref request));
                GDevice.GRField printed = null;
                Assert.True(request.FindFirstField(ref printed));
                Assert.Equal("Day pass", printed.Info, ignoreCase: true);
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM PriceGroupTicketPrintFormat WHERE PrintingFormat_Code='CDL'");
                CashDeskFixture.Exec("GData", "DELETE FROM TextField WHERE PrintingFormat_Code='CDL'");
                CashDeskFixture.Exec("GData", "DELETE FROM PrintingFormat WHERE Code='CDL'");
            }
        }
    }
}
