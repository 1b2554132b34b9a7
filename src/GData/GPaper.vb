''' <summary>
''' Represents one paper record, with company, code, label, price, currency and two flags, and sends
''' its add, update, stock-link and delete requests to the printing and cash-desk modules. Each
''' public operation first runs a private validation step and only calls the module when that step
''' passes, chaining a Boolean Ok so that a failure skips every later step. The mandatory check
''' stops at the first empty field among company code, code and label, and records an error with
''' number 0, 1 or 2. Deleting runs in a fixed order: remove the stock links, unlink cash-desk
''' models, then delete the paper itself.
''' </summary>
Public Class GPaper
    ''' <summary>
    ''' Domain passed to every error this class records, so its errors are grouped apart from other
    ''' domains.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPaper

    'local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarCode As New GBasic.GBString 'local copy
    Private mvarLabel As New GBasic.GBString 'local copy
    Private mvarPrice As New GBasic.GBDouble 'local copy
    Private mvarCurrency_CompanyCode As New GBasic.GBString 'local copy
    Private mvarCurrencyCode As New GBasic.GBString 'local copy
    Private mvarCashDeskStock As New GBasic.GBBoolean 'local copy
    Private mvarSequentialPaper As New GBasic.GBBoolean 'local copy
    ''' <summary>
    ''' Member positions 0, 1 and 2 match the error numbers that Mandatory passes as literals.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    ''' <summary>
    ''' Delegates to the shared default builder, fixing the kind string to "Paper".
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("Paper", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemListWithoutCode("Paper", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' A record failing the mandatory check returns False and the printing module is never called.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateAddNew

        If Ok Then Ok = GGlobal.MPrinting.AddNewPaper(Me, GCommit)

        AddNew = Ok
    End Function

    ''' <summary>
    ''' The stock date, number range and quantity are forwarded unchanged by reference, after the
    ''' same mandatory check used for adding.
    ''' </summary>
    Public Function LinkStock(ByRef LStockDate As GBasic.GBDate, ByRef LStartNum As Integer, ByRef LEndNum As Integer, ByRef LQuantity As Integer, ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateLink

        If Ok Then Ok = GGlobal.MPrinting.LinkPaperStock(Me, LStockDate, LStartNum, LEndNum, LQuantity, GCommit)

        LinkStock = Ok
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateDelete

        ' The stock links go first, so the later steps act on a paper that no longer has links.
        If Ok Then Ok = DeleteLinkStock(GCommit)
        ' The cash-desk unlink gets False for its commit flag, while the paper deletion below gets
        ' the caller's flag.
        If Ok Then Ok = GGlobal.MCashDesk.UnlinkCashDeskModelFromPaper(Me, False)
        If Ok Then Ok = GGlobal.MPrinting.DeletePaper(Me, GCommit)

        Delete = Ok
    End Function

    Public Function DeleteLinkStock(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateDeleteLink

        If Ok Then
            ' When GCommit is True, this method opens and closes its own transaction, separate
            ' from the delete that follows in Delete.
            If GCommit Then Ok = GGlobal.MDB.BeginTransaction
            ' Passes False so the inner call leaves committing to the transaction opened here.
            If Ok Then Ok = GGlobal.MPrinting.DeleteLinkPaper(Me, False)
            ' EndTransaction receives the outcome, so a failed unlink is passed as False. If
            ' BeginTransaction itself failed, Ok is already False and the delete is skipped.
            If GCommit Then GGlobal.MDB.EndTransaction(Ok)
        End If

        DeleteLinkStock = Ok
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Ok As Boolean

        Ok = ValidateUpdate

        If Ok Then Ok = GGlobal.MPrinting.UpdatePaper(Me, GCommit)

        Update = Ok
    End Function

    ''' <summary>
    ''' Each getter returns the held wrapper, and each setter replaces it with the one supplied.
    ''' </summary>
    Public Property CashDeskStock() As GBasic.GBBoolean
        Get
            CashDeskStock = mvarCashDeskStock
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCashDeskStock = Value
        End Set
    End Property

    Public Property SequentialPaper() As GBasic.GBBoolean
        Get
            SequentialPaper = mvarSequentialPaper
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSequentialPaper = Value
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

    Public Property Currency_CompanyCode() As GBasic.GBString
        Get
            Currency_CompanyCode = mvarCurrency_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCurrency_CompanyCode = Value
        End Set
    End Property

    Public Property CurrencyCode() As GBasic.GBString
        Get
            CurrencyCode = mvarCurrencyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCurrencyCode = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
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

    Public Property Price() As GBasic.GBDouble
        Get
            Price = mvarPrice
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarPrice = Value
        End Set
    End Property

    Private Function Mandatory() As Boolean
        Dim Ok As Boolean

        Ok = True

        ' Example: company code "A" with an empty code records error 1, and the label is then not
        ' reported because Ok is already False.
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 0, GBasic.GDeclaration.EErrorLevel.ELError, "GPaper", "Mandatory", "", "", 0, "")
            Ok = False
        End If

        If Ok And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 1, GBasic.GDeclaration.EErrorLevel.ELError, "GPaper", "Mandatory", "", "", 0, "")
            Ok = False
        End If

        If Ok And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, 2, GBasic.GDeclaration.EErrorLevel.ELError, "GPaper", "Mandatory", "", "", 0, "")
            Ok = False
        End If

        Mandatory = Ok
    End Function

    ''' <summary>
    ''' Accepts unconditionally, so Delete does not require the mandatory fields to be filled.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim Ok As Boolean

        Ok = True

        ValidateDelete = Ok
    End Function

    ''' <summary>
    ''' Accepts unconditionally, so unlinking stock has no preconditions here.
    ''' </summary>
    Private Function ValidateDeleteLink() As Boolean
        Dim Ok As Boolean

        Ok = True

        ValidateDeleteLink = Ok
    End Function

    ''' <summary>
    ''' Updates must satisfy the same mandatory fields as a new record.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim Ok As Boolean

        Ok = Mandatory

        ValidateUpdate = Ok
    End Function

    Private Function ValidateAddNew() As Boolean
        Dim Ok As Boolean

        Ok = Mandatory

        ValidateAddNew = Ok
    End Function

    Private Function ValidateLink() As Boolean
        Dim Ok As Boolean

        Ok = Mandatory

        ValidateLink = Ok
    End Function

    ''' <summary>
    ''' Gives every field a blank, zero or False default, so Mandatory rejects a fresh record until
    ''' company code, code and label are set.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'default value(s)
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarPrice.Value = 0
        mvarCurrencyCode.Value = ""
        mvarCurrency_CompanyCode.Value = ""
        mvarCashDeskStock.Value = False
        mvarSequentialPaper.Value = False
    End Sub

    Public Sub New()
        MyBase.New()
        ' Runs the defaults on construction, after the base constructor.
        Class_Initialize_Renamed()
    End Sub
End Class
