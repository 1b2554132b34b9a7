' Represents one detail line attached to an invoice: its type, number, date, reference, label,
' quantity, unit price, tax rate, amount, voucher and an adjustment flag. Values sit in GBasic
' wrapper objects that are created in the constructor and defaulted by Class_Initialize_Renamed.
' AddNew first checks that the company code and invoice code are filled in, recording an error on
' GGlobal.GII when one is missing. Only then does it hand the object to GGlobal.MInvoice for
' insertion. UpdateAdjustment skips that check, so MInvoice must be set for both calls, and GII
' must be set whenever validation can fail.
Imports GBasic.GDeclaration

''' <summary>
''' The ProgId gives the class a fixed name under which COM clients can create it.
''' </summary>
<System.Runtime.InteropServices.ProgId("GInformationDetail_NET.GInformationDetail")> Public Class GInformationDetail
	'local variable(s) to hold property value(s)
	Private mvarCompanyCode As GBasic.GBString 'local copy
	Private mvarInvoice_Code As GBasic.GBString 'local copy
	Private mvarIDType As EInformationDetailType 'local copy
	Private mvarNum As Integer 'local copy
	Private mvarInformationDate As GBasic.GBDate 'local copy
	Private mvarReference As GBasic.GBString 'local copy
	Private mvarLabel As GBasic.GBString 'local copy
	Private mvarQuantity As GBasic.GBDouble 'local copy
	Private mvarUnitPrice As GBasic.GBDouble 'local copy
	''' <summary>
	''' Defaults to its null state rather than zero, so an unset rate can be told apart from a rate
	''' of zero.
	''' </summary>
	Private mvarTaxRate As GBasic.GBDouble 'local copy
	Private mvarAmount As GBasic.GBDouble 'local copy
	Private mvarVoucher As GBasic.GBString 'local copy
    Private mvarAdjustment As GBasic.GBBoolean 'local copy
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    Public Property Invoice_Code() As GBasic.GBString
        Get
            Invoice_Code = mvarInvoice_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInvoice_Code = Value
        End Set
    End Property
    Public Property IDType() As EInformationDetailType
        Get
            IDType = mvarIDType
        End Get
        Set(ByVal Value As EInformationDetailType)
            mvarIDType = Value
        End Set
    End Property
    Public Property Num() As Integer
        Get
            Num = mvarNum
        End Get
        Set(ByVal Value As Integer)
            mvarNum = Value
        End Set
    End Property
    Public Property InformationDate() As GBasic.GBDate
        Get
            InformationDate = mvarInformationDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInformationDate = Value
        End Set
    End Property
    Public Property Reference() As GBasic.GBString
        Get
            Reference = mvarReference
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReference = Value
        End Set
    End Property
    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property
    Public Property Quantity() As GBasic.GBDouble
        Get
            Quantity = mvarQuantity
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarQuantity = Value
        End Set
    End Property
    Public Property UnitPrice() As GBasic.GBDouble
        Get
            UnitPrice = mvarUnitPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarUnitPrice = Value
        End Set
    End Property
    Public Property TaxRate() As GBasic.GBDouble
        Get
            TaxRate = mvarTaxRate
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarTaxRate = Value
        End Set
    End Property
    Public Property Amount() As GBasic.GBDouble
        Get
            Amount = mvarAmount
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarAmount = Value
        End Set
    End Property
    Public Property Voucher() As GBasic.GBString
        Get
            Voucher = mvarVoucher
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarVoucher = Value
        End Set
    End Property
    Public Property Adjustment() As GBasic.GBBoolean
        Get
            Adjustment = mvarAdjustment
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarAdjustment = Value
        End Set
    End Property
    ''' <summary>
    ''' Validation runs before the insert. If it fails, MInvoice.AddNewInformationDetail is never
    ''' called, and False is returned with the error already recorded by Mandatory.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = ValidateAddNew()
        End If

        If OK Then
            OK = GGlobal.MInvoice.AddNewInformationDetail(Me, GCommit)
        End If

        AddNew = OK
    End Function
    Public Function UpdateAdjustment(ByRef Adj As GBasic.GBBoolean, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        ' The True set just above is overwritten by this call, so the return value comes entirely
        ' from MInvoice, with no field validation beforehand.
        OK = GGlobal.MInvoice.UpdateAdjustmentInformationDetail(Me, Adj, GCommit)

        UpdateAdjustment = OK
    End Function
    ''' <summary>
    ''' Stops at the first missing field. With both codes empty, only EMandatoryCompanyCode is
    ''' recorded, because the second test also requires OK to still be True. Each failure
    ''' initializes the shared error object with this class's domain, the error number and the
    ''' ELError level.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim OK As Boolean
        OK = True

        If mvarCompanyCode.Value = "" Then
            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGInformationDetail, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GInformationDetail", "Mandatory", "", "", 0, "")
            OK = False
        End If

        If OK And mvarInvoice_Code.Value = "" Then
            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, GDeclaration.EGIDomain.EGIDGInformationDetail, Error_Renamed.EMandatoryInvoiceCode, EErrorLevel.ELError, "GInformationDetail", "Mandatory", "", "", 0, "")
            OK = False
        End If

        Mandatory = OK
    End Function
    Private Function ValidateDelete() As Boolean
        Dim OK As Boolean
        OK = True

        ValidateDelete = OK
    End Function
    Private Function ValidateUpdate() As Boolean
        Dim OK As Boolean
        OK = True
        OK = Mandatory()

        ValidateUpdate = OK
    End Function
    Private Function ValidateAddNew() As Boolean
        Dim OK As Boolean
        OK = True
        ' The initial True is replaced by Mandatory's result, so an add requires both codes.
        OK = Mandatory()

        ValidateAddNew = OK
    End Function
    ''' <summary>
    ''' The date and tax rate are set to their null states, while quantity, unit price and amount
    ''' start at zero.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarInvoice_Code.Value = ""
        mvarIDType = EInformationDetailType.EIFDTMonthCom
        mvarNum = 0
        mvarInformationDate.SetDateNull()
        mvarReference.Value = ""
        mvarLabel.Value = ""
        mvarQuantity.Value = 0
        mvarUnitPrice.Value = 0
        mvarTaxRate.SetNull()
        mvarAmount.Value = 0
        mvarVoucher.Value = ""
        mvarAdjustment.Value = False
    End Sub
    ''' <summary>
    ''' Every wrapper must exist before Class_Initialize_Renamed writes through it, so the order of
    ''' these two steps matters.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarCompanyCode = New GBasic.GBString
        mvarInvoice_Code = New GBasic.GBString
        mvarInformationDate = New GBasic.GBDate
        mvarReference = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarQuantity = New GBasic.GBDouble
        mvarUnitPrice = New GBasic.GBDouble
        mvarTaxRate = New GBasic.GBDouble
        mvarAmount = New GBasic.GBDouble
        mvarVoucher = New GBasic.GBString
        mvarAdjustment = New GBasic.GBBoolean
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarInvoice_Code = Nothing
        mvarInformationDate = Nothing
        mvarReference = Nothing
        mvarLabel = Nothing
        mvarUnitPrice = Nothing
        mvarTaxRate = Nothing
        mvarAmount = Nothing
        mvarVoucher = Nothing
        mvarQuantity = Nothing
        mvarAdjustment = Nothing
    End Sub
    ''' <summary>
    ''' The members take the default numbers 0 and 1, and Mandatory passes these numbers as error
    ''' codes, so reordering the members changes the reported codes.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryInvoiceCode
    End Enum
End Class
