''' <summary>
''' A partner of a company (table Partner): an organizer or retailer that books through the
''' web service or whose sales are posted in a cash desk.
''' </summary>
Public Class GPartner

    Friend Const Columns As String = "CompanyCode, Code, Label, Type, CashDeskCode"

    Public CompanyCode As New GBString
    Public Code As New GBString
    Public Label As New GBString
    Public Type As GDeclaration.EPartnerType
    Public CashDeskCode As New GBString

    Friend Sub Read(ByVal rs As GMDBResultSet)
        CompanyCode.SQLToVB(GGDta.Col(rs, "CompanyCode"))
        Code.SQLToVB(GGDta.Col(rs, "Code"))
        Label.SQLToVB(GGDta.Col(rs, "Label"))
        Type = CType(CInt(GGDta.Col(rs, "Type")), GDeclaration.EPartnerType)
        CashDeskCode.SQLToVB(GGDta.Col(rs, "CashDeskCode"))
    End Sub

    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString, Optional ByVal mdb As GMDB = Nothing) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.Connection(mdb), "SELECT " & Columns & " FROM Partner WHERE CompanyCode=? AND Code=?", rs, CompanyCode.Value, Code.Value) Then Return False
        If rs.EOF Then Return False
        Read(rs)
        Return True
    End Function

End Class
