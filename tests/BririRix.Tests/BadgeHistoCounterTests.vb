Imports System.IO
Imports BririRix.GDeclaration

Partial Public Class BatchRunTests

    ''' <summary>
    ''' A badge-history export whose line has a counter column runs: each badge of the clients gets
    ''' the counter's next value, and the batch saves the counter forward.
    ''' </summary>
    <Fact>
    Public Sub BadgeHistoryExportNumbersTheBadgesByACounter()
        Assert.True(Ready)
        Exec("DallaBex", "DELETE FROM BadgeHisto WHERE CompanyCode = ?", Company)
        Try
            For Each badge As String() In {New String() {"1", "BX0000001", "01-0001"}, New String() {"2", "BX0000003", "01-0003"}}
                Exec("DallaBex", "INSERT INTO BadgeHisto (CompanyCode, InternalRef, Client_Code, NumBadge, Valid) VALUES (?, ?, ?, ?, 1)", Company, CDbl(badge(0)), badge(1), badge(2))
            Next
            DefineCounter("BHN")
            DefineLine("LBADGE", EExportType.EEClientBadgeHisto, ERefInfoCode.ERI_BH_NumBadge, "", "", ERefInfoCode.ERIFixedText, ";", "", ERefInfoCode.ERINumCounter, "BHN", "")
            Dim folder As String = RunBatch(DefineBatch("BADGE", EExportType.EEClientBadgeHisto, "LBADGE", ""))
            Assert.Equal({"01-0001;7", "01-0003;8"}, File.ReadAllLines(Path.Combine(folder, "Batch.txt")))
            Dim Counter As New BririRix.GNumCounter
            Assert.True(Counter.Find(S(Company), S("BHN")), BririRix.GGlobal.ErrMessage)
            Assert.Equal(9.0, CDbl(Counter.CurrentValue.Value))
        Finally
            Exec("DallaBex", "DELETE FROM BadgeHisto WHERE CompanyCode = ?", Company)
        End Try
    End Sub

End Class
