''' <summary>
''' A data source that GDsn writes into the user's odbc.ini (removed again at the end).
''' </summary>
Public Class GDsnTests

    <Fact>
    Public Sub AnAccessFileDataSourceReachesTheDatabaseOfItsName()
        Dim d As GDsn = GDsn.MakeDsnAccess("GBasicTestFile", "C:\G7\DB\GBasicTest.MDB")
        Try
            Assert.True(d.Save(False))
            Assert.Equal("GBasicTest", GDsn.GetDSN("GBasicTestFile").Database)
            Using mdb As New GMDB
                Assert.True(mdb.Init("GBasicTestFile"), GBGlobal.GB.Error.ToString())
                Dim rs As GMDBResultSet = Nothing
                Dim n As Integer
                Assert.True(mdb.ExecuteQueryWithResult("SELECT Code FROM [Order]", rs, n))
                Assert.Equal(3, n)
            End Using
        Finally
            d.Delete()
        End Try
        Assert.Null(GDsn.GetDSN("GBasicTestFile"))
    End Sub

End Class
