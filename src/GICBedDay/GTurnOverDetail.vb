' Holds one turnover line: an operation date, a quantity, a group code, an amount and an invoiced
' amount.
Option Strict Off
Option Explicit On

Public Class GTurnOverDetail

    Public OpDate As GBasic.GBDate
    Public Quantity As Integer
    Public Group_Code As GBasic.GBString
    Public Amount As GBasic.GBDouble
    Public AmountInvoice As GBasic.GBDouble


    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Creates each wrapper field so that callers can use them at once. Quantity is a plain Integer
    ''' and starts at zero.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        OpDate = New GBasic.GBDate
        Group_Code = New GBasic.GBString
        Amount = New GBasic.GBDouble
        AmountInvoice = New GBasic.GBDouble

    End Sub


End Class
