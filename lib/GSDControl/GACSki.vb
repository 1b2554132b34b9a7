''' <summary>
''' The ski-control company that a G7 company belongs to (table ACSkiCompany of the GData
''' database): its code in the ski-control data.
''' </summary>
Public Class GACSkiCompany
    Public CompanyCode As New GBasic.GBString
    Public SDCompanyCode As New GBasic.GBString
    ' The server and database of the company's ski-control data.
    Public DAZServer As New GBasic.GBString
    Public DAZDatabase As New GBasic.GBString

    Public Function Find(ByVal CompanyCode As GBasic.GBString) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        If Not GACSkiDB.FindRow("SELECT SDCompanyCode, DAZServer, DAZDatabase FROM ACSkiCompany WHERE CompanyCode = ?", result, CompanyCode.Value) Then Return False
        Me.CompanyCode.Value = CompanyCode.Value
        SDCompanyCode.Value = CStr(result.rdoColumns("SDCompanyCode").Value)
        DAZServer.Value = CStr(result.rdoColumns("DAZServer").Value)
        DAZDatabase.Value = CStr(result.rdoColumns("DAZDatabase").Value)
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
    Public SDLabel As New GBasic.GBString

    Public Function Find(ByVal SDCompanyCode As GBasic.GBString) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        If Not GACSkiDB.FindRow("SELECT SDCompanyID FROM ACSkiDomain WHERE SDCompanyCode = ?", result, SDCompanyCode.Value) Then Return False
        Me.SDCompanyCode.Value = SDCompanyCode.Value
        SDCompanyID = CInt(result.rdoColumns("SDCompanyID").Value)
        Return True
    End Function

    ''' <summary>
    ''' The ski-control company of number SDCompanyID, with its label.
    ''' </summary>
    Public Function Find(ByVal SDCompanyID As Short) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        If Not GACSkiDB.FindRow("SELECT SDCompanyCode, SDLabel FROM ACSkiDomain WHERE SDCompanyID = ?", result, SDCompanyID) Then Return False
        SDCompanyCode.Value = CStr(result.rdoColumns("SDCompanyCode").Value)
        SDLabel.Value = CStr(result.rdoColumns("SDLabel").Value)
        Me.SDCompanyID = SDCompanyID
        Return True
    End Function
End Class

''' <summary>
''' The ski-control companies that a G7 company issues keycards for (table ACSkiPool of the GData
''' database).
''' </summary>
Public Class GACSkiPool
    ''' <summary>
    ''' The numbers (SDCompanyID) of the ski-control companies that CompanyCode issues for; empty
    ''' when there is none or the table can't be read.
    ''' </summary>
    Public Shared Function GetAllEmitDomain(ByVal CompanyCode As String) As Short()
        Dim result As GBasic.GMDBResultSet = Nothing
        Dim domains As New List(Of Short)
        If GACSkiDB.FindRow("SELECT SDCompanyID FROM ACSkiPool WHERE CompanyCode = ? ORDER BY SDCompanyID", result, CompanyCode) Then
            While Not result.EOF
                domains.Add(CShort(result.rdoColumns("SDCompanyID").Value))
                result.MoveNext()
            End While
        End If
        Return domains.ToArray()
    End Function
End Class

''' <summary>
''' The ski customer type (table ACSkiCustomerType of the GData database) that a G7 ticket of a
''' company is linked to (table ACSkiCustomerTypeLink): SDDomainCode is the ski-control domain
''' whose permission the ticket gives.
''' </summary>
Public Class GACSkiCustomerType
    Public SDInternalRef As Integer
    Public SDDomainCode As Integer

    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal TicketCode As String) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        If Not GACSkiDB.FindRow("SELECT t.SDInternalRef, t.SDDomainCode FROM ACSkiCustomerType t INNER JOIN ACSkiCustomerTypeLink l ON l.SDInternalRef = t.SDInternalRef " &
                                "WHERE l.CompanyCode = ? AND l.TicketCode = ?", result, CompanyCode.Value, TicketCode) Then Return False
        SDInternalRef = CInt(result.rdoColumns("SDInternalRef").Value)
        SDDomainCode = CInt(result.rdoColumns("SDDomainCode").Value)
        Return True
    End Function
End Class

''' <summary>
''' What the SD370 access control needs to control a ticket: its ski customer type and the
''' ski-control company that issues the permission.
''' </summary>
Public Class GFindControlDataSki370Answer
    Public ACSkiCustomerType As New GACSkiCustomerType
    Public ACSkiDomainEmit As New GACSkiDomain
    Public ACSkiValidity As New GACSkiValidity
End Class

''' <summary>
''' The ski validity (table ACSkiValidity of the GData database) that a G7 ticket of a company is
''' linked to (table ACSkiValidityLink).
''' </summary>
Public Class GACSkiValidity
    Public SDInternalRef As Integer

    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal TicketCode As String) As Boolean
        Dim result As GBasic.GMDBResultSet = Nothing
        If Not GACSkiDB.FindRow("SELECT v.SDInternalRef FROM ACSkiValidity v INNER JOIN ACSkiValidityLink l ON l.SDInternalRef = v.SDInternalRef " &
                                "WHERE l.CompanyCode = ? AND l.TicketCode = ?", result, CompanyCode.Value, TicketCode) Then Return False
        SDInternalRef = CInt(result.rdoColumns("SDInternalRef").Value)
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
