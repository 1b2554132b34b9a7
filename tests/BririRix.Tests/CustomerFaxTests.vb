Imports System.IO
Imports BririRix.GDeclaration

Partial Public Class BatchRunTests

    ''' <summary>
    ''' A contract-customer export whose line has the fax column writes the customer's fax number,
    ''' not its telephone number.
    ''' </summary>
    <Fact>
    Public Sub TheFaxColumnWritesTheCustomersFaxNumber()
        Assert.True(Ready)
        ' As the contract customer sheet saves a telephone and a fax number.
        Exec("GData", "UPDATE ContractCustomer SET TelephonNumber = ?, FaxNumber = ? WHERE CompanyCode = ? AND Code = ?", "0140000001", "0140000009", Company, "BX1")
        DefineLine("LFAX", EExportType.EETContractCustomer, ERefInfoCode.ERI_CC_Code, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERI_CC_FaxNumber, "", "")
        Dim folder As String = RunBatch(DefineBatch("FAX", EExportType.EETContractCustomer, "LFAX", ""))
        Assert.Contains("BX1;0140000009", File.ReadAllLines(Path.Combine(folder, "Batch.txt")))
    End Sub

End Class
