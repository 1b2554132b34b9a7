using System.Collections.Generic;
using Torvozo.CashDeskServices;
using Torvozo.Services;
using Xunit;
using LoginView = Torvozo.CashDeskServices.LoginView;

namespace CashDesk.Tests
{
    // A sale to a contract customer (the CRM's company, GData's ContractCustomer): the company's
    // member chosen with the customer button makes the company the sale's contract customer.
    public partial class CashDeskTests
    {
        // The member chosen, a day pass sold and paid on term, the shift closed: the sale and its
        // payment carry the company into the accounting, where the invoicing finds them to invoice.
        [Fact]
        public void ASaleToACompanysMemberIsTheCompanysInTheAccountingAndItsInvoicing()
        {
            try
            {
                InDallaBex(() => OnMainPad("new_b2ccustomer", (login, manager) =>
                {
                    // The company as the customer list's "new company" saves it, and its member.
                    Torvozo.CRMServices.B2CCustomerView company = Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.CreateNewB2BCustomer(login.GetServicesLogin());
                    company.GenericAttributes = new Dictionary<string, AttributeView> {
                        { "Code", new AttributeView { AttributeTypeId = "Code", Value = "CDB2B" } }, { "Name", new AttributeView { AttributeTypeId = "Name", Value = "Hotel Alpina" } } };
                    Assert.True(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.UpdateObject(login.GetServicesLogin(), company).Value);
                    Torvozo.CRMServices.B2CCustomerView member = SaveNewCustomer(login, "Guest", "Gil");
                    member.B2BCustomerId = "1|CDB2B";
                    Assert.True(Torvozo.CRMServices.B2CCustomerServiceManager.MyInstance.UpdateObject(login.GetServicesLogin(), member).Value);
                    // The day pass is priced in the price group "Standard", the cash desk's preference.
                    System.IO.File.AppendAllText(System.IO.Path.Combine(F.Root, "LocalIni", "S1", "GUISale", "1", "GUISale.ini"), "[Sale]\r\nDefaultPriceGroup=CDS\r\n");
                    var context = SellTheDayPassToTheChosenCustomer(login, manager, member.Id, "TERM");
                    Assert.True(ShiftServiceManager.MyInstance.CloseShift(login, context.Shift, true).Value);

                    Assert.Equal("CDB2B", CashDeskFixture.Scalar("GAccount1", "SELECT ContractCustomerCode FROM SaleOperation WHERE CashState_InternalRef=? AND TicketCode='CDT'", context.Shift.Id));
                    Assert.Equal("CDB2B", CashDeskFixture.Scalar("GAccount1", "SELECT ContractCustomerCode FROM PaymentOperation WHERE CashState_InternalRef=? AND ContractCustomerCompanyCode='1'", context.Shift.Id));

                    // The invoicing of the company's contract: the sale to invoice, paid on term.
                    var followup = new GICBedDay.GContractFollowup();
                    Assert.True(GData.GDGlobal.GD.FindContractCustomer(new GBasic.GBString("1"), new GBasic.GBString("CDB2B"), ref followup.ContractCustomer));
                    var companyCode = new GBasic.GBString("1");
                    Assert.True(GInvoicing.GIGlobal.GI.Init(ref companyCode), GBasic.GBGlobal.GB.Error.ToString());
                    GInvoicing.GAbstractContractFollowup invoiced = followup;
                    bool notNullAmount = false;
                    Assert.True(GInvoicing.GIGlobal.GI.Generate(ref invoiced, ref notNullAmount));
                    Assert.Equal(30.0, followup.TurnOver.Value);
                    Assert.Equal(30.0, followup.TermPayment.Value);
                    Assert.Equal(30.0, followup.InvoiceRest.Value);
                }));
            }
            finally
            {
                CashDeskFixture.Exec("GData", "DELETE FROM ContractCustomer WHERE Code='CDB2B'");
            }
        }
    }
}
