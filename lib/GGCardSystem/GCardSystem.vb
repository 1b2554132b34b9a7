''' <summary>
''' A card system of a company (table CardSystem of the GData database, reached by the DSN that
''' Ini\GData.ini names under [Database] GData).
''' </summary>
Public Class GCardSystem

    Public CompanyCode As New GBString
    Public Code As GDeclaration.ECardSystem = GDeclaration.ECardSystem.ECS_NONE
    Public Label As New GBString

    ''' <summary>
    ''' Loads the card system Code of the company; False (and GB.Error) when the company has none.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GDeclaration.ECardSystem) As Boolean
        Dim Config As New GConfig(GB.ConcatDirectoryFile(GB.GPath, "Ini\GData.ini"))
        Dim DSN As String = ""
        Dim MDB As New GMDB
        Dim rs As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Config.ReadString("Database", "GData", "GData", DSN, False)
        If Not MDB.Init(DSN) Then Return False
        Find = MDB.ExecuteQueryWithResult("SELECT Label FROM CardSystem WHERE CompanyCode = ? AND Code = ?", rs, Nbr, CompanyCode.Value, CInt(Code))
        If Find AndAlso Nbr = 0 Then
            GB.Error.InitWithString("No card system " & CInt(Code), GBasic.GDeclaration.EErrorLevel.ELError, "GCardSystem", "Find", CompanyCode.Value)
            Find = False
        End If
        If Find Then
            Me.CompanyCode.Value = CompanyCode.Value
            Me.Code = Code
            Label.SQLToVB(rs.rdoColumns("Label").Value)
        End If
        If rs IsNot Nothing Then rs.Close()
        MDB.Dispose()
    End Function

    ''' <summary>
    ''' Starts the devices of the desk, the card reader among them.
    ''' </summary>
    Public Function InitReader() As Boolean
        Return (New GDevice.GDevGlobal).GDev.Init()
    End Function

End Class
