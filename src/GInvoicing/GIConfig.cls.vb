' Holds one company's invoicing settings in memory and hands every stored operation to the shared
' GGlobal.MInvoice object. Most settings sit in GBasic wrapper objects that are read and written
' through their Value member. The presentation, rollup and null-invoice settings are raw numbers
' exposed through enum-typed properties. The constructor must create every wrapper before
' Class_Initialize_Renamed assigns defaults, because that routine writes through the wrappers.
' Each public function forwards to a matching MInvoice method and returns its Boolean result, and
' the add, update and delete functions pass the GCommit flag along, so GGlobal.MInvoice must be
' assigned before any of them is called.
Imports GBasic.GDeclaration

Public Class GIConfig
	'local variable(s) to hold property value(s)
	Private mvarCompanyCode As GBasic.GBString 'local copy
	Private mvarIInvoiceModel As GBasic.GBString 'local copy
	''' <summary>
	''' The presentation and rollup settings are kept as plain Short numbers, and the enum-typed
	''' properties below convert to and from them implicitly.
	''' </summary>
	Private mvarICompanyPresentation As Short 'local copy
	Private mvarIContractCustomerPresentation As Short 'local copy
	Private mvarIDetailPresentation As Short 'local copy
	Private mvarITotalsPresentation As Short 'local copy
	Private mvarITotalsCarryOver As GBasic.GBBoolean 'local copy
	Private mvarIRollup As Short 'local copy
	Private mvarIMoreInfo As GBasic.GBBoolean 'local copy
	Private mvarIInvoiceCode As GBasic.GBString 'local copy
	Private mvarIComment As GBasic.GBString 'local copy
	Private mvarIPaymentCode As GBasic.GBString 'local copy
	Private mvarICreditCode As GBasic.GBString 'local copy
	Private mvarIAccount_CompanyCode As GBasic.GBString 'local copy
	Private mvarIAccount_Code As GBasic.GBString 'local copy
	''' <summary>
	''' Kept as a Byte, so NullInvoice can only hold enum values from 0 to 255, and assigning a
	''' value outside that range raises an overflow.
	''' </summary>
	Private mvarNullInvoice As Byte 'local copy
	Private mvarTaxCashing As GBasic.GBBoolean 'local copy
    Private mvarDuplicate As GBasic.GBString 'local copy
    Private mvarShowNegativeAmount As GBasic.GBBoolean 'local copy
    ''' <summary>
    ''' Class_Initialize_Renamed does not set this field, so it starts at the Short default of zero.
    ''' </summary>
    Private mvarBottomMargin As Short 'local copy
    ''' <summary>
    ''' MailFrom, MailBody and DunningPrinter get wrapper objects in New, but
    ''' Class_Initialize_Renamed gives them no value.
    ''' </summary>
    Private mvarMailFrom As GBasic.GBString 'local copy
    Private mvarMailBody As GBasic.GBString 'local copy
    ''' <summary>
    ''' Holds whichever array reference the Logo setter last received, and starts as Nothing, which
    ''' callers reading Logo must allow for.
    ''' </summary>
    Private mvarLogo As Byte() ' real copy
    Private mvarDunningPrinter As GBasic.GBString 'local copy

    Public Property DunningPrinter() As GBasic.GBString
        Get
            DunningPrinter = mvarDunningPrinter
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDunningPrinter = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter and setter share the array reference with the caller, so writing into the
    ''' returned array changes this configuration's logo bytes directly.
    ''' </summary>
    Public Property Logo() As Byte()
        Get
            Logo = mvarLogo
        End Get
        Set(ByVal Value As Byte())
            mvarLogo = Value
        End Set
    End Property
    Public Property MailBody() As GBasic.GBString
        Get
            MailBody = mvarMailBody
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMailBody = Value
        End Set
    End Property
    Public Property MailFrom() As GBasic.GBString
        Get
            MailFrom = mvarMailFrom
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMailFrom = Value
        End Set
    End Property
    Public Property BottomMargin() As Short
        Get
            BottomMargin = mvarBottomMargin
        End Get
        Set(ByVal Value As Short)
            mvarBottomMargin = Value
        End Set
    End Property
    Public Property ShowNegativeAmount() As GBasic.GBBoolean
        Get
            ShowNegativeAmount = mvarShowNegativeAmount
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarShowNegativeAmount = Value
        End Set
    End Property
    Public Property Duplicate() As GBasic.GBString
        Get
            Duplicate = mvarDuplicate
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDuplicate = Value
        End Set
    End Property
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    Public Property IComment() As GBasic.GBString
        Get
            IComment = mvarIComment
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarIComment = Value
        End Set
    End Property
    Public Property IInvoiceModel() As GBasic.GBString
        Get
            IInvoiceModel = mvarIInvoiceModel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarIInvoiceModel = Value
        End Set
    End Property
    Public Property IInvoiceCode() As GBasic.GBString
        Get
            IInvoiceCode = mvarIInvoiceCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarIInvoiceCode = Value
        End Set
    End Property
    Public Property IPaymentCode() As GBasic.GBString
        Get
            IPaymentCode = mvarIPaymentCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarIPaymentCode = Value
        End Set
    End Property
    Public Property ICreditCode() As GBasic.GBString
        Get
            ICreditCode = mvarICreditCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarICreditCode = Value
        End Set
    End Property
    Public Property IAccount_CompanyCode() As GBasic.GBString
        Get
            IAccount_CompanyCode = mvarIAccount_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarIAccount_CompanyCode = Value
        End Set
    End Property
    Public Property IAccount_Code() As GBasic.GBString
        Get
            IAccount_Code = mvarIAccount_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarIAccount_Code = Value
        End Set
    End Property
    Public Property ICompanyPresentation() As Short
        Get
            ICompanyPresentation = mvarICompanyPresentation
        End Get
        Set(ByVal Value As Short)
            mvarICompanyPresentation = Value
        End Set
    End Property
    Public Property IContractCustomerPresentation() As Short
        Get
            IContractCustomerPresentation = mvarIContractCustomerPresentation
        End Get
        Set(ByVal Value As Short)
            mvarIContractCustomerPresentation = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by the Short field mvarIDetailPresentation, and the getter converts the stored number
    ''' to the enum without checking that it names a defined member, so the default 254 comes back
    ''' as that raw number.
    ''' </summary>
    Public Property IDetailPresentation() As EIDetailPresentation
        Get
            IDetailPresentation = mvarIDetailPresentation
        End Get
        Set(ByVal Value As EIDetailPresentation)
            mvarIDetailPresentation = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a Short field in the same way as IDetailPresentation, with a default of zero.
    ''' </summary>
    Public Property ITotalsPresentation() As EITotalsPresentation
        Get
            ITotalsPresentation = mvarITotalsPresentation
        End Get
        Set(ByVal Value As EITotalsPresentation)
            mvarITotalsPresentation = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a Short field in the same way, with a default of zero.
    ''' </summary>
    Public Property IRollup() As EIRollup
        Get
            IRollup = mvarIRollup
        End Get
        Set(ByVal Value As EIRollup)
            mvarIRollup = Value
        End Set
    End Property
    Public Property ITotalsCarryOver() As GBasic.GBBoolean
        Get
            ITotalsCarryOver = mvarITotalsCarryOver
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarITotalsCarryOver = Value
        End Set
    End Property
    Public Property IMoreInfo() As GBasic.GBBoolean
        Get
            IMoreInfo = mvarIMoreInfo
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarIMoreInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' Widens the Byte field to the enum on read and narrows the enum to a Byte on write, so the
    ''' field's range limit applies to every set.
    ''' </summary>
    Public Property NullInvoice() As ENullInvoice
        Get
            NullInvoice = mvarNullInvoice
        End Get
        Set(ByVal Value As ENullInvoice)
            mvarNullInvoice = Value
        End Set
    End Property
    Public Property TaxCashing() As GBasic.GBBoolean
        Get
            TaxCashing = mvarTaxCashing
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarTaxCashing = Value
        End Set
    End Property
    ''' <summary>
    ''' Passes this object itself to MInvoice.AddNewConfig, so that method receives the current
    ''' values of all properties. OK is always True when tested, so the call is always made and its
    ''' result is returned unchanged.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.AddNewConfig(Me, GCommit)
        End If

        AddNew = OK
    End Function
    ''' <summary>
    ''' Uses none of this object's fields: group and InvoiceCode go straight to
    ''' MInvoice.AddNewInvoiceCode, so the call behaves the same on any instance.
    ''' </summary>
    Public Function AddNewInvoiceCode(ByRef group As GData.GGroup, ByRef InvoiceCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.AddNewInvoiceCode(group, InvoiceCode, GCommit)
        End If

        AddNewInvoiceCode = OK
    End Function
    ''' <summary>
    ''' Like AddNew, this hands the whole object to MInvoice, here to UpdateConfig, with the commit
    ''' flag passed through.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.UpdateConfig(Me, GCommit)
        End If

        Update = OK
    End Function
    ''' <summary>
    ''' Uses only its arguments, in the same way as AddNewInvoiceCode.
    ''' </summary>
    Public Function UpdateInvoiceCode(ByRef group As GData.GGroup, ByRef InvoiceCode As GBasic.GBString, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.UpdateInvoiceCode(group, InvoiceCode, GCommit)
        End If

        UpdateInvoiceCode = OK
    End Function
    ''' <summary>
    ''' Forwards the given GAdjAccount unchanged; this object's settings play no part.
    ''' </summary>
    Public Function UpdateAdjAccount(ByRef AdjAccount As GAdjAccount, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.UpdateAdjAccount(AdjAccount, GCommit)
        End If

        UpdateAdjAccount = OK
    End Function
    ''' <summary>
    ''' Takes no group or code, so which invoice codes are removed is decided entirely inside
    ''' MInvoice.DeleteAllInvoiceCode.
    ''' </summary>
    Public Function DeleteAllInvoiceCode(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllInvoiceCode(GCommit)
        End If

        DeleteAllInvoiceCode = OK
    End Function
    ''' <summary>
    ''' The commission type is the only selector passed along with the commit flag.
    ''' </summary>
    Public Function DeleteAllAdjAccount(ByRef Ctype_Renamed As ECommissionType, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.DeleteAllAdjAccount(Ctype_Renamed, GCommit)
        End If

        DeleteAllAdjAccount = OK
    End Function
    ''' <summary>
    ''' A lookup with no commit flag, whose True or False comes straight from
    ''' MInvoice.FindInvoiceCode.
    ''' </summary>
    Public Function FindInvoiceCode(ByRef group As GData.GGroup, ByRef InvoiceCode As GBasic.GBString) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.FindInvoiceCode(group, InvoiceCode)
        End If

        FindInvoiceCode = OK
    End Function

    ''' <summary>
    ''' Pairs an info-list item with a number of days and forwards both with the commit flag.
    ''' </summary>
    Public Function AddNewPaymentDateCalculation(ByRef InfoListItem As GData.GInfoListItem, ByRef NbOfDays As Short, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = True
        If OK Then
            OK = GGlobal.MInvoice.AddNewPaymentDateCalculation(InfoListItem, NbOfDays, GCommit)
        End If
        AddNewPaymentDateCalculation = OK
    End Function
    ''' <summary>
    ''' Takes no selector, so the extent of the deletion is decided inside
    ''' MInvoice.DeleteAllPaymentDateCalculation.
    ''' </summary>
    Public Function DeleteAllPaymentDateCalculation(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = True
        If OK Then
            OK = GGlobal.MInvoice.DeleteAllPaymentDateCalculation(GCommit)
        End If
        DeleteAllPaymentDateCalculation = OK
    End Function
    ''' <summary>
    ''' Pairs an info-list item with a start type and forwards both with the commit flag.
    ''' </summary>
    Public Function AddNewStartPaymentDateCalculation(ByRef InfoListItem As GData.GInfoListItem, ByRef StartType As EStartPaymentDateCalculation, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = True
        If OK Then
            OK = GGlobal.MInvoice.AddNewStartPaymentDateCalculation(InfoListItem, StartType, GCommit)
        End If
        AddNewStartPaymentDateCalculation = OK
    End Function
    ''' <summary>
    ''' Takes no selector, in the same way as DeleteAllPaymentDateCalculation.
    ''' </summary>
    Public Function DeleteAllStartPaymentDateCalculation(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = True
        If OK Then
            OK = GGlobal.MInvoice.DeleteAllStartPaymentDateCalculation(GCommit)
        End If
        DeleteAllStartPaymentDateCalculation = OK
    End Function
    ''' <summary>
    ''' A lookup with no commit flag, returning MInvoice's answer for this item and day count.
    ''' </summary>
    Public Function FindPaymentDateCalculation(ByRef InfoListItem As GData.GInfoListItem, ByRef NbOfDays As Short) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.FindPaymentDateCalculation(InfoListItem, NbOfDays)
        End If
        FindPaymentDateCalculation = OK
    End Function
    ''' <summary>
    ''' A lookup with no commit flag, returning MInvoice's answer for this item and start type.
    ''' </summary>
    Public Function FindStartPaymentDateCalculation(ByRef InfoListItem As GData.GInfoListItem, ByRef StartType As EStartPaymentDateCalculation) As Boolean
        Dim OK As Boolean
        OK = True

        If OK Then
            OK = GGlobal.MInvoice.FindStartPaymentDateCalculation(InfoListItem, StartType)
        End If
        FindStartPaymentDateCalculation = OK
    End Function
    ''' <summary>
    ''' Assigns defaults through the wrappers' Value members, so it must run only after New has
    ''' created those wrappers, or each line would dereference Nothing.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarIInvoiceModel.Value = ""
        mvarITotalsCarryOver.Value = False
        ' The invoice, payment and credit codes get non-empty literal defaults, unlike the other
        ' text settings assigned here.
        mvarIInvoiceCode.Value = "FA0"
        mvarIPaymentCode.Value = "RE0"
        mvarICreditCode.Value = "AV0"
        mvarIAccount_CompanyCode.Value = ""
        mvarIAccount_Code.Value = ""
        mvarIComment.Value = ""
        ' Raw numeric defaults for the company, contract-customer and detail presentations, stored
        ' as numbers and not as named enum members.
        mvarICompanyPresentation = 127
        mvarIContractCustomerPresentation = 216
        mvarIDetailPresentation = 254
        mvarIRollup = 0
        mvarITotalsPresentation = 0
        mvarIMoreInfo.Value = False
        mvarNullInvoice = 0
        mvarTaxCashing.Value = False
        mvarDuplicate.Value = ""
        ' ShowNegativeAmount is the only flag in this routine that defaults to True.
        mvarShowNegativeAmount.Value = True
        mvarLogo = Nothing
    End Sub
    ''' <summary>
    ''' Creates each wrapper field before calling Class_Initialize_Renamed, which would fail on a
    ''' Nothing wrapper. A new wrapper field therefore needs its New here as well as any default
    ''' below.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarCompanyCode = New GBasic.GBString
        mvarIInvoiceModel = New GBasic.GBString
        mvarITotalsCarryOver = New GBasic.GBBoolean
        mvarIMoreInfo = New GBasic.GBBoolean
        mvarIInvoiceCode = New GBasic.GBString
        mvarIComment = New GBasic.GBString
        mvarIPaymentCode = New GBasic.GBString
        mvarICreditCode = New GBasic.GBString
        mvarIAccount_CompanyCode = New GBasic.GBString
        mvarIAccount_Code = New GBasic.GBString
        mvarTaxCashing = New GBasic.GBBoolean
        mvarDuplicate = New GBasic.GBString
        mvarShowNegativeAmount = New GBasic.GBBoolean
        mvarMailFrom = New GBasic.GBString
        mvarMailBody = New GBasic.GBString
        mvarDunningPrinter = New GBasic.GBString
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarIInvoiceModel = Nothing
        mvarITotalsCarryOver = Nothing
        mvarIInvoiceCode = Nothing
        mvarIPaymentCode = Nothing
        mvarICreditCode = Nothing
        mvarIAccount_CompanyCode = Nothing
        mvarIAccount_Code = Nothing
        mvarIComment = Nothing
        mvarIMoreInfo = Nothing
        mvarTaxCashing = Nothing
        mvarDuplicate = Nothing
        mvarShowNegativeAmount = Nothing
        mvarLogo = Nothing
    End Sub
End Class
