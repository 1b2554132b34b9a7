' Carries one turnover entry made of an operation date, an amount and an invoiced amount, each
' created up front.
Option Strict Off

Imports System.Math

Public Class GTurnOverDetail
  '
  ' *********************************  Public Dictionnary *********************************
  '
  Public OpDate         As New GBasic.GBDate
  Public Amount         As New GBasic.GBDouble
  Public AmountInvoice  As New GBasic.GBDouble
End Class
