' Company-scoped code/value pair; GRequest.FindMoreInfo matches on both keys, while AddMoreInfo
' refuses a repeated code regardless of case.
Imports GBasic
Public Class GRMoreInfo
    Public CompanyCode As String
    Public Code As String
    Public Value As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal companyCode As String, ByVal code As String, ByVal value As String)
        Me.CompanyCode = companyCode
        Me.Code = code
        Me.Value = value
    End Sub

End Class
