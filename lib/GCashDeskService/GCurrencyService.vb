Option Explicit On
Option Strict On

''' <summary>
''' The currencies of the cash desk: GData's currencies of the company, the main one the one
''' GData's configuration names; the id is FormatId(company, code). Amounts are written in the
''' currency's own format.
''' </summary>
Public Class GCurrencyService
    Inherits CurrencyService

    Private Shared _myInstance As GCurrencyService
    Public Shared ReadOnly Property MyInstance() As GCurrencyService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GCurrencyService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetMainCurrency(login As LoginView) As CurrencyView
        Return ToView(GGlobal.MyGData.MainCurrency)
    End Function

    Public Overrides Function GetCurrency(login As LoginView, currencyId As String) As CurrencyView
        Return ToView(FindCurrency(currencyId))
    End Function

    Public Overrides Function Format(amount As Decimal, currency As CurrencyView) As String
        Dim found As GData.GCurrency = FindCurrency(If(currency Is Nothing, Nothing, currency.Id))
        If found Is Nothing Then
            Return Nothing
        End If
        Return found.FormatCurr(CDbl(amount))
    End Function

    ''' <summary>
    ''' The amount at GData's exchange rate; Decimal.MinValue (no answer) when a currency is
    ''' unknown or no rate links them.
    ''' </summary>
    Public Overrides Function Convert(sourceAmount As Decimal, sourceCurrency As CurrencyView, destinationCurrency As CurrencyView) As Decimal
        Dim source As GData.GCurrency = FindCurrency(If(sourceCurrency Is Nothing, Nothing, sourceCurrency.Id))
        Dim destination As GData.GCurrency = FindCurrency(If(destinationCurrency Is Nothing, Nothing, destinationCurrency.Id))
        Dim destinationAmount As Double
        If source Is Nothing OrElse destination Is Nothing OrElse Not source.Convert(CDbl(sourceAmount), destination, destinationAmount) Then
            Return Decimal.MinValue
        End If
        Return CDec(destinationAmount)
    End Function

    Private Shared Function FindCurrency(currencyId As String) As GData.GCurrency
        If String.IsNullOrEmpty(currencyId) Then
            Return Nothing
        End If
        Dim currency As New GData.GCurrency()
        If Not GGlobal.MyGData.FindCurrency(GBasic.GGBasic.GetCompanyCodeFromId(currencyId), GBasic.GGBasic.GetCodeFromId(currencyId), currency) Then
            Return Nothing
        End If
        Return currency
    End Function

    Private Shared Function ToView(currency As GData.GCurrency) As CurrencyView
        If currency Is Nothing OrElse currency.Code.Value = "" Then
            Return Nothing
        End If
        Return New CurrencyView(GBasic.GGBasic.FormatId(currency.CompanyCode.Value.Trim(), currency.Code.Value.Trim()), currency.Label.Value.Trim())
    End Function
End Class
