Option Explicit On
Option Strict On

''' <summary>
''' The currencies of GData: the main one is the one GData's configuration names; the id is
''' FormatId(company, code).
''' </summary>
Public Class GCurrencyService
    Implements ICurrencyService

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
    End Sub

    Public Function GetMainCurrency() As CurrencyView Implements ICurrencyService.GetMainCurrency
        Return ToView(GGlobal.MyGData.MainCurrency)
    End Function

    Public Function GetCurrency(ByVal currencyId As String) As CurrencyView Implements ICurrencyService.GetCurrency
        Return ToView(FindCurrency(currencyId))
    End Function

    ''' <summary>
    ''' The amount as the currency writes it (its format and alphabetic code).
    ''' </summary>
    Public Function Format(ByVal amount As Decimal, ByVal currency As CurrencyView) As String Implements ICurrencyService.Format
        Dim found As GData.GCurrency = FindCurrency(If(currency Is Nothing, Nothing, currency.Id))
        If found Is Nothing Then Return Nothing
        Return found.FormatCurr(CDbl(amount))
    End Function

    ''' <summary>
    ''' The amount at GData's exchange rate between the two currencies; when either is
    ''' unknown or no rate links them, the amount as it is.
    ''' </summary>
    Public Function Convert(ByVal sourceAmount As Decimal, ByVal sourceCurrency As CurrencyView, ByVal destinationCurrency As CurrencyView) As Decimal Implements ICurrencyService.Convert
        Dim source As GData.GCurrency = FindCurrency(If(sourceCurrency Is Nothing, Nothing, sourceCurrency.Id))
        Dim destination As GData.GCurrency = FindCurrency(If(destinationCurrency Is Nothing, Nothing, destinationCurrency.Id))
        Dim destinationAmount As Double
        If source Is Nothing OrElse destination Is Nothing OrElse Not source.Convert(CDbl(sourceAmount), destination, destinationAmount) Then
            Return sourceAmount
        End If
        Return CDec(destinationAmount)
    End Function

    Private Shared Function FindCurrency(ByVal currencyId As String) As GData.GCurrency
        If String.IsNullOrEmpty(currencyId) Then Return Nothing
        Dim currency As New GData.GCurrency()
        If Not GGlobal.MyGData.FindCurrency(GBasic.GGBasic.GetCompanyCodeFromId(currencyId), GBasic.GGBasic.GetCodeFromId(currencyId), currency) Then
            Return Nothing
        End If
        Return currency
    End Function

    Private Shared Function ToView(ByVal currency As GData.GCurrency) As CurrencyView
        If currency Is Nothing OrElse currency.Code.Value = "" Then Return Nothing
        Dim view As New CurrencyView()
        view.Id = GBasic.GGBasic.FormatId(currency.CompanyCode.Value.Trim(), currency.Code.Value.Trim())
        view.StringRepresentation = currency.Label.Value.Trim()
        Return view
    End Function

End Class
