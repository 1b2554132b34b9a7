''' <summary>
''' A web login of the partner sale tied to a cash desk of a company (table WebLogin); a login
''' that manages miles keeps the miles loyalty off for that desk's orders.
''' </summary>
Public Class GWebLogin

    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public CashDeskCode As New GBasic.GBString
    Public MilesManagement As New GBasic.GBBoolean

    ''' <summary>
    ''' Every login of the cash desk; Nothing when the query fails.
    ''' </summary>
    Public Function GetWebLoginByCashDesk(ByVal CompanyCode As String, ByVal CashDeskCode As String) As List(Of GWebLogin)
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim Logins As New List(Of GWebLogin)

        If Not GGlobal.GGCI.ExecuteQueryWithValues("SELECT CompanyCode, Code, CashDeskCode, MilesManagement FROM WebLogin WHERE CompanyCode = ? AND CashDeskCode = ?", rs, Nbr, CompanyCode, CashDeskCode) Then
            Return Nothing
        End If
        While Not rs.EOF
            Dim Login As New GWebLogin
            Login.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            Login.Code.SQLToVB(rs.rdoColumns("Code").Value)
            Login.CashDeskCode.SQLToVB(rs.rdoColumns("CashDeskCode").Value)
            Login.MilesManagement.SQLToVB(rs.rdoColumns("MilesManagement").Value)
            Logins.Add(Login)
            rs.MoveNext()
        End While
        rs.Close()
        Return Logins
    End Function

End Class
