''' <summary>
''' The database of the SD370 access control of a company: the one that its ACSkiCompany row
''' (GData) names as DAZDatabase, reached through the DSN of that name.
''' </summary>
Public Class GGSD370
    Private MDB As GBasic.GMDB
    Private mIsConnected As Boolean

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mIsConnected
        End Get
    End Property

    ''' <summary>False (GB.Error set) when the company has no SD370 database or it can't be reached.</summary>
    Public Function InitSD370(ByVal CompanyCode As String) As Boolean
        Dim company As New GACSkiCompany
        If Not company.Find(New GBasic.GBString(CompanyCode)) Then
            Call New GBasic.GBGlobal().GB.Error.InitWithString("No SD370 database for company " & CompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GGSD370", "InitSD370", "ACSkiCompany")
            Return False
        End If
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = New GBasic.GMDB
        mIsConnected = MDB.Init(company.DAZDatabase.Value)
        Return mIsConnected
    End Function

    ''' <summary>A failed query tells whether the connection is still there (IsConnected).</summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GBasic.GMDBResultSet) As Boolean
        If MDB Is Nothing Then Return False
        If MDB.ExecuteQueryWithResultNoNbr(Query, Result) Then Return True
        mIsConnected = MDB.TestConnection()
        Return False
    End Function
End Class
