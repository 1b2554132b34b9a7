''' <summary>
''' Holds one payment record as GBasic wrapper fields, with defaults set in the constructor, and
''' forwards storage calls to GGlobal.MPayment. LinkInvoice applies an amount to an invoice. It
''' rounds the amount in the main currency, lowers the invoice's PaymentAmountRest, saves the
''' invoice, and then records the link. When GCommit is True, all of this runs inside a single
''' GGlobal.GII transaction. RoundAmount applies the same main-currency rounding to the payment's
''' four amounts.
''' </summary>
<System.Runtime.InteropServices.ProgId("GPayment_NET.GPayment")> _
Public Class GPayment
    'local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarCode As New GBasic.GBString 'local copy
    Private mvarPaymentDate As New GBasic.GBDate 'local copy
    ''' <summary>
    ''' Enum fields hold values rather than wrappers, so they have no New and are not cleared in
    ''' Class_Terminate_Renamed.
    ''' </summary>
    Private mvarPType As GInvoicing.GDeclaration.EPaymentType 'local copy
    Private mvarStatus As GInvoicing.GDeclaration.EPaymentStatus 'local copy
    Private mvarPayCurrencyCode As New GBasic.GBString 'local copy
    Private mvarPayAmount As New GBasic.GBDouble 'local copy
    Private mvarCurrencyCode As New GBasic.GBString 'local copy
    Private mvarDifference As New GBasic.GBDouble 'local copy
    Private mvarAmountRest As New GBasic.GBDouble 'local copy
    Private mvarAmount As New GBasic.GBDouble 'local copy
    Private mvarExternalRef As New GBasic.GBString 'local copy
    Private mvarComment As New GBasic.GBString 'local copy
    Private mvarContractcustomer_CompanyCode As New GBasic.GBString 'local copy
    Private mvarContractcustomer_Code As New GBasic.GBString 'local copy
    Private mvarPaymentType_Code As New GBasic.GBString 'local copy
    ''' <summary>
    ''' The only field that Class_Initialize_Renamed leaves unset, unlike PaymentDate, which starts
    ''' at Now.
    ''' </summary>
    Private mvarInsertDate As New GBasic.GBDate 'local copy

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarCompanyCode = vData
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarCode = vData
        End Set
    End Property

    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarComment = vData
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarExternalRef = vData
        End Set
    End Property

    Public Property PaymentType_Code() As GBasic.GBString
        Get
            PaymentType_Code = mvarPaymentType_Code
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarPaymentType_Code = vData
        End Set
    End Property

    Public Property ContractCustomer_Code() As GBasic.GBString
        Get
            ContractCustomer_Code = mvarContractcustomer_Code
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarContractcustomer_Code = vData
        End Set
    End Property

    Public Property ContractCustomer_CompanyCode() As GBasic.GBString
        Get
            ContractCustomer_CompanyCode = mvarContractcustomer_CompanyCode
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarContractcustomer_CompanyCode = vData
        End Set
    End Property

    Public Property CurrencyCode() As GBasic.GBString
        Get
            CurrencyCode = mvarCurrencyCode
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarCurrencyCode = vData
        End Set
    End Property

    Public Property PayCurrencyCode() As GBasic.GBString
        Get
            PayCurrencyCode = mvarPayCurrencyCode
        End Get
        Set(ByVal vData As GBasic.GBString)
            mvarPayCurrencyCode = vData
        End Set
    End Property

    Public Property PaymentDate() As GBasic.GBDate
        Get
            PaymentDate = mvarPaymentDate
        End Get
        Set(ByVal vData As GBasic.GBDate)
            mvarPaymentDate = vData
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

    Public Property AmountRest() As GBasic.GBDouble
        Get
            AmountRest = mvarAmountRest
        End Get
        Set(ByVal vData As GBasic.GBDouble)
            mvarAmountRest = vData
        End Set
    End Property

    Public Property PayAmount() As GBasic.GBDouble
        Get
            PayAmount = mvarPayAmount
        End Get
        Set(ByVal vData As GBasic.GBDouble)
            mvarPayAmount = vData
        End Set
    End Property

    Public Property Difference() As GBasic.GBDouble
        Get
            Difference = mvarDifference
        End Get
        Set(ByVal vData As GBasic.GBDouble)
            mvarDifference = vData
        End Set
    End Property

    Public Property PType() As GInvoicing.GDeclaration.EPaymentType
        Get
            PType = mvarPType
        End Get
        Set(ByVal vData As GInvoicing.GDeclaration.EPaymentType)
            mvarPType = vData
        End Set
    End Property

    Public Property Status() As GInvoicing.GDeclaration.EPaymentStatus
        Get
            Status = mvarStatus
        End Get
        Set(ByVal vData As GInvoicing.GDeclaration.EPaymentStatus)
            mvarStatus = vData
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal vData As GBasic.GBDate)
            mvarInsertDate = vData
        End Set
    End Property

    ''' <summary>
    ''' Returns whatever MPayment.AddNewPayment returns. GCommit is passed through ByRef, so the
    ''' callee receives the caller's own variable.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        '**************************************************
        'Stocke un nouveau règlement dans la base de données
        '**************************************************
        AddNew = GGlobal.MPayment.AddNewPayment(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        '**************************************************
        'met à jour un règlement dans la base de données
        '**************************************************
        Update = True
        ' Update was just set to True, so this call always runs, and its result becomes the
        ' method's result.
        If Update Then Update = GGlobal.MPayment.UpdatePayment(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        '**************************************************
        'supprime un règlement dans la base de données
        '**************************************************
        Delete = True
        ' Same pattern as Update: the result is exactly that of MPayment.DeletePayment.
        If Delete Then Delete = GGlobal.MPayment.DeletePayment(Me, GCommit)
    End Function

    ''' <summary>
    ''' Amount is ByRef and its Value is overwritten with the rounded figure, so the caller sees the
    ''' rounded amount afterwards. Example: with PaymentAmountRest 100 and a rounded Amount of 30,
    ''' the invoice is saved with PaymentAmountRest 70 before the link is written.
    ''' </summary>
    Public Function LinkInvoice(ByRef Invoice As GInvoice, ByRef Amount As GBasic.GBDouble, ByRef GCommit As Boolean) As Boolean
        '**************************************************
        'Recopie les facturations soldées ou non dans le reglement
        '**************************************************

        LinkInvoice = True
        ' When GCommit is False, no transaction is opened here, and the caller is expected to
        ' bracket this work itself.
        If GCommit Then GGlobal.GII.BeginTransaction()
        ' Rounding before the subtraction means the invoice balance and the stored link use the
        ' same figure.
        Amount.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(Amount.Value)
        Invoice.PaymentAmountRest.Value = Invoice.PaymentAmountRest.Value - Amount.Value
        ' Both inner calls receive False, so only this method's Begin/EndTransaction pair
        ' surrounds them when GCommit is True.
        LinkInvoice = Invoice.Update(False)
        ' The link is written only if the invoice update succeeded.
        If LinkInvoice Then LinkInvoice = GGlobal.MPayment.LinkInvoice(Me, Invoice, Amount, False)
        ' EndTransaction receives the combined success flag of both steps.
        If GCommit Then GGlobal.GII.EndTransaction(LinkInvoice)
    End Function

    ''' <summary>
    ''' Delegates to MPayment.DeleteAllLinkInvoice and returns its result, passing GCommit through.
    ''' </summary>
    Public Function DeleteAllLinkInvoice(ByRef GCommit As Boolean) As Boolean
        DeleteAllLinkInvoice = True
        If DeleteAllLinkInvoice Then DeleteAllLinkInvoice = GGlobal.MPayment.DeleteAllLinkInvoice(Me, GCommit)
    End Function

    ''' <summary>
    ''' Rounds the four amount fields in place through the main currency's
    ''' FormatCurrWithPointDouble, the same rounding LinkInvoice applies to a linked amount.
    ''' </summary>
    Public Sub RoundAmount()
        mvarPayAmount.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarPayAmount.Value)
        mvarDifference.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarDifference.Value)
        mvarAmount.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarAmount.Value)
        mvarAmountRest.Value = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.FormatCurrWithPointDouble(mvarAmountRest.Value)
    End Sub

    ''' <summary>
    ''' Sets the defaults: empty codes, zero amounts, type EPTPayment, status EPSNormal and
    ''' PaymentDate set to the current time.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarPaymentDate.Value = Now
        mvarPType = GDeclaration.EPaymentType.EPTPayment
        mvarStatus = GDeclaration.EPaymentStatus.EPSNormal
        mvarPayCurrencyCode.Value = ""
        mvarPayAmount.Value = 0
        mvarCurrencyCode.Value = ""
        mvarDifference.Value = 0
        mvarAmountRest.Value = 0
        mvarAmount.Value = 0
        mvarExternalRef.Value = ""
        mvarComment.Value = ""
        mvarContractcustomer_CompanyCode.Value = ""
        mvarContractcustomer_Code.Value = ""
        mvarPaymentType_Code.Value = ""
    End Sub
    ''' <summary>
    ''' Runs the default initialisation right after construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Releases each wrapper field by setting it to Nothing. The enum fields are left as they are.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarPaymentDate = Nothing
        mvarPayCurrencyCode = Nothing
        mvarPayAmount = Nothing
        mvarCurrencyCode = Nothing
        mvarDifference = Nothing
        mvarAmountRest = Nothing
        mvarAmount = Nothing
        mvarExternalRef = Nothing
        mvarComment = Nothing
        mvarContractcustomer_CompanyCode = Nothing
        mvarContractcustomer_Code = Nothing
        mvarPaymentType_Code = Nothing
        mvarInsertDate = Nothing
    End Sub
End Class
