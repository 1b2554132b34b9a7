' Represents a customer contract with a status and price group codes, validating it before handing
' creation, update and deletion to GGlobal.MContractCustomer. Each overriding write method first
' runs its Validate routine and calls the collection layer only if that returns True, so a failed
' check stops the write and leaves the reason in GGlobal.GDI.Error. Adding and updating share
' Mandatory, which needs company code, code and label; Update also stamps the update date. Price
' group links are added, removed in bulk or listed through the same collection object.
Imports System.Windows.Forms
Imports GBasic.TypeBasic
Imports GSafe
Imports SelraLia.GGData

Public Class GContract
    Inherits GAbstractGContract

#Region "Constant"
    ''' <summary>
    ''' Passed to every error Init call along with an Error_Renamed number, identifying this class
    ''' as the domain of the error.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGContract
    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryCode = 1
        EValidateLinkPG = 2
        EMandatoryCustomerCode = 3
        EMandatoryLabel = 4
    End Enum
#End Region

#Region " Member variables"
    'local copy
    Private mvarStatus As Byte
    Private mvarPrivilegedPriceGroup As New GBasic.GBString
    Private mvarPriceGroup_CompanyCode As New GBasic.GBString
#End Region

#Region "Members Methods"

    ''' <summary>
    ''' Create a new ItemList with no empty row
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("Contract", Company, False)
    End Function


    ''' <summary>
    ''' Create a new ItemList with no empty row and no Code displayed
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemListWithoutCode("Contract", Company, False)
    End Function

    Public Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        ' Validation runs first; when it fails AddNew is False and AddNewContract is never called.
        AddNew = ValidateAddNew()
        If AddNew Then AddNew = GGlobal.MContractCustomer.AddNewContract(Me, GCommit)
    End Function

    Public Function AddLinkPG(ByRef PriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        ' ValidateLinkPG always returns True, so the result depends only on the collection layer's
        ' AddLinkPG.
        AddLinkPG = ValidateLinkPG(PriceGroup)
        If AddLinkPG Then AddLinkPG = GGlobal.MContractCustomer.AddLinkPG(Me, PriceGroup, GCommit)
    End Function

    Public Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete()
        ' ValidateDelete always returns True, so the result here depends only on DeleteContract.
        If Delete Then Delete = GGlobal.MContractCustomer.DeleteContract(Me, GCommit)
    End Function

    Public Function DeleteAllPG(ByRef GCommit As Boolean) As Boolean
        ' No validation step precedes this call, unlike the other write methods.
        DeleteAllPG = GGlobal.MContractCustomer.DeleteAllPG(Me, GCommit)
    End Function

    Public Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then Update = GGlobal.MContractCustomer.UpdateContract(Me, GCommit)
    End Function

    Public Overrides Function GetSalePriceGroupeList(ByRef PGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        GetSalePriceGroupeList = GGlobal.MContractCustomer.GetSalePriceGroupeList(Me, PGList)
    End Function

#End Region

#Region "Properties"
    Public Property PriceGroup_CompanyCode() As GBasic.GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property
    Public Property PrivilegedPriceGroup() As GBasic.GBString
        Get
            PrivilegedPriceGroup = mvarPrivilegedPriceGroup
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPrivilegedPriceGroup = Value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

#End Region

#Region "Local Methods"
    '==========================================================================
    'Method : Mandatory
    'Purpose : to check that 'CompanyCode', 'code' and 'label' 
    '          are filled in
    'Input : Nothing
    'Return : boolean
    '==========================================================================
    Private Function Mandatory() As Boolean
        Mandatory = True

        Dim ErrMessage As String

        ' The three checks are independent rather than chained, so every missing field raises its
        ' own warning in one pass; for example an empty code and an empty label give two errors
        ' and a False result.
        If mvarCompanyCode.Value = "" Then
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GContract", "Mandatory")
            Mandatory = False
        End If

        If mvarCode.Value = "" Then
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GContract", "Mandatory")
            Mandatory = False
        End If

        If mvarLabel.Value = "" Then
            Call GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.EHSmallWarning, "GContract", "Mandatory")
            Mandatory = False
        End If


    End Function

    Private Function ValidateDelete() As Boolean
        Return True
    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
        ' The update date is stamped only after the mandatory check passes, so a rejected update
        ' leaves it unchanged; AddNew does not restamp it.
        If ValidateUpdate Then UpdateDate.Value = Now
    End Function


    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory
    End Function

    Private Function ValidateLinkPG(ByRef PriceGroup As GPriceGroup) As Boolean
        Return True
    End Function

    Public Overrides Function IsOpen(ByVal MDIs As Microsoft.VisualBasic.Collection) As Form
    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As System.Windows.Forms.Form
    End Function

    Public Sub New()
        MyBase.New()
        ' Both dates are set from the clock at construction, so a new contract starts with its
        ' insert and update dates at creation time.
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
    End Sub

#End Region
End Class
