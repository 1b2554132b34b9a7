' Pairs an accounting date with an amount as two public wrapper fields, with no logic of its own.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("GPaymentDetail_NET.GPaymentDetail")> _
Public Class GPaymentDetail
    Public AccountingDate As New GBasic.GBDate
    Public Amount As New GBasic.GBDouble
    Private Sub Class_Terminate_Renamed()
        AccountingDate = Nothing
        Amount = Nothing
    End Sub
End Class
