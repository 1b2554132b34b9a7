''' <summary>
''' The published catalogue of a partner contract (table TicketCatalogue): the catalogue XML that
''' the web service sends to the partner.
''' </summary>
Public Class GTicketCatalogue

    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    Public Catalogue As New GBString

    Public Sub New()
    End Sub

    Public Sub New(ByVal pc As GPartnerContract, ByVal Catalogue As String)
        Partner_CompanyCode.Value = pc.Partner_CompanyCode.Value
        Partner_Code.Value = pc.Partner_Code.Value
        Contract_CompanyCode.Value = pc.Contract_CompanyCode.Value
        Contract_Code.Value = pc.Contract_Code.Value
        Me.Catalogue.Value = Catalogue
    End Sub

    Friend Function Read(ByVal pc As GPartnerContract, ByVal mdb As GMDB) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(mdb, "SELECT Catalogue FROM TicketCatalogue WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?", rs, _
                           pc.Partner_CompanyCode.Value, pc.Partner_Code.Value, pc.Contract_CompanyCode.Value, pc.Contract_Code.Value) Then Return False
        If rs.EOF Then Return False
        Partner_CompanyCode.Value = pc.Partner_CompanyCode.Value
        Partner_Code.Value = pc.Partner_Code.Value
        Contract_CompanyCode.Value = pc.Contract_CompanyCode.Value
        Contract_Code.Value = pc.Contract_Code.Value
        Catalogue.SQLToVB(GGDta.Col(rs, "Catalogue"))
        Return True
    End Function

    Public Function AddNew(ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.MDB, WithTransaction, New Object() { _
            "INSERT INTO TicketCatalogue (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, Catalogue) VALUES (?, ?, ?, ?, ?)", _
            Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, Catalogue.Value})
    End Function

    Public Function Delete(ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.MDB, WithTransaction, New Object() { _
            "DELETE FROM TicketCatalogue WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?", _
            Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value})
    End Function

End Class

''' <summary>
''' The published contractor data of a partner contract (table Contractor): its XML.
''' </summary>
Public Class GContractor

    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    Public Contractor As New GBString

    Public Sub New()
    End Sub

    Public Sub New(ByVal pc As GPartnerContract, ByVal Contractor As String)
        Partner_CompanyCode.Value = pc.Partner_CompanyCode.Value
        Partner_Code.Value = pc.Partner_Code.Value
        Contract_CompanyCode.Value = pc.Contract_CompanyCode.Value
        Contract_Code.Value = pc.Contract_Code.Value
        Me.Contractor.Value = Contractor
    End Sub

    Friend Function Read(ByVal pc As GPartnerContract, ByVal mdb As GMDB) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(mdb, "SELECT Contractor FROM Contractor WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?", rs, _
                           pc.Partner_CompanyCode.Value, pc.Partner_Code.Value, pc.Contract_CompanyCode.Value, pc.Contract_Code.Value) Then Return False
        If rs.EOF Then Return False
        Partner_CompanyCode.Value = pc.Partner_CompanyCode.Value
        Partner_Code.Value = pc.Partner_Code.Value
        Contract_CompanyCode.Value = pc.Contract_CompanyCode.Value
        Contract_Code.Value = pc.Contract_Code.Value
        Contractor.SQLToVB(GGDta.Col(rs, "Contractor"))
        Return True
    End Function

    Public Function AddNew(ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.MDB, WithTransaction, New Object() { _
            "INSERT INTO Contractor (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, Contractor) VALUES (?, ?, ?, ?, ?)", _
            Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, Contractor.Value})
    End Function

    Public Function Delete(ByVal WithTransaction As Boolean) As Boolean
        Return GGDta.Execute(GGDta.MDB, WithTransaction, New Object() { _
            "DELETE FROM Contractor WHERE Partner_CompanyCode=? AND Partner_Code=? AND Contract_CompanyCode=? AND Contract_Code=?", _
            Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value})
    End Function

End Class
