''' <summary>
''' The ski-control company that a G7 company belongs to (table ACSkiCompany of the GData
''' database): its code in the ski-control data.
''' </summary>
Public Class GACSkiCompany
    Public CompanyCode As New GBasic.GBString
    Public SDCompanyCode As New GBasic.GBString

    Public Function Find(ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        If Not GACSkiDB.FindRow("SELECT SDCompanyCode FROM ACSkiCompany WHERE CompanyCode = ?", result, CompanyCode.Value) Then Return False
        Me.CompanyCode.Value = CompanyCode.Value
        SDCompanyCode.Value = CStr(result.rdoColumns("SDCompanyCode").Value)
        Return True
    End Function
End Class

''' <summary>
''' A ski-control company (table ACSkiDomain of the GData database): the number that its layers
''' carry on a keycard.
''' </summary>
Public Class GACSkiDomain
    Public SDCompanyCode As New GBasic.GBString
    Public SDCompanyID As Integer

    Public Function Find(ByVal SDCompanyCode As GBasic.GBString) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        If Not GACSkiDB.FindRow("SELECT SDCompanyID FROM ACSkiDomain WHERE SDCompanyCode = ?", result, SDCompanyCode.Value) Then Return False
        Me.SDCompanyCode.Value = SDCompanyCode.Value
        SDCompanyID = CInt(result.rdoColumns("SDCompanyID").Value)
        Return True
    End Function
End Class

Friend Module GACSkiDB
    ''' <summary>Runs the query on the GData database; True when it gives a row.</summary>
    Friend Function FindRow(ByVal Query As String, ByRef Result As GBasic.GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
        Dim nbr As Integer
        Using mdb As New GBasic.GMDB
            If Not mdb.Init(New GData.GDGlobal().GD.DSN) Then Return False
            Return mdb.ExecuteQueryWithResult(Query, Result, nbr, Values) AndAlso nbr > 0
        End Using
    End Function
End Module
