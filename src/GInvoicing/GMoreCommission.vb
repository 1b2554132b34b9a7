' Holds one extra-commission record as a set of wrapper-typed properties and hands it to
' GGlobal.MInvoice for storage. The constructor first creates every wrapper object and then calls
' Class_Initialize_Renamed to give them starting values, so those two steps must stay in that
' order. AddNew stamps the record with a fresh InternalRef, checks it through ValidateAddNew and
' Mandatory, and only then asks MInvoice to insert it. UpdateAdjustment passes straight through to
' MInvoice without validation. The ProgId attribute registers the class for COM under that name.
Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration

<System.Runtime.InteropServices.ProgId("GMoreCommission_NET.GMoreCommission")> Public Class GMoreCommission
    '--------------------------------------------------------------
    Private Enum Error_Renamed
        ''' <summary>
        ''' Error code raised by Mandatory when InternalRef is zero.
        ''' </summary>
        EMandatoryInternalref  'parameters mandatory
    End Enum
    '-----------------------------------------------------------------------
    Private mvarCompanyCode As GBasic.GBString
    ''' <summary>
    ''' Unlike the other fields, this is a plain Double rather than a wrapper; zero is the value
    ''' Mandatory rejects.
    ''' </summary>
    Private mvarInternalRef As Double
    Private mvarContractCustomerCode As GBasic.GBString
    Private mvarInformationDate As GBasic.GBDate
    Private mvarReference As GBasic.GBString
    Private mvarLabel As GBasic.GBString
    Private mvarTaxRate As GBasic.GBDouble
    Private mvarAmount As GBasic.GBDouble
    Private mvarSaleAmount As GBasic.GBDouble
    Private mvarMonthAmount As GBasic.GBDouble
    Private mvarDiscountByPeriod As GBasic.GBDouble
    Private mvarAdjustment As GBasic.GBBoolean
    '-----------------------------------------------------------------------
    Public Property CompanyCode() As GBasic.GBString
        Get
            ' Getters return the wrapper object itself, so a caller that changes its Value changes
            ' this record, while setters replace the whole object.
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    ''' <summary>
    ''' AddNew overwrites whatever is set through this property with a freshly generated reference.
    ''' </summary>
    Public Property InternalRef() As Double
        Get
            InternalRef = mvarInternalRef
        End Get
        Set(ByVal Value As Double)
            mvarInternalRef = Value
        End Set
    End Property
    Public Property ContractCustomerCode() As GBasic.GBString
        Get
            ContractCustomerCode = mvarContractCustomerCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarContractCustomerCode = Value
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
    Public Property SaleAmount() As GBasic.GBDouble
        Get
            SaleAmount = mvarSaleAmount
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarSaleAmount = Value
        End Set
    End Property
    Public Property MonthAmount() As GBasic.GBDouble
        Get
            MonthAmount = mvarMonthAmount
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarMonthAmount = Value
        End Set
    End Property
    Public Property DiscountByPeriod() As GBasic.GBDouble
        Get
            DiscountByPeriod = mvarDiscountByPeriod
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDiscountByPeriod = Value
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
    '---------------------------------------------------------------------------
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean = True

        ' The new reference is taken before validation, so Mandatory checks the generated value; a
        ' generator result of 0 makes AddNew fail.
        mvarInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef
        Valid = ValidateAddNew()
        ' Storage and transaction handling belong to MInvoice, which receives this whole object
        ' and the caller's GCommit flag.
        If Valid Then Valid = GGlobal.MInvoice.AddNewMoreCommission(Me, GCommit)
        AddNew = Valid
    End Function
    '---------------------------------------------------------------------------
    Public Function UpdateAdjustment(ByRef Adj As GBasic.GBBoolean, ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean = True
        ' Adj is not written into mvarAdjustment here; it goes to MInvoice together with the
        ' record, and no validation runs first.
        UpdateAdjustment = GGlobal.MInvoice.UpdateAdjustmentMoreCommission(Me, Adj, GCommit)
    End Function
    '-----------------------------------------------------------------------------
    Private Function Mandatory() As Boolean
        Dim Valid As Boolean = True
        ' Zero is the only value rejected, and the failure is recorded on the shared GII error
        ' object.
        If mvarInternalRef = 0 Then
            GGlobal.GII.Error_Renamed.Init(GGlobal.MMessage, 10, Error_Renamed.EMandatoryInternalref, EErrorLevel.ELError, "GMoreCommission", "Mandatory")
            Valid = False
        End If
        Mandatory = Valid
    End Function
    '-----------------------------------------------------------------------------
    Private Function ValidateDelete() As Boolean
        Dim Valid As Boolean = True
        ' No rule applies to deletion, so this always reports success.
        ValidateDelete = Valid
    End Function
    '----------------------------------------------------------------------------
    Private Function ValidateUpdate() As Boolean
        Dim Valid As Boolean = True
        Valid = Mandatory()
        ValidateUpdate = Valid
    End Function
    '-----------------------------------------------------------------------------
    Private Function ValidateAddNew() As Boolean
        Dim Valid As Boolean = True
        Valid = Mandatory()
        ValidateAddNew = Valid
    End Function
    '-----------------------------------------------------------------------------
    Private Sub Class_Initialize_Renamed()
        ' Strings start empty and amounts start at 0, while InformationDate and TaxRate start
        ' null, so an unset date or rate stays distinguishable from a real 0.
        mvarCompanyCode.Value = ""
        mvarContractCustomerCode.Value = ""
        mvarInformationDate.SetDateNull()
        mvarReference.Value = ""
        mvarLabel.Value = ""
        mvarTaxRate.SetNull()
        mvarAmount.Value = 0
        mvarSaleAmount.Value = 0
        mvarMonthAmount.Value = 0
        mvarDiscountByPeriod.Value = 0
        mvarAdjustment.Value = False
    End Sub
    '-----------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
        mvarCompanyCode = New GBasic.GBString
        mvarContractCustomerCode = New GBasic.GBString
        mvarInformationDate = New GBasic.GBDate
        mvarReference = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarTaxRate = New GBasic.GBDouble
        mvarAmount = New GBasic.GBDouble
        mvarSaleAmount = New GBasic.GBDouble
        mvarMonthAmount = New GBasic.GBDouble
        mvarDiscountByPeriod = New GBasic.GBDouble
        mvarAdjustment = New GBasic.GBBoolean

        ' Must come after the New calls above, because it sets Value on those objects.
        Class_Initialize_Renamed()
    End Sub
    '-----------------------------------------------------------------------------
    Private Sub Class_Terminate_Renamed()
        ' Drops this instance's references to all its wrapper objects.
        mvarCompanyCode = Nothing
        mvarContractCustomerCode = Nothing
        mvarInformationDate = Nothing
        mvarReference = Nothing
        mvarLabel = Nothing
        mvarTaxRate = Nothing
        mvarAmount = Nothing
        mvarSaleAmount = Nothing
        mvarMonthAmount = Nothing
        mvarDiscountByPeriod = Nothing
        mvarAdjustment = Nothing
    End Sub
End Class
