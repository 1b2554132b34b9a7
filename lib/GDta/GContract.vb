''' <summary>
''' A partner booking contract of a company (table Contract): the sale profile (cash desk model)
''' whose tickets its partners may book.
''' </summary>
Public Class GContract

    Public CompanyCode As New GBString
    Public Code As New GBString
    Public Label As New GBString
    Public CashDeskModelCompanyCode As New GBString
    Public CashDeskModelCode As New GBString

    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not GGDta.Query(GGDta.MDB, "SELECT CompanyCode, Code, Label, CashDeskModelCompanyCode, CashDeskModelCode FROM Contract WHERE CompanyCode=? AND Code=?", rs, CompanyCode.Value, Code.Value) Then Return False
        If rs.EOF Then Return False
        Me.CompanyCode.SQLToVB(GGDta.Col(rs, "CompanyCode"))
        Me.Code.SQLToVB(GGDta.Col(rs, "Code"))
        Label.SQLToVB(GGDta.Col(rs, "Label"))
        CashDeskModelCompanyCode.SQLToVB(GGDta.Col(rs, "CashDeskModelCompanyCode"))
        CashDeskModelCode.SQLToVB(GGDta.Col(rs, "CashDeskModelCode"))
        Return True
    End Function

End Class
