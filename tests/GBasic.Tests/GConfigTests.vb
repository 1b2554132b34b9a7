Imports System.IO

Public Class GConfigTests

    <Fact>
    Public Sub WrittenValuesAreReadBack()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ini")
        Try
            Dim config As New GConfig(file)
            Assert.True(config.WriteString("Database", "Language", "French"))
            Assert.True(config.WriteBoolean("Parameters", "ReturnList", True))
            Assert.True(config.WriteString("database", "GData", "GData2"))
            Dim reread As New GConfig
            reread.Init(file)
            Dim s As String = Nothing
            Dim b As Boolean
            Assert.True(reread.ReadString("DATABASE", "language", "", s))
            Assert.Equal("French", s)
            Assert.True(reread.ReadString("Database", "GData", "", s))
            Assert.Equal("GData2", s)
            Assert.True(reread.ReadBoolean("Parameters", "ReturnList", False, b))
            Assert.True(b)
            ' The section written in another case is the same one: 2 sections, 3 keys.
            Assert.Equal(5, IO.File.ReadAllLines(file).Length)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub MissingKeyGivesTheDefaultAndNotFound()
        Dim config As New GConfig(Path.Combine(Path.GetTempPath(), "no-such-file.ini"))
        Dim s As String = Nothing
        Dim notFound As Boolean
        Assert.False(config.ReadString("Database", "Message", "GMDefault.mdb", s, notFound))
        Assert.Equal("GMDefault.mdb", s)
        Assert.True(notFound)
    End Sub

End Class
