Option Explicit On
Option Strict On

''' <summary>
''' Payment types of the login's company (GData PaymentType), in their display order; the rounding
''' of a payment and how the change is given back.
''' </summary>
Public Class GPaymentOperationService
    Inherits PaymentOperationService

    Private Shared _myInstance As GPaymentOperationService
    Public Shared ReadOnly Property MyInstance() As GPaymentOperationService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GPaymentOperationService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetPaymentTypes(login As LoginView, shift As ShiftView, transaction As TransactionView) As PaymentTypeView()
        Dim paymentTypes As New List(Of GData.GPaymentType)()
        If Not GGlobal.MyGData.FindAllPaymentTypes(New GBasic.GBString(login.CompanyId), paymentTypes) Then
            Return Nothing
        End If
        paymentTypes.Sort(Function(a, b) a.DisplayOrder.CompareTo(b.DisplayOrder))
        Dim views As New List(Of PaymentTypeView)()
        For Each paymentType As GData.GPaymentType In paymentTypes
            views.Add(GetPaymentTypeView(paymentType))
        Next
        Return views.ToArray()
    End Function

    Private Shared Function GetPaymentTypeView(paymentType As GData.GPaymentType) As PaymentTypeView
        Return New PaymentTypeView(GBasic.GGBasic.FormatId(paymentType.CompanyCode, paymentType.Code), paymentType.Label.Value,
            GBasic.GGBasic.FormatId(CurrencyCompanyCode(paymentType), CurrencyCode(paymentType)), paymentType.UseCashDrawer.Value)
    End Function

    ''' <summary>
    ''' The currency of a payment type: GData's main currency for a principal-currency type (as
    ''' GuiData's payment type window shows it), else its default currency.
    ''' </summary>
    Public Shared Function CurrencyCompanyCode(paymentType As GData.GPaymentType) As GBasic.GBString
        Return If(paymentType.PrincipalCurrency.Value, GGlobal.MyGData.GDConfig.MainCurrency_CompanyCode, paymentType.DefaultCurrency_CompanyCode)
    End Function

    Public Shared Function CurrencyCode(paymentType As GData.GPaymentType) As GBasic.GBString
        Return If(paymentType.PrincipalCurrency.Value, GGlobal.MyGData.GDConfig.MainCurrency_Code, paymentType.DefaultCurrency)
    End Function

    Public Overrides Function GetPaymentType(login As LoginView, paymentTypeId As String) As PaymentTypeView
        Dim paymentType As New GData.GPaymentType()
        If Not GGlobal.MyGData.FindPaymentType(GBasic.GGBasic.GetCompanyCodeFromId(paymentTypeId), GBasic.GGBasic.GetCodeFromId(paymentTypeId), paymentType) Then
            Return Nothing
        End If
        Return GetPaymentTypeView(paymentType)
    End Function

    ''' <summary>
    ''' The payment screen starts with the first payment type in display order.
    ''' </summary>
    Public Overrides Function GetPreferredPaymentType(login As LoginView, shift As ShiftView, transaction As TransactionView, additionnalReferenceId As String) As PaymentTypeView
        Dim views As PaymentTypeView() = GetPaymentTypes(login, shift, transaction)
        If views Is Nothing OrElse views.Length = 0 Then
            Return Nothing
        End If
        Return views(0)
    End Function

    ''' <summary>
    ''' The card payment type is the one the action names, else the first one linked to the
    ''' payment terminal in the machine's device settings.
    ''' </summary>
    Public Overrides Function GetPaymentTypeForCreditCard(login As LoginView, shift As ShiftView, transaction As TransactionView, additionnalReferenceId As String) As PaymentTypeView
        If Not String.IsNullOrEmpty(additionnalReferenceId) Then
            Return GetPaymentType(login, additionnalReferenceId)
        End If
        If Not GGlobal.MyGDevice.Init() Then
            Return Nothing
        End If
        For Each link As GDevice.GPTLink In GDevice.GPT.FindPT().PaymentLinks
            Dim paymentType As PaymentTypeView = GetPaymentType(login, GBasic.GGBasic.FormatId(login.CompanyId, link.G7Type))
            If paymentType IsNot Nothing Then
                Return paymentType
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Cash is the payment type that GData's configuration names for it.
    ''' </summary>
    Public Overrides Function GetPaymentTypeForCash(login As LoginView, shift As ShiftView, transaction As TransactionView, additionnalReferenceId As String) As PaymentTypeView
        Return GetPaymentType(login, GBasic.GGBasic.FormatId(GGlobal.MyGData.GDConfig.CashPayment_CompanyCode, GGlobal.MyGData.GDConfig.CashPayment_Code))
    End Function

    ''' <summary>
    ''' The change is given back in cash at once when the cash-desk preference [Repayment]
    ''' Automatic says so (the configurator's "refund by cash").
    ''' </summary>
    Public Overrides Function GetRefundPreference(login As LoginView, shift As ShiftView, transaction As TransactionView, paymentOperation As PaymentOperationView) As RefundPreferenceView
        Dim automatic As String = GActionPadService.ReadPreference(login.GetServicesLogin(), "Repayment", "Automatic")
        Return New RefundPreferenceView(automatic = "1" OrElse String.Compare(automatic, "True", True) = 0, GetPaymentTypeForCash(login, shift, transaction, Nothing))
    End Function

    ''' <summary>
    ''' GData's rounding: a payment into the cash drawer is rounded to its currency's cash
    ''' precision; the payment in the main currency is at GData's rates, and what it leaves owed
    ''' below the main currency's cash precision is its rounding difference.
    ''' </summary>
    Public Overrides Function ApplyPaymentOperationRoundingRules(login As LoginView, shift As ShiftView, transaction As TransactionView, paymentOperation As PaymentOperationView, remainingAmountInMainCurrency As Decimal) As Torvozo.Services.ValidationView
        Dim paymentType As New GData.GPaymentType()
        Dim currency As New GData.GCurrency()
        Dim amountInMainCurrency As Double
        If Not GGlobal.MyGData.FindPaymentType(GBasic.GGBasic.GetCompanyCodeFromId(paymentOperation.PaymentTypeId), GBasic.GGBasic.GetCodeFromId(paymentOperation.PaymentTypeId), paymentType) OrElse
                Not GGlobal.MyGData.FindCurrency(CurrencyCompanyCode(paymentType), CurrencyCode(paymentType), currency) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Dim amount As Double = CDbl(paymentOperation.Amount)
        If paymentType.UseCashDrawer.Value Then
            amount = currency.RoundCashPrecision(amount)
        End If
        If Not currency.Convert(amount, GGlobal.MyGData.MainCurrency, amountInMainCurrency) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        paymentOperation.Amount = CDec(amount)
        paymentOperation.AmountInMainCurrency = CDec(amountInMainCurrency)
        ' The payments window sets only the type and amount: the operation is named by its type.
        paymentOperation.StringRepresentation = paymentType.Label.Value
        paymentOperation.AmountDifferenceInMainCurrency = CDec(GGlobal.MyGData.MainCurrency.CalculPaymentDifference(CDbl(remainingAmountInMainCurrency) - amountInMainCurrency))
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
