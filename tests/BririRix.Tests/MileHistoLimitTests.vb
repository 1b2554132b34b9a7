Imports System.IO
Imports BririRix.GDeclaration

Partial Public Class BatchRunTests

    ''' <summary>
    ''' A mile-history export limited to a client card type writes the miles of the clients that
    ''' hold a card of that type only, once each.
    ''' </summary>
    <Fact>
    Public Sub AMileHistoryExportKeepsTheClientsOfTheLimitsCardType()
        Assert.True(Ready)
        Exec("DallaBex", "DELETE FROM MileHisto WHERE CompanyCode = ?", Company)
        Exec("DallaBex", "DELETE FROM BadgeHisto WHERE CompanyCode = ?", Company)
        Try
            For Each row As String() In {New String() {"1", "BX0000001", "10", "1"}, New String() {"2", "BX0000003", "30", "2"}}
                Exec("DallaBex", "INSERT INTO BadgeHisto (CompanyCode, InternalRef, Client_Code, NumBadge, Valid, CardType) VALUES (?, ?, ?, ?, 1, ?)", Company, CDbl(row(0)), row(1), "01-000" & row(0), CInt(row(3)))
                Exec("DallaBex", "INSERT INTO MileHisto (CompanyCode, ClientCode, InternalRef, Quantity) VALUES (?, ?, ?, ?)", Company, row(1), CDbl(row(0)), CInt(row(2)))
            Next
            ' The limit as frmLimit saves it: card type equal to 1.
            Dim Limit As New BririRix.GLimit
            Limit.CompanyCode = S(Company)
            Limit.Code = S("CARD1")
            Limit.Label = S("Card type 1")
            Assert.True(Limit.AddNew(True))
            Dim Criteria As New BririRix.GLimitCriteria
            Criteria.CompanyCode = S(Company)
            Criteria.Limit_Code = S("CARD1")
            Criteria.Criteria = ERefCriteria.ERCClientCardType
            Criteria.Comparison = EComparison.ECEgal
            Criteria.Val = S("1")
            Assert.True(BririRix.GGlobal.MLimitCriteria.AddNew(Criteria, True))
            DefineLine("LMILE", EExportType.EETMileHisto, ERefInfoCode.ERI_Client_Code, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERI_MH_Quantity, "", "")
            Dim folder As String = RunBatch(DefineBatch("MILE", EExportType.EETMileHisto, "LMILE", "CARD1"))
            Assert.Equal({"BX0000001;10"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")))
        Finally
            Exec("DallaBex", "DELETE FROM MileHisto WHERE CompanyCode = ?", Company)
            Exec("DallaBex", "DELETE FROM BadgeHisto WHERE CompanyCode = ?", Company)
        End Try
    End Sub

End Class
