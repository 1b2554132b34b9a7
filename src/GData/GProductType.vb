' Represents a product type owned by a company, with code, label, dates, status, external
' reference and sort order. AddNew and Update first run Mandatory, which requires company code,
' code and label, and call GGlobal.MTicket only when that check passes; Update also stamps
' UpdateDate at that point. Lookups go through GGlobal.MTicket or GGlobal.GDI. Localized labels
' are stored through MLocalizedLabel under the EProductType object type with 0 as the third key.
' FindBestLabel falls back from the expected language to the default language and then to the
' record's own Label.
Option Strict Off
Option Explicit On

Public Class GProductType

    ' Propriétés suivant le domaine de la classe
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGProductType

    ''' <summary>
    ''' Error numbers reported by Mandatory, each passed to GDI.Error.Init together with the fixed
    ''' group value 18.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    ''' <summary>
    ''' Default item lists are built by GGData for the ProductType name; the WithoutCode variant
    ''' uses GGData's matching helper.
    ''' </summary>
    Public Shared Function MakeItemList(Company As GData.GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("ProductType", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListWithoutCode(Company As GData.GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("ProductType", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Lists product types across all companies, and the company part is shown only when GDI
    ''' reports more than one company.
    ''' </summary>
    Public Shared Function MakeItemListAllCompanies() As GBasic.GItemList
        MakeItemListAllCompanies = GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, (GGlobal.GDI.NumberOfCompany > 1), "ProductType", Nothing)
    End Function

    ''' <summary>
    ''' InsertDate is not set here, so it keeps the time the object was constructed unless a caller
    ''' changed it.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim b As Boolean

        ' validation
        b = ValidateAddNew()
        ' Mise à jour
        If b Then b = GGlobal.MTicket.AddNewProductType(Me, GCommit)
        AddNew = b
    End Function

    Public Function Find(CompanyCode As GBasic.GBString, Code As GBasic.GBString) As Boolean
        Return GGlobal.MTicket.FindProductType(CompanyCode, Code, Me)
    End Function

    ''' <summary>
    ''' Behaves like the overload below with WithCompanySuppliers set to True.
    ''' </summary>
    <Obsolete>
    Public Function FindFirst(ByRef CompanyCode As GBasic.GBString) As Boolean
        Return GGlobal.GDI.FindFirstProductType(CompanyCode, True, Me)
    End Function

    Public Function FindFirst(ByRef CompanyCode As GBasic.GBString, WithCompanySuppliers As Boolean) As Boolean
        Return GGlobal.GDI.FindFirstProductType(CompanyCode, WithCompanySuppliers, Me)
    End Function

    ''' <summary>
    ''' This overload takes a GCompany and goes through MTicket, while the GBString overload goes
    ''' through GDI.
    ''' </summary>
    Public Function FindFirst(ByRef Company As GCompany, WithCompanySuppliers As Boolean) As Boolean
        Return GGlobal.MTicket.FindFirstProductType(Company, WithCompanySuppliers, Me)
    End Function

    ''' <summary>
    ''' Continues a walk started by a FindFirst overload and refills this object with the next
    ''' product type.
    ''' </summary>
    Public Function FindNext() As Boolean
        Return GGlobal.MTicket.FindNextProductType(Me)
    End Function

    Public Shared Function FindByExternalRef(ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GProductType)
        Return GGlobal.MTicket.FindProductTypeByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so every delete reaches MTicket.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim b As Boolean

        ' validation
        b = ValidateDelete()
        ' Mise à jour
        If b Then b = GGlobal.MTicket.DeleteProductType(Me, GCommit)
        Delete = b
    End Function

    ''' <summary>
    ''' Tickets are fetched by category, with this product type as the category.
    ''' </summary>
    Public Function GetAllTickets() As GCollectionGTicket
        Return GGlobal.MTicket.GetAllTicketsFromCategory(Me)
    End Function

    ''' <summary>
    ''' ValidateUpdate stamps UpdateDate before MTicket is called, so MTicket receives the new date.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim b As Boolean

        ' validation
        b = ValidateUpdate()
        ' Mise à jour
        If b Then b = GGlobal.MTicket.UpdateProductType(Me, GCommit)
        Update = b
    End Function

    ' Propriété de la classe
    Dim mvarCompanyCode As New GBasic.GBString ' Code de la boutique
    Dim mvarCode As New GBasic.GBString ' Code du type de produit
    Dim mvarLabel As New GBasic.GBString ' Libellé du type de produit
    Dim mvarInsertDate As New GBasic.GBDate ' Date d'entrée dans le système
    Dim mvarUpdateDate As New GBasic.GBDate ' Date de mise à jour
    ''' <summary>
    ''' Status starts at 1 from the constructor.
    ''' </summary>
    Dim mvarStatus As Byte 'État de l'objet
    Dim mvarExternalRef As New GBasic.GBString ' Référence externe d'identification
    ''' <summary>
    ''' The constructor does not set SortOrder, so it starts at 0.
    ''' </summary>
    Dim mvarSortOrder As Long ' Ordre dans la liste

    Public Property SortOrder() As Long
        Get
            SortOrder = mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            mvarSortOrder = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get

        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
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

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get

        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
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

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get

        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get

        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks company code, then code, then label, and returns False if any of them is empty.
    ''' Because of the b guard, only the first blank field is reported: a blank company code and a
    ''' blank label record only EMandatoryCompanyCode.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim b As Boolean

        b = True
        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 18 _
            , EError.EMandatoryCompanyCode _
            , GBasic.GDeclaration.EErrorLevel.EHSmallWarning _
            , "GProductType", "Mandatory", "", "", 0, "")
            b = False
        End If
        If b And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 18 _
            , EError.EMandatoryCode _
            , GBasic.GDeclaration.EErrorLevel.EHSmallWarning _
            , "GProductType", "Mandatory", "", "", 0, "")
            b = False
        End If
        If b And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 18 _
            , EError.EMandatoryLabel _
            , GBasic.GDeclaration.EErrorLevel.EHSmallWarning _
            , "GProductType", "Mandatory", "", "", 0, "")
            b = False
        End If
        Mandatory = b
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' UpdateDate is set to Now only when the mandatory check passes, so a rejected update leaves
    ''' the date unchanged.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim b As Boolean

        b = Mandatory()
        If b Then UpdateDate.Value = Now
        ValidateUpdate = b
    End Function

    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = Mandatory()
    End Function

    ''' <summary>
    ''' Constructor defaults are an empty company code, code and label, both dates at Now, and
    ''' Status 1.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarStatus = 1 'État normal
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Removes this product type's localized labels in all languages, while the overload below
    ''' removes only one language.
    ''' </summary>
    Public Function DeleteLocalizedLabels(GCommit As Boolean) As Boolean
        DeleteLocalizedLabels = MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, GDeclaration.ELocalizationObjectType.EProductType, GCommit)
    End Function

    Public Function DeleteLocalizedLabel(Language As GDeclaration.EListLanguage, GCommit As Boolean) As Boolean
        DeleteLocalizedLabel = MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, GDeclaration.ELocalizationObjectType.EProductType, Language, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(LabelView As GLabelView, GCommit As Boolean) As Boolean
        AddNewLocalizedLabel = MLocalizedLabel.AddNew(CompanyCode, Code, 0, LabelView, GDeclaration.ELocalizationObjectType.EProductType, GCommit)
    End Function

    ''' <summary>
    ''' Tries localized labels first. If none exists in either the expected or the default language,
    ''' it reads the product type through GDI and uses its plain Label, tagged with the default
    ''' language. Label must already refer to an object because the fallback assigns its fields. For
    ''' example, if English is expected, French is the default and only a French localized label
    ''' exists, the French label is returned.
    ''' </summary>
    Public Shared Function FindBestLabel(CompanyCode As GBasic.GBString, Code As GBasic.GBString, ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim tmpProductType As New GProductType

        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            FindBestLabel = True
        Else
            If GGlobal.GDI.FindProductType(CompanyCode, Code, tmpProductType) Then
                Label.Label = tmpProductType.Label.Value
                Label.Language = GGlobal.GDI.DefaultLanguage
                FindBestLabel = True
            Else
                FindBestLabel = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses the same fallback as above, but takes the Label of the given object instead of reading
    ''' the record again, so it always returns a label.
    ''' </summary>
    Public Shared Function FindBestLabel(ProductType As GProductType, ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        Dim Label As GLabelView = New GLabelView

        If Not FindBestLocalizedLabel(ProductType.CompanyCode, ProductType.Code, ExpectedLanguage, Label) Then
            Label.Label = ProductType.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return Label
    End Function

    ''' <summary>
    ''' Looks up the expected language and then the default language; when the two are the same,
    ''' only one lookup is made.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(CompanyCode As GBasic.GBString, Code As GBasic.GBString, ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        If FindProductTypeLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            FindBestLocalizedLabel = True
        Else
            If ExpectedLanguage <> GGlobal.GDI.DefaultLanguage Then
                If FindProductTypeLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
                    FindBestLocalizedLabel = True
                Else
                    FindBestLocalizedLabel = False
                End If
            Else
                FindBestLocalizedLabel = False
            End If

        End If
    End Function

    ''' <summary>
    ''' Single-language lookup in MLocalizedLabel, keyed by company code, code and 0.
    ''' </summary>
    Public Shared Function FindProductTypeLabel(CompanyCode As GBasic.GBString, Code As GBasic.GBString, Language As GDeclaration.EListLanguage, ByRef label As GLabelView) As Boolean
        Return MLocalizedLabel.Find(CompanyCode, Code, 0, Language, GDeclaration.ELocalizationObjectType.EProductType, label)
    End Function

    Public Shared Function FindAllLabels(CompanyCode As GBasic.GBString, Code As GBasic.GBString) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, Code, 0, GDeclaration.ELocalizationObjectType.EProductType)
    End Function

    ''' <summary>
    ''' Formats according to the company's presentation setting for product categories. ERName gives
    ''' the label, ERCodeName gives the code then the label, and ERNameCode gives the label then the
    ''' code in parentheses, as in Drinks (PT1). With no setting, or with another representation,
    ''' Object.ToString returns the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim dp As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTProductCategory)
        If Not dp Is Nothing Then
            Select Case dp.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return mvarLabel.Value
                Case GDeclaration.ERepresentation.ERCodeName
                    Return Code.Value & " " & mvarLabel.Value

                Case GDeclaration.ERepresentation.ERNameCode
                    Return mvarLabel.Value & " (" & Code.Value & ")"
            End Select
        End If

        ' A défaut
        Return MyBase.ToString()
    End Function

End Class
