' Holds one turnover row: an accounting date, a group code and two amounts, Amount and
' AmountInvoice, as public wrapper fields with no logic.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("GTurnOverDetail_NET.GTurnOverDetail")> _
Public Class GTurnOverDetail
    Public AccountingDate As New GBasic.GBDate
    Public Group_Code As New GBasic.GBString
    Public Amount As New GBasic.GBDouble
    Public AmountInvoice As New GBasic.GBDouble
    Private Sub Class_Terminate_Renamed()
        AccountingDate = Nothing
        Group_Code = Nothing
        Amount = Nothing
        AmountInvoice = Nothing
    End Sub
End Class
