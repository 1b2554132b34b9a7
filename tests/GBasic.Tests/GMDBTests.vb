''' <summary>
''' GMDB on the database GBasicTest (db/GBasicTest.sql), reached by its ODBC DSN.
''' </summary>
Public Class GMDBTests
    Implements IDisposable

    Private ReadOnly MDB As New GMDB

    Public Sub New()
        Assert.True(MDB.Init("GBasicTest"), "DSN GBasicTest: run db/setup")
        MDB.ExecuteQuery("DELETE FROM Note")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MDB.Dispose()
    End Sub

    Private Function Count(ByVal sql As String) As Integer
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Assert.True(MDB.ExecuteQueryWithResult(sql, rs, n))
        Return CInt(rs.rdoColumns(0).Value)
    End Function

    <Fact>
    Public Sub QueryWithBracketsTopPlusAndIif()
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Assert.True(MDB.ExecuteQueryWithResult("SELECT TOP 2 [Code] + '-' + Label AS Txt, iif(Qty > 1, 'many', 'one') AS Kind FROM [Order] WHERE Label <> '[x]' ORDER BY Code DESC", rs, n))
        Assert.Equal(2, n)
        Assert.Equal("C3-Third", rs.rdoColumns("Txt").Value)
        Assert.Equal("many", rs.rdoColumns("KIND").Value)
    End Sub

    <Fact>
    Public Sub TopInsideSubqueryLimitsOnlyTheSubquery()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM [Order] WHERE Code IN (SELECT TOP 1 Code FROM [Order] ORDER BY Qty DESC)"))
    End Sub

    <Fact>
    Public Sub ResultSetIsWalkedToEOF()
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Assert.True(MDB.ExecuteQueryWithResult("SELECT Code, Qty FROM [Order] ORDER BY Code", rs, n))
        Dim codes As String = ""
        Dim total As Integer
        While Not rs.EOF
            codes &= CStr(rs.rdoColumns("Code").Value)
            total += CInt(rs.rdoColumns("Qty").Value)
            rs.MoveNext()
        End While
        Assert.Equal("A1B2C3", codes)
        Assert.Equal(6, total)
        rs.MoveFirst()
        Assert.Equal("A1", rs.rdoColumns("code").Value)
    End Sub

    <Fact>
    Public Sub TransactionEndedWithFailureIsRolledBack()
        MDB.BeginTransaction()
        Assert.True(MDB.ExecuteQuery("INSERT INTO Note VALUES ('kept?', '2024-01-01')"))
        MDB.EndTransaction(False)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM Note"))
    End Sub

    <Fact>
    Public Sub FailedInnerTransactionRollsBackTheOuterOne()
        MDB.BeginTransaction()
        MDB.ExecuteQuery("INSERT INTO Note VALUES ('outer', '2024-01-01')")
        MDB.BeginTransaction()
        MDB.ExecuteQuery("INSERT INTO Note VALUES ('inner', '2024-01-01')")
        MDB.EndTransaction(False)
        MDB.EndTransaction(True)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM Note"))
    End Sub

    <Fact>
    Public Sub FailingQueryReturnsFalseAndSetsTheError()
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Assert.False(MDB.ExecuteQueryWithResult("SELECT NoSuchColumn FROM [Order]", rs, n))
        Assert.Equal("ExecuteQueryWithResult", New GBGlobal().GB.Error.Method)
    End Sub

    <Fact>
    Public Sub FormattedStringAndDateGoInAndComeBackUnchanged()
        Dim txt As New GBString("O'Brien's ""x""")
        Dim created As New GBDate(New Date(2024, 3, 5, 14, 7, 9))
        Assert.Equal("'O''Brien''s ""x""'", txt.VBtoSQL(MDB.BaseType))
        Assert.Equal("'2024-03-05 14:07:09'", created.DateTimeVBtoSQL(MDB.BaseType))
        Assert.True(MDB.ExecuteQuery("INSERT INTO Note VALUES (" & txt.VBtoSQL(MDB.BaseType) & ", " & created.DateTimeVBtoSQL(MDB.BaseType) & ")"))
        Dim rs As GMDBResultSet = Nothing
        Dim n As Integer
        Assert.True(MDB.ExecuteQueryWithResult("SELECT Txt, Created FROM Note WHERE Txt" & txt.VBtoSQLEgal(MDB.BaseType) & " AND Created=" & created.DateTimeVBtoSQL(MDB.BaseType), rs, n))
        Assert.Equal(1, n)
        Dim back As New GBDate
        back.SQLToVB(rs.rdoColumns("Created").Value)
        Assert.Equal(created.Value, back.Value)
    End Sub

    <Fact>
    Public Sub AccessDateFormatIsUsedForAccess()
        Dim d As New GBDate(New Date(2024, 3, 5, 14, 7, 9))
        Assert.Equal("#03/05/2024 00:00:00#", d.DateVBtoSQL(GDeclaration.EDBDriverType.EDBDriverTypeAccess))
        ' A query written in the Access dialect still runs here, the literal read as that date.
        Assert.True(MDB.ExecuteQuery("INSERT INTO Note VALUES ('#1', " & d.DateTimeVBtoSQL(GDeclaration.EDBDriverType.EDBDriverTypeAccess) & ")"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM Note WHERE Txt = '#1' AND Created > #03/05/2024 14:07:08# AND Created < #03/06/2024#"))
        Assert.True(MDB.ExecuteQuery("DELETE * FROM Note WHERE Txt = '#1'"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM Note"))
    End Sub

    <Fact>
    Public Sub ValuesAreBoundInOrderNothingAsNullAndBlobsRoundTrip()
        Assert.True(MDB.ExecuteQuery("CREATE TEMP TABLE Pic (Code varchar(5), Img bytea, Remark varchar(10))"))
        Assert.True(MDB.ExecuteQuery("INSERT INTO Pic VALUES (?, NULL, ?)", "P1", Nothing))
        Dim logo As Byte() = {0, 1, 2, 255, 39}
        Assert.True(MDB.UpdateBlob("Pic", "Img", " WHERE Code='P1'", logo))
        Dim rs As GMDBResultSet = Nothing
        Assert.True(MDB.ExecuteQueryWithResult("SELECT Img, Remark FROM Pic WHERE Code=?", rs, 0, "P1"))
        Assert.Equal(logo, CType(rs.rdoColumns("Img").Value, Byte()))
        Assert.True(IsDBNull(rs.rdoColumns("Remark").Value))
    End Sub

    <Fact>
    Public Sub ConverterDatePatternsReadMAsMonthOrMinuteLikeVB()
        Dim c As GSQLConverter = GBGlobal.GB.SQLConverter
        Dim d As String = "CAST('2024-03-05 14:07:09' AS timestamp)"
        Dim rs As GMDBResultSet = Nothing
        Assert.True(MDB.ExecuteQueryWithResult("SELECT " & c.GFormatDate(MDB.BaseType, d, "yyyy/mm/dd") & " AS A, " & c.GFormatDate(MDB.BaseType, d, "hh:nn") & " AS B, " & c.GFormatDate(MDB.BaseType, d, "d.M.yyyy HH:mm") & " AS C, " & c.GDateDiff(GDeclaration.EDBDriverType.EDBDriverTypeAccess, "n", d, "CAST('2024-03-05 15:00:00' AS timestamp)") & " AS D", rs, 0))
        Assert.Equal("2024/03/05", rs.rdoColumns("A").Value)
        Assert.Equal("14:07", rs.rdoColumns("B").Value)
        Assert.Equal("5.3.2024 14:07", rs.rdoColumns("C").Value)
        Assert.Equal(53, CInt(rs.rdoColumns("D").Value))
    End Sub

    <Fact>
    Public Sub LimitationsUseLikeOnlyForWildcardsAndTicketListsDropTheUsage()
        Dim gb As GGBasic = GBGlobal.GB
        Assert.Equal(2, Count("SELECT COUNT(*) FROM [Order] WHERE " & gb.CreateSQLLimitation(False, "Code", New GBString("A*").TranslateLikeCriteria(False))))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM [Order] WHERE " & gb.CreateSQLLimitation(True, "Code", New GBString("B2").TranslateLikeCriteria(False))))
        Assert.Equal(2, Count("SELECT COUNT(*) FROM [Order] WHERE Code IN (" & gb.PrepareTicketEnumCriteria("A101, C302") & ")"))
    End Sub

    <Fact>
    Public Sub NotEqualNullMeansHasAValueOutsideQuotes()
        Assert.Equal(3, Count("SELECT COUNT(*) FROM [Order] WHERE Label<>NULL AND Label <> '<> NULL'"))
    End Sub

End Class
