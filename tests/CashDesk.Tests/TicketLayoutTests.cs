using System;
using System.IO;
using System.Linq;
using Torvozo.CashDeskServices;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace CashDesk.Tests
{
    // A ticket with a layout (the fixture's day pass, its layout linked as GuiData's ticket editor
    // links it) is queued with the layout's fields, and printed with them.
    public partial class CashDeskTests
    {
        [Fact]
        public void TheTicketsOfALineCarryTheirLayoutsFields()
        {
            GDevice.GRequest request = IssueDayPass();
            GDevice.GRField printed = null;
            Assert.True(request.FindFirstField(ref printed));
            Assert.Equal("Day pass", printed.Info, ignoreCase: true);
        }

        // A printing date field added to the layout (the layout editor's information "Printing
        // date") reaches the printer unfilled, which prints it with the date it prints.
        [Fact]
        public void ThePrintingDateIsFilledOnThePrintedTicket()
        {
            var format = new GData.GPrintingFormat();
            Assert.True(GData.GDGlobal.GD.FindPrintingFormat(new GBasic.GBString("1"), new GBasic.GBString("CDL"), ref format));
            var field = new GData.GTextField { InfoCode = GData.GDeclaration.EInfoCode.EICPrintingDate, XPos = 1, YPos = 6, XDim = 4, YDim = 4 };
            field.CompanyCode.Value = "1";
            field.PrintingFormat_Code.Value = "CDL";
            field.Font.Value = "Arial";
            field.Label.Value = "Printed";
            bool commit = true;
            try
            {
                Assert.True(field.AddNew(ref commit), "field " + GData.GDGlobal.GD.Error.message.Message);
                GDevice.GRequest request = IssueDayPass();
                string tickets = Path.Combine(F.Root, "PRINT", "TICKETS");
                string[] before = Directory.Exists(tickets) ? Directory.GetFiles(tickets) : new string[0];

                while (GTSKPrinting.GGTskPrinting.ServeNext(new GDevice.GDevGlobal().GDev, GTSKPrinting.GGTskPrinting.CreatePrinterDriver)) { }

                string ticket = File.ReadAllText(Directory.GetFiles(tickets).Except(before).Single(f => Path.GetFileName(f).StartsWith(request.BuildFileName())));
                Assert.Contains(DateTime.Today.ToString("d"), ticket);
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM TextField WHERE PrintingFormat_Code='CDL' AND Label='Printed'");
            }
        }

        // The day pass sold, its tickets issued: the request queued for the first of them.
        GDevice.GRequest IssueDayPass()
        {
            LoginView login;
            ShiftView shift = NewShift(out login);
            TransactionView transaction = Sell(login, shift);
            string wait = Path.Combine(F.Root, "PRINT", "WAIT");
            string[] before = Directory.Exists(wait) ? Directory.GetFiles(wait) : new string[0];

            IssuingServiceManager.MyInstance.StartBatchTicketsIssuing(login, shift, transaction, TransactionServiceManager.MyInstance.GetProductOperations(login, shift, transaction));

            var request = new GDevice.GRequest();
            string queued = Directory.GetFiles(wait).Except(before).First();
            Assert.True(new GDevice.GDevGlobal().GDev.FindRequest(ref queued, ref request));
            return request;
        }
    }
}
