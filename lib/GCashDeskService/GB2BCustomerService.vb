Option Explicit On
Option Strict On

''' <summary>
''' The contract customers (B2B customers) of the cash desk's sale: GData's contract customers of
''' the company, the CRM's companies; the id is FormatId(company, code), as the CRM's customers
''' name their company. A line's customer who belongs to a company narrows them to that company,
''' which the sales screen then makes the sale's contract customer.
''' </summary>
Public Class GB2BCustomerService
    Inherits B2BCustomerService

    Private Shared _myInstance As GB2BCustomerService
    Public Shared ReadOnly Property MyInstance() As GB2BCustomerService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GB2BCustomerService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Private Shared Function ToView(customer As GData.GContractCustomer) As B2BCustomerView
        Return New B2BCustomerView(GBasic.GGBasic.FormatId(customer.CompanyCode, customer.Code), customer.Name.Value.Trim())
    End Function

    Private Shared Function Find(b2bCustomerId As String) As GData.GContractCustomer
        Dim customer As New GData.GContractCustomer()
        If String.IsNullOrEmpty(b2bCustomerId) OrElse Not GGlobal.MyGData.FindContractCustomer(GBasic.GGBasic.GetCompanyCodeFromId(b2bCustomerId), GBasic.GGBasic.GetCodeFromId(b2bCustomerId), customer) Then
            Return Nothing
        End If
        Return customer
    End Function

    ''' <summary>
    ''' The company's contract customers; only the company of the line's customer when that
    ''' customer belongs to one.
    ''' </summary>
    Public Overrides Function GetB2BCustomers(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As B2BCustomerView()
        Dim member As String = Nothing
        If productOperation IsNot Nothing AndAlso Not String.IsNullOrEmpty(productOperation.B2CCustomerId) Then
            Dim b2cCustomer As B2CCustomerView = B2CCustomerServiceManager.MyInstance.GetB2CCustomer(login, productOperation.B2CCustomerId)
            If b2cCustomer IsNot Nothing Then member = b2cCustomer.B2BCustomerId
        End If
        Dim customers As New List(Of GData.GContractCustomer)
        Dim result As New List(Of B2BCustomerView)
        If GGlobal.MyGData.FindAllContractCustomer(New GBasic.GBString(login.CompanyId), customers) Then
            For Each customer As GData.GContractCustomer In customers
                Dim view As B2BCustomerView = ToView(customer)
                If String.IsNullOrEmpty(member) OrElse view.Id = member Then result.Add(view)
            Next
        End If
        Return result.ToArray()
    End Function

    Public Overrides Function GetB2BCustomer(login As LoginView, b2bCustomerId As String) As B2BCustomerView
        Dim customer As GData.GContractCustomer = Find(b2bCustomerId)
        If customer Is Nothing Then
            Return Nothing
        End If
        Return ToView(customer)
    End Function

    ''' <summary>
    ''' A contract customer can be the sale's while GData holds it.
    ''' </summary>
    Public Overrides Function ValidateB2BCustomer(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, b2bCustomer As B2BCustomerView) As Torvozo.Services.ValidationView
        If b2bCustomer IsNot Nothing AndAlso Find(b2bCustomer.Id) Is Nothing Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Return New Torvozo.Services.ValidationView(True)
    End Function

    ''' <summary>
    ''' The sale's contract customer (none for Nothing), which its lines and payments carry into
    ''' the shift when it is closed.
    ''' </summary>
    Public Overrides Function SetTransactionB2BCustomer(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView, b2bCustomer As B2BCustomerView) As Torvozo.Services.ValidationView
        transaction.B2BCustomerId = If(b2bCustomer Is Nothing, Nothing, b2bCustomer.Id)
        Return New Torvozo.Services.ValidationView(True)
    End Function

End Class
