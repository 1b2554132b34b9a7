''' <summary>
''' Holds GSupportedChipType, reached as GSDControl.GSupportedChipType; inside a module the class
''' leaves the plain name GSupportedChipType to GDta's in files that import both GSDControl and GDta.
''' </summary>
Public Module GSDChipTypes

    ''' <summary>
    ''' The chip types that a company's access control accepts (table SupportedChipType of the GDta
    ''' database, reached through the DSN that Ini\GDta.ini names under [Database] GDta).
    ''' </summary>
    Public Class GSupportedChipType

        ''' <summary>
        ''' The chip types of the company, empty when it has none; Nothing when the database can't be read.
        ''' </summary>
        Public Shared Function GetAll(ByVal CompanyCode As String) As GDevice.GDeclaration.EChipType()
            Dim DSN As String = "GDta"
            Dim Config As New GBasic.GConfig(New GBasic.GBGlobal().GB.GPath & "\Ini\GDta.ini")
            Config.ReadString("Database", "GDta", "GDta", DSN)
            Dim MDB As New GBasic.GMDB
            Try
                Dim rs As GBasic.GMDBResultSet = Nothing
                If Not MDB.Init(DSN) OrElse Not MDB.ExecuteQueryWithResult("SELECT ChipTypeCode FROM SupportedChipType WHERE CompanyCode=? ORDER BY ChipTypeCode", rs, 0, CompanyCode) Then Return Nothing
                Dim ChipTypes As New List(Of GDevice.GDeclaration.EChipType)
                Do While Not rs.EOF
                    ChipTypes.Add(CType(CInt(rs.rdoColumns("ChipTypeCode").Value), GDevice.GDeclaration.EChipType))
                    rs.MoveNext()
                Loop
                Return ChipTypes.ToArray()
            Finally
                MDB.Dispose()
            End Try
        End Function

    End Class

End Module
