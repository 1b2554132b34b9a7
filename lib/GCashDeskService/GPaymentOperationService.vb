Option Explicit On
Option Strict On

''' <summary>
''' Payment types of the login's company (GData PaymentType), in their display order.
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
            GBasic.GGBasic.FormatId(paymentType.DefaultCurrency_CompanyCode, paymentType.DefaultCurrency), paymentType.UseCashDrawer.Value)
    End Function

    Public Overrides Function GetPaymentType(login As LoginView, paymentTypeId As String) As PaymentTypeView
        Dim paymentType As New GData.GPaymentType()
        If Not GGlobal.MyGData.FindPaymentType(GBasic.GGBasic.GetCompanyCodeFromId(paymentTypeId), GBasic.GGBasic.GetCodeFromId(paymentTypeId), paymentType) Then
            Return Nothing
        End If
        Return GetPaymentTypeView(paymentType)
    End Function

    ''' <summary>
    ''' Cash is the payment type that GData's configuration names for it.
    ''' </summary>
    Public Overrides Function GetPaymentTypeForCash(login As LoginView, shift As ShiftView, transaction As TransactionView, additionnalReferenceId As String) As PaymentTypeView
        Return GetPaymentType(login, GBasic.GGBasic.FormatId(GGlobal.MyGData.GDConfig.CashPayment_CompanyCode, GGlobal.MyGData.GDConfig.CashPayment_Code))
    End Function
End Class
