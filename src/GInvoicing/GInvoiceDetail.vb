' Holds one invoice line as wrapper-typed fields, each behind a plain get/set property with no
' checks: company, invoice code, line number, dates, quantity, unit price, tax rate, amount and
' price group. Saving goes through MInvoice. AddNew first runs ValidateAddNew, which applies the
' Mandatory checks, and passes the instance to MInvoice.AddNewInvoiceDetail only when they
' succeed. UpdateInvoiceAdjust passes the instance on with no validation. The constructor resets
' the fields to empty strings, zeros and null dates, so a new line fails validation until
' CompanyCode and Invoice_Code are set.
Imports GBasic.GDeclaration
Imports GBasic


Public Class GInvoiceDetail

    Public Property PriceGroup_CompanyCode() As GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal vdata As GBString)
            mvarPriceGroup_CompanyCode = vdata
        End Set
    End Property

    Public Property PriceGroup_Code() As GBString
        Get
            PriceGroup_Code = mvarPriceGroup_Code
        End Get
        Set(ByVal vdata As GBString)
            mvarPriceGroup_Code = vdata
        End Set
    End Property

    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal vdata As GBString)
            mvarCompanyCode = vdata
        End Set
    End Property

    Public Property Invoice_Code() As GBString
        Get
            Invoice_Code = mvarInvoice_Code
        End Get
        Set(ByVal vdata As GBString)
            mvarInvoice_Code = vdata
        End Set
    End Property

    Public Property Reference() As GBString
        Get
            Reference = mvarReference
        End Get
        Set(ByVal vdata As GBString)
            mvarReference = vdata
        End Set
    End Property

    Public Property Label() As GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal vdata As GBString)
            mvarLabel = vdata
        End Set
    End Property

    Public Property Voucher() As GBString
        Get
            Voucher = mvarVoucher
        End Get
        Set(ByVal vdata As GBString)
            mvarVoucher = vdata
        End Set
    End Property

    Public Property AccountingDate() As GBDate
        Get
            AccountingDate = mvarAccountingDate
        End Get
        Set(ByVal vdata As GBDate)
            mvarAccountingDate = vdata
        End Set
    End Property

    Public Property OperationDate() As GBDate
        Get
            OperationDate = mvarOperationDate
        End Get
        Set(ByVal vdata As GBDate)
            mvarOperationDate = vdata
        End Set
    End Property

    Public Property TaxRate() As GBDouble
        Get
            TaxRate = mvarTaxRate
        End Get
        Set(ByVal vdata As GBDouble)
            mvarTaxRate = vdata
        End Set
    End Property

    Public Property Amount() As GBDouble
        Get
            Amount = mvarAmount
        End Get
        Set(ByVal vdata As GBDouble)
            mvarAmount = vdata
        End Set
    End Property

    Public Property UnitPrice() As GBDouble
        Get
            UnitPrice = mvarUnitPrice
        End Get
        Set(ByVal vdata As GBDouble)
            mvarUnitPrice = vdata
        End Set
    End Property

    Public Property Num() As Integer
        Get
            Num = mvarNum
        End Get
        Set(ByVal vdata As Integer)
            mvarNum = vdata
        End Set
    End Property

    Public Property IDType() As EInvoiceDetailType
        Get
            IDType = mvarIDType
        End Get
        Set(ByVal vdata As EInvoiceDetailType)
            mvarIDType = vdata
        End Set
    End Property

    Public Property Quantity() As GBDouble
        Get
            Quantity = mvarQuantity
        End Get
        Set(ByVal vdata As GBDouble)
            mvarQuantity = vdata
        End Set
    End Property

    ''' <summary>
    ''' Passes this line and the Adj flag straight to MInvoice without the Mandatory checks that
    ''' AddNew runs, and forwards GCommit unchanged.
    ''' </summary>
    Public Function UpdateInvoiceAdjust(ByVal Adj As GBBoolean, ByVal GCommit As Boolean) As Boolean
        UpdateInvoiceAdjust = MInvoice.UpdateInvoiceAdjust(Me, Adj, GCommit)
    End Function

    ''' <summary>
    ''' Returns False without calling MInvoice when a mandatory key is blank. Mandatory records the
    ''' error instead of raising it, and GCommit reaches MInvoice.AddNewInvoiceDetail only when
    ''' validation passes.
    ''' </summary>
    Public Overloads Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = True

        AddNew = ValidateAddNew()

        If AddNew Then
            AddNew = MInvoice.AddNewInvoiceDetail(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Checks the two keys in order and stops at the first blank one, so each call records at most
    ''' one error. With both CompanyCode and Invoice_Code empty, only EMandatoryCompanyCode is
    ''' reported and the result is False. Errors are logged at info level through
    ''' GII.Error_Renamed.Init rather than thrown.
    ''' </summary>
    Private Function Mandatory() As Boolean


        Mandatory = True
        ' Compares only with the empty string, so a value made of spaces passes.
        If mvarCompanyCode.Value = "" Then
            GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGInvoiceDetail, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.EInfo, "GInvoiceDetail", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        ' The Mandatory guard skips this check once CompanyCode has already failed.
        If Mandatory And mvarInvoice_Code.Value = "" Then
            GII.Error_Renamed.Init(MMessage, GDeclaration.EGIDomain.EGIDGInvoiceDetail, Error_Renamed.EMandatoryInvoiceCode, EErrorLevel.EInfo, "GInvoiceDetail", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True

     End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = True


        ValidateUpdate = Mandatory()
    End Function

    ''' <summary>
    ''' AddNew's only validation; it adds nothing to Mandatory, so the two keys are all that is
    ''' checked before insert.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = True

        ValidateAddNew = Mandatory()

    End Function

    ''' <summary>
    ''' Called from New. Sets text fields to empty, numeric fields and Num to 0, and both dates to
    ''' null, which is a state Mandatory rejects. IDType and the two PriceGroup fields keep their
    ''' declared defaults.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarInvoice_Code.Value = ""
        mvarNum = 0
        mvarAccountingDate.SetDateNull()
        mvarOperationDate.SetDateNull()
        mvarReference.Value = ""
        mvarLabel.Value = ""
        mvarQuantity.Value = 0
        mvarUnitPrice.Value = 0
        mvarTaxRate.Value = 0
        mvarAmount.Value = 0
        mvarVoucher.Value = ""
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
        mvarReference = Nothing
        mvarLabel = Nothing
        mvarUnitPrice = Nothing
        mvarTaxRate = Nothing
        mvarAmount = Nothing
        mvarVoucher = Nothing
        mvarQuantity = Nothing
    End Sub
    ''' <summary>
    ''' Codes passed to Error_Renamed.Init to tell which mandatory key was blank.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryInvoiceCode = 1
    End Enum

    ''' <summary>
    ''' Each backing field is created by New at declaration, so a property returns an object even if
    ''' it was never set; Class_Initialize_Renamed only fills in its Value.
    ''' </summary>
    Private mvarCompanyCode As New GBString 'local copy
    Private mvarInvoice_Code As New GBString 'local copy
    Private mvarNum As Integer 'local copy
    Private mvarIDType As EInvoiceDetailType
    Private mvarAccountingDate As New GBDate 'local copy
    Private mvarOperationDate As New GBDate
    Private mvarReference As New GBString
    Private mvarLabel As New GBString
    Private mvarQuantity As New GBDouble
    Private mvarUnitPrice As New GBDouble
    Private mvarTaxRate As New GBDouble
    Private mvarAmount As New GBDouble
    Private mvarVoucher As New GBString
    ''' <summary>
    ''' The PriceGroup fields are neither reset nor validated here, so they reach MInvoice exactly
    ''' as the caller set them.
    ''' </summary>
    Private mvarPriceGroup_CompanyCode As New GBString
    Private mvarPriceGroup_Code As New GBString

End Class
