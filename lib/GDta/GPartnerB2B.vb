''' <summary>
''' A B2B seller of a partner (table PartnerB2B): the contract customer that its sales are made
''' for, found by the B2B code the seller books with.
''' </summary>
Public Class GPartnerB2B

    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public B2BCode As New GBString
    Public ContractCustomer_CompanyCode As New GBString
    Public ContractCustomer_Code As New GBString

    Public Function Find(ByVal Partner_CompanyCode As GBString, ByVal Partner_Code As GBString, ByVal B2BCode As GBString, Optional ByVal mdb As GMDB = Nothing) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.Connection(mdb), "SELECT ContractCustomer_CompanyCode, ContractCustomer_Code FROM PartnerB2B WHERE Partner_CompanyCode=? AND Partner_Code=? AND B2BCode=?", rs, _
                           Partner_CompanyCode.Value, Partner_Code.Value, B2BCode.Value) OrElse rs.EOF Then Return False
        Me.Partner_CompanyCode.Value = Partner_CompanyCode.Value
        Me.Partner_Code.Value = Partner_Code.Value
        Me.B2BCode.Value = B2BCode.Value
        ContractCustomer_CompanyCode.SQLToVB(GGDta.Col(rs, "ContractCustomer_CompanyCode"))
        ContractCustomer_Code.SQLToVB(GGDta.Col(rs, "ContractCustomer_Code"))
        Return True
    End Function

End Class

''' <summary>
''' The lock that a publication of a partner contract's catalogue holds (table
''' PartnerContractLock): while it is there, the web service takes no booking or cancelation.
''' </summary>
Public Class GPartnerContractLock

    Public Function IsPublicationRunning(ByVal Partner_CompanyCode As GBString, ByVal Partner_Code As GBString, ByVal Contract_CompanyCode As GBString, ByVal Contract_Code As GBString, ByVal mdb As GMDB) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(mdb, "SELECT Partner_Code FROM PartnerContractLock WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?", rs, _
                           Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value) Then Return False
        Return Not rs.EOF
    End Function

End Class

''' <summary>
''' A named counter (table Counter), e.g. the serial numbers of the Handshake-2 permissions of a
''' cash desk.
''' </summary>
Public Class GCounter

    Public CKey As New GBString
    Public CValue As Long

    Public Sub New()
    End Sub

    Public Sub New(ByVal Key As String, ByVal Value As Long)
        CKey.Value = Key
        CValue = Value
    End Sub

    Public Function Find(ByVal Key As GBString, ByVal mdb As GMDB) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(mdb, "SELECT CValue FROM Counter WHERE CKey=?", rs, Key.Value) OrElse rs.EOF Then Return False
        CKey.Value = Key.Value
        CValue = CLng(GGDta.Col(rs, "CValue"))
        Return True
    End Function

    Public Function AddNew(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(mdb, WithTransaction, New Object() {"INSERT INTO Counter (CKey, CValue) VALUES (?, ?)", CKey.Value, CValue})
    End Function

    Public Function Update(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(mdb, WithTransaction, New Object() {"UPDATE Counter SET CValue=? WHERE CKey=?", CValue, CKey.Value})
    End Function

End Class

''' <summary>
''' A line of the audit log of the web service (table AuditLog): which partner contract called
''' which web method, and what happened.
''' </summary>
Public Class GAuditLog

    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    Public Service As GDeclaration.EContractorService
    Public LogType As GDeclaration.ELogType
    Public State As New GBString

    Public Function AddNew(ByVal mdb As GMDB, ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(mdb, WithTransaction, New Object() { _
            "INSERT INTO AuditLog (LogDate, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, Service, LogType, State) VALUES (?, ?, ?, ?, ?, ?, ?, ?)", _
            Now, Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, CInt(Service), CInt(LogType), State.Value})
    End Function

End Class

''' <summary>
''' The order items of an order.
''' </summary>
Public Class GCollectionGOrderItem
    Inherits GGenericCollection(Of GOrderItem)
End Class
