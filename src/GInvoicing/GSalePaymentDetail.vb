' Holds one sale payment line for an invoice and inserts it through
' GGlobal.MInvoice.AddNewSalePaymentDetail. AddNew runs ValidateAddNew first, which calls
' Mandatory to require a company code and an invoice code. On failure, Mandatory records an error
' through GGlobal.GII.Error_Renamed.Init and the insert is skipped. The constructor starts with
' empty strings, zero values and null dates.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("GSalePaymentDetail_NET.GSalePaymentDetail")> _
Public Class GSalePaymentDetail

    'local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarInvoice_Code As New GBasic.GBString 'local copy
    ''' <summary>
    ''' A plain Integer rather than a wrapper, so it starts at 0 and is not cleared on terminate.
    ''' </summary>
    Private mvarNum As Integer 'local copy
    Private mvarAccountingDate As New GBasic.GBDate 'local copy
    Private mvarOperationDate As New GBasic.GBDate 'local copy
    Private mvarPaymentTypeCode As New GBasic.GBString 'local copy
    Private mvarAmount As New GBasic.GBDouble 'local copy
    Private mvarVoucher As New GBasic.GBString 'local copy
    Private mvarLabel As New GBasic.GBString 'local copy

    ''' <summary>
    ''' Members are 0 and 1 and are passed as the message number to the error Init call, alongside
    ''' the EGIDGInvoiceDetail domain.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryInvoiceCode
    End Enum

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarCompanyCode = vData
        End Set
    End Property

    Public Property Invoice_Code() As GBasic.GBString
        Get
            Invoice_Code = mvarInvoice_Code
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarInvoice_Code = vData
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarLabel = vData
        End Set
    End Property

    Public Property PaymentTypeCode() As GBasic.GBString
        Get
            PaymentTypeCode = mvarPaymentTypeCode
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarPaymentTypeCode = vData
        End Set
    End Property

    Public Property Voucher() As GBasic.GBString
        Get
            Voucher = mvarVoucher
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarVoucher = vData
        End Set
    End Property

    Public Property AccountingDate() As GBasic.GBDate
        Get
            AccountingDate = mvarAccountingDate
        End Get
        Set(ByVal vData As GBasic.GBDate)
            mvarAccountingDate = vData
        End Set
    End Property

    Public Property OperationDate() As GBasic.GBDate
        Get
            OperationDate = mvarOperationDate
        End Get
        Set(ByVal vData As GBasic.GBDate)
            mvarOperationDate = vData
        End Set
    End Property

    Public Property Amount() As GBasic.GBDouble
        Get
            Amount = mvarAmount
        End Get
        Set(ByVal vData As GBasic.GBDouble)
            mvarAmount = vData
        End Set
    End Property

    Public Property Num() As Integer
        Get
            Num = mvarNum
        End Get
        Set(ByVal vData As Integer)
            mvarNum = vData
        End Set
    End Property

    ''' <summary>
    ''' If validation fails, nothing is written and False is returned, with the error already
    ''' recorded by Mandatory.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        '**************************************************
        'Insert a sale payment detail in the database
        '**************************************************
        Dim Result As Boolean
        Result = True
        Result = ValidateAddNew()
        If Result Then Result = GGlobal.MInvoice.AddNewSalePaymentDetail(Me, GCommit)
        AddNew = Result
    End Function

    ''' <summary>
    ''' Checks company code first and invoice code only if that passed, so at most one error is
    ''' recorded. Example: with both codes empty, only EMandatoryCompanyCode is reported.
    ''' </summary>
    Private Function Mandatory() As Boolean
        '*****************************************************************
        'Check if there is company code , and invoice code
        '*****************************************************************
        Dim Result As Boolean
        Result = True
        If mvarCompanyCode.Value = "" Then
            ' The error is reported under the EGIDGInvoiceDetail domain with "GInvoiceDetail" and
            ' "Mandatory" as the class and method names.
            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGInvoiceDetail, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GInvoiceDetail", "Mandatory", "", "", 0, "")
            Result = False
        End If
        If Result And mvarInvoice_Code.Value = "" Then
            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGInvoiceDetail, Error_Renamed.EMandatoryInvoiceCode, GBasic.GDeclaration.EErrorLevel.ELError, "GInvoiceDetail", "Mandatory", "", "", 0, "")
            Result = False
        End If
        Mandatory = Result
    End Function

    ''' <summary>
    ''' Has no checks, so it returns True for any state.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        '*****************************************************************
        'Validate the sale payment detail
        '*****************************************************************
        Dim Result As Boolean
        Result = True
        ValidateDelete = Result
    End Function

    ''' <summary>
    ''' Applies the same Mandatory check as ValidateAddNew.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        '*****************************************************************
        'Validate the sale payment detail
        '*****************************************************************
        Dim Result As Boolean
        Result = True
        Result = Mandatory()
        ValidateUpdate = Result
    End Function

    Private Function ValidateAddNew() As Boolean
        '*****************************************************************
        'Validate the sale payment detail
        '*****************************************************************
        Dim Result As Boolean
        Result = True
        Result = Mandatory()
        ValidateAddNew = Result
    End Function

    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarInvoice_Code.Value = ""
        mvarNum = 0
        ' Dates start null here, unlike GPayment, which sets its payment date to the current time.
        mvarAccountingDate.SetDateNull()
        mvarOperationDate.SetDateNull()
        mvarPaymentTypeCode.Value = ""
        mvarAmount.Value = 0
        mvarVoucher.Value = ""
        mvarLabel.Value = ""
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarInvoice_Code = Nothing
        mvarAccountingDate = Nothing
        mvarOperationDate = Nothing
        mvarPaymentTypeCode = Nothing
        mvarAmount = Nothing
        mvarVoucher = Nothing
        mvarLabel = Nothing
    End Sub
End Class
