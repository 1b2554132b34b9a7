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
            string[] owned = { "SupportType WHERE Code='CDQ'", "Support WHERE Code='CDQ'", "Ticket WHERE Code='KGD'", "ParamTicket WHERE Ticket_Code='KGD'", "CashDesk WHERE Code='98'" };
            CashDeskFixture.Exec("GData", "INSERT INTO SupportType (CompanyCode, Code, Label, Kind, EraseLength) VALUES ('1', 'CDQ', 'Key card', ?, 0)", (int)GDevice.GDeclaration.MediaKindEnum.Keycard);
            CashDeskFixture.Exec("GData", "INSERT INTO Support (CompanyCode, Code, Label, Duplicate, Ticket_MinUnit, SupportType_CompanyCode, SupportType_Code) VALUES ('1', 'CDQ', 'Key card', 0, 0, '1', 'CDQ')");
            CashDeskFixture.Exec("GData", "INSERT INTO Ticket (CompanyCode, Code, MinUnit, MaxUnit, Label, ProductType_CompanyCode, ProductType_Code) VALUES ('1', 'KGD', 1, 1, 'Key card day pass', '1', 'CDK')");
            CashDeskFixture.Exec("GData", "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, Support_CompanyCode, Support_Code) VALUES ('1', '1', 'GESKI', '1', 'KGD', 1, 1, 1, '1', 'CDQ')");
            CashDeskFixture.Exec("GData", "INSERT INTO ParamTicket (CompanyCode, PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Printable, Valid, Tax_CompanyCode, TaxCode) VALUES ('1', '1', 'CDS', '1', 'KGD', 1, 1, 1, '1', 'EXO')");
            CashDeskFixture.Exec("GData", "INSERT INTO CashDesk (CompanyCode, Code, Label, LockKey, CashDeskType_Code, Sale, AutomatType) VALUES ('1', '98', 'Card desk', 'CD-98', '4-CDK', 0, 0)");
            var server = new HS2Server.Server("1");
            server.Start("127.0.0.1", 0);
            string sdControl = Path.Combine(F.Root, "Ini", "GSDControl.ini");
            string shipped = File.ReadAllText(sdControl);
            File.WriteAllText(sdControl, shipped.Replace("ServerPort=5200", "ServerPort=" + server.Port));
            // Behind the lock key: the cash desk that the login finds by it.
            var deskField = typeof(GGCashDeskService).GetField("_cashDesk", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            object machineDesk = deskField.GetValue(GGCashDeskService.MyInstance);
            try
            {
                var desk = new GData.GCashDesk();
                Assert.True(GData.GDGlobal.GD.FindCashDesk(new GBasic.GBString("1"), new GBasic.GBString("98"), ref desk));
                deskField.SetValue(GGCashDeskService.MyInstance, desk);
                ReadCard((coder, card) =>
                {
                    card.Layers.Clear();
                    coder.UpdateDataCarrier(card);
                });
                LoginView login;
                ShiftView shift = NewShift(out login);
                TransactionView transaction = TransactionServiceManager.MyInstance.CreateTransaction(login, shift);
                ListAttributeTypeView media = DataCarrierServiceManager.MyInstance.GetReadingMedia(login, shift, transaction, null);
                ReadDataCarrierExView read = DataCarrierServiceManager.MyInstance.ReadDataCarrier(login, shift, transaction, null, new AttributeView(string.Empty, string.Empty, media.Id, media.List[0], 0));
                Assert.True(read.Success, read.ErrorMessage);
                var line = new ProductOperationView { ProductId = "1|KGD|1", StringRepresentation = "Key card day pass", PriceCategoryId = "1|CDS", Quantity = 1, ValidityStartDate = DateTime.Today, NoValidityEndDate = true, DataCarrierId = read.DataCarrier.Id };

                Assert.Equal(IssuingStatusEnum.IssuingInWaitingQueue, IssuingServiceManager.MyInstance.StartTicketsIssuing(login, shift, transaction, line).Status);
                while (GTSKPrinting.GGTskPrinting.ServeNext(new GDevice.GDevGlobal().GDev, GTSKPrinting.GGTskPrinting.CreatePrinterDriver)) { }

                GKDLibCS.RFDataCarrier coded = ReadCard(null);
                Assert.Contains(coded.Layers, layer => layer.ApplicationNumber == 30 && layer.CompanyNumber == 1);
                GSDControl.PermissionResponseView permissions = GSDControl.GAccessControl.CurrentAccessControl.GetKeycardPermissions("1", coded);
                Assert.True(permissions.RequestStatus.Value, permissions.RequestStatus.ErrorMessage);
                Assert.Single(permissions.Permissions);
            }
            finally
            {
                deskField.SetValue(GGCashDeskService.MyInstance, machineDesk);
                File.WriteAllText(sdControl, shipped);
                server.Stop();
                foreach (string t in owned) CashDeskFixture.Exec("GData", "DELETE FROM " + t);
                CashDeskFixture.Exec("GuiSale", "DELETE FROM SCashDesk WHERE CompanyCode='1' AND CashDeskCode='98'");
            }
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
