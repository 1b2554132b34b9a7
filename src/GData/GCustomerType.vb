' Represents a customer type record and routes its persistence through shared global services.
' Instance methods check the object's own fields, then hand Me to GGlobal.MTicket or GGlobal.GDI,
' which do the reads and writes and fill the fields in place. Shared helpers build item lists and
' resolve display labels. A label lookup tries a localized label in the requested language, then
' one in the default language, then the stored Label. ToString reads a per-company representation
' setting through GDataProxy to decide how Code and Label are combined.
Option Strict Off

Imports GBasic

Public Class GCustomerType

    '**
    ' * Customer Type

    Const MyDomain As EGDDomain = GDeclaration.EGDDomain.EGDDGCustomerType

    ''' <summary>
    ''' Delegates to the shared default builder with the table name "CustomerType"; Company and
    ''' WithSuppliers pass through unchanged.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList

        MakeItemList = GGData.MakeDefaultItemList("CustomerType", Company, WithSuppliers)

    End Function

    ''' <summary>
    ''' Same inputs as MakeItemList, but it goes through the builder variant without code.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GItemList

        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("CustomerType", Company, WithSuppliers)

    End Function

    Public Shared Function MakeItemListAllCompanies() As GItemList

        ' The second argument is True only when GGlobal.GDI reports more than one company, so with
        ' a single company it is False; the last argument is Nothing.
        MakeItemListAllCompanies = GItemList.MakeDefaultListCodeAndCompany( _
          GGlobal.MDB, _
          (GGlobal.GDI.NumberOfCompany > 1), _
          "CustomerType", _
          Nothing _
          )

    End Function

#Region " DB access "

    ''' <summary>
    ''' When ValidateAddNew fails, the result is never assigned, so the function returns False and
    ''' the database is not touched. GCommit is passed ByRef down to the ticket manager, so it may
    ''' come back changed.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        If ValidateAddNew Then AddNew = GGlobal.MTicket.AddNewCustomerType(Me, GCommit)

    End Function

    ''' <summary>
    ''' Loads the record matching CompanyCode and Code into this instance; the result is whatever
    ''' GGlobal.MTicket.FindCustomerType returns.
    ''' </summary>
    Public Function Find( _
      ByVal CompanyCode As GBString, _
      ByVal Code As GBString _
      ) As Boolean

        Return GGlobal.MTicket.FindCustomerType(CompanyCode, Code, Me)

    End Function

    ''' <summary>
    ''' Shared and returns a collection rather than filling Me, so callers must handle zero or
    ''' several matches for one ExternalRef.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GCustomerType)
        FindByExternalRef = GGlobal.MTicket.FindCustomerTypeByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Equivalent to the overload below with WithCompanySuppliers set to True, but CompanyCode is
    ''' ByRef here, so the lookup can write back to the caller's variable.
    ''' </summary>
    <Obsolete()> _
    Public Function FindFirst( _
      ByRef CompanyCode As GBString _
      ) As Boolean

        Return GGlobal.GDI.FindFirstCustomerType(CompanyCode, True, Me)

    End Function

    ''' <summary>
    ''' FindFirst goes through GGlobal.GDI, while FindNext goes through GGlobal.MTicket; both load
    ''' the result into Me.
    ''' </summary>
    Public Function FindFirst( _
        ByVal CompanyCode As GBString, _
        ByVal WithCompanySuppliers As Boolean _
        ) As Boolean

        Return GGlobal.GDI.FindFirstCustomerType(CompanyCode, WithCompanySuppliers, Me)

    End Function

    Public Function FindNext() As Boolean

        Return GGlobal.MTicket.FindNextCustomerType(Me)

    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so the outcome depends only on
    ''' MTicket.DeleteCustomerType.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean

        If ValidateDelete Then Delete = GGlobal.MTicket.DeleteCustomerType(Me, GCommit)

    End Function

    ''' <summary>
    ''' ValidateUpdate also stamps UpdateDate, so UpdateDate already holds the current time when Me
    ''' reaches UpdateCustomerType.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean

        If ValidateUpdate Then Update = GGlobal.MTicket.UpdateCustomerType(Me, GCommit)

    End Function

    ''' <summary>
    ''' Passes the whole object to GetAllTicketsFromCategory as the category to match.
    ''' </summary>
    Public Function GetAllTickets() As GCollectionGTicket

        Return GGlobal.MTicket.GetAllTicketsFromCategory(Me)

    End Function

#End Region

#Region " Fields "

    Dim mvarSortOrder As Long
    Public Property SortOrder() As Long
        Get
            SortOrder = mvarSortOrder
        End Get
        Set(ByVal value As Long)
            mvarSortOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The GBString and GBDate fields are created with New, so each getter returns an object rather
    ''' than Nothing until a setter replaces it. Getters hand out the same instance, so writing
    ''' .Value through a property changes this object.
    ''' </summary>
    Dim mvarExternalRef As New GBString
    Public Property ExternalRef() As GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal value As GBString)
            mvarExternalRef = value
        End Set
    End Property

    Dim mvarStatus As Byte
    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Dim mvarLabel As New GBString
    Public Property Label() As GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBString)
            mvarLabel = Value
        End Set
    End Property

    Dim mvarCode As New GBString
    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBString)
            mvarCode = Value
        End Set
    End Property

    Dim mvarCompanyCode As New GBString
    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Dim mvarAgeMin As Integer
    Public Property AgeMin() As Integer
        Get
            AgeMin = mvarAgeMin
        End Get
        Set(ByVal Value As Integer)
            mvarAgeMin = Value
        End Set
    End Property

    Dim mvarAgeMax As Integer
    Public Property AgeMax() As Integer
        Get
            AgeMax = mvarAgeMax
        End Get
        Set(ByVal Value As Integer)
            mvarAgeMax = Value
        End Set
    End Property

    ''' <summary>
    ''' InsertDate is stamped in the constructor, not by AddNew, so it holds the time the instance
    ''' was created.
    ''' </summary>
    Dim mvarInsertDate As New GBDate
    Public Property InsertDate() As GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal value As GBDate)
            mvarInsertDate = value
        End Set
    End Property

    Dim mvarUpdateDate As New GBDate
    Public Property UpdateDate() As GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

#End Region

#Region " Validation "

    ''' <summary>
    ''' Members take the default values 0, 1 and 2 in declaration order, and those numbers are what
    ''' Error.Init receives. Inserting or reordering members changes the codes that are reported.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    ''' <summary>
    ''' Checks CompanyCode, then Code, then Label, and raises at most one error, because each later
    ''' check is ANDed with the running result. Example: with CompanyCode and Label both empty, only
    ''' EMandatoryCompanyCode is recorded and the function returns False.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Mandatory = True

        If mvarCompanyCode.Value = "" Then

            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCustomerType", "Mandatory", "", "", 0, "")
            Mandatory = False

        End If

        If Mandatory And mvarCode.Value = "" Then

            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCustomerType", "Mandatory", "", "", 0, "")
            Mandatory = False

        End If

        If Mandatory And mvarLabel.Value = "" Then

            GGlobal.GDI.Error.Init(GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCustomerType", "Mandatory", "", "", 0, "")
            Mandatory = False

        End If

    End Function

    Private Function ValidateDelete() As Boolean

        ValidateDelete = True

    End Function

    Private Function ValidateUpdate() As Boolean

        ValidateUpdate = Mandatory()
        ' The stamp is applied only when validation passes, so a rejected update leaves UpdateDate
        ' unchanged.
        If ValidateUpdate Then UpdateDate.Value = Now

    End Function

    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = Mandatory()

    End Function

#End Region

#Region " Class initialisation "

    ''' <summary>
    ''' Text fields start empty, so Mandatory fails until CompanyCode, Code and Label are set.
    ''' AgeMin and AgeMax start at -1, Status starts at 1, and both dates start at the current time.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarAgeMin = -1
        mvarAgeMax = -1
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarStatus = 1

    End Sub

    Public Sub New()

        Class_Initialize_Renamed()

    End Sub

#End Region

#Region " Specific methods "

    ''' <summary>
    ''' All localized-label calls are keyed on CompanyCode, Code, the fixed value 0 and
    ''' ECustomerType, so they act on whatever CompanyCode and Code hold at call time.
    ''' </summary>
    Public Function DeleteLocalizedLabels(GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, ELocalizationObjectType.ECustomerType, GCommit)
    End Function

    ''' <summary>
    ''' Same keys as DeleteLocalizedLabels plus Language, so only the entries for that language are
    ''' removed.
    ''' </summary>
    Public Function DeleteLocalizedLabel(Language As EListLanguage, GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, ELocalizationObjectType.ECustomerType, Language, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(LabelView As GLabelView, GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(CompanyCode, Code, 0, LabelView, ELocalizationObjectType.ECustomerType, GCommit)
    End Function

    ''' <summary>
    ''' Lookup order is the localized label in ExpectedLanguage, then the one in the default
    ''' language, then the stored Label of the record loaded through GGlobal.GDI.FindCustomerType,
    ''' tagged with the default language. The function returns False only when all three fail.
    ''' </summary>
    Public Overloads Shared Function FindBestLabel(CompanyCode As GBString, Code As GBString, ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
        ' Created up front only to receive the GDI lookup in the final fallback.
        Dim CustomerType As New GCustomerType()
        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        ElseIf GGlobal.GDI.FindCustomerType(CompanyCode, Code, CustomerType) Then
            Label.Label = CustomerType.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Never returns Nothing. A new GLabelView is filled by the localized lookup or, failing that,
    ''' from the passed object's own Label, with no database read for the customer type itself.
    ''' </summary>
    Public Overloads Shared Function FindBestLabel(CustomerType As GCustomerType, ExpectedLanguage As EListLanguage) As GLabelView
        FindBestLabel = New GLabelView()
        If Not FindBestLocalizedLabel(CustomerType.CompanyCode, CustomerType.Code, ExpectedLanguage, FindBestLabel) Then
            FindBestLabel.Label = CustomerType.Label.Value
            FindBestLabel.Language = GGlobal.GDI.DefaultLanguage
        End If
    End Function

    ''' <summary>
    ''' If ExpectedLanguage differs from the default, up to two lookups run: first ExpectedLanguage,
    ''' then the default. If they are equal, AndAlso skips the second lookup, which would repeat the
    ''' first. The result is False when neither finds a label.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(CompanyCode As GBString, Code As GBString, ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
        If FindCustomerTypeLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            Return True
        ElseIf ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso FindCustomerTypeLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overloads Shared Function FindCustomerTypeLabel(CompanyCode As GBString, Code As GBString, Language As EListLanguage, ByRef label As GLabelView) As Boolean
        Return MLocalizedLabel.Find(CompanyCode, Code, 0, Language, ELocalizationObjectType.ECustomerType, label)
    End Function

    ''' <summary>
    ''' Returns every stored localized label for this company and code, whatever the language.
    ''' </summary>
    Public Shared Function FindAllLabels(CompanyCode As GBString, Code As GBString) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, Code, 0, ELocalizationObjectType.ECustomerType)
    End Function

    ''' <summary>
    ''' Example: with Code "A1" and Label "Adult", ERCodeName gives "A1 Adult" and ERNameCode gives
    ''' "Adult (A1)".
    ''' </summary>
    Public Overrides Function ToString() As String
        ' The setting is looked up per company under EDTConsumerCategory.
        Dim Presentation As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, EDataType.EDTConsumerCategory)
        If Presentation IsNot Nothing Then
            Select Case Presentation.Representation
                Case ERepresentation.ERName
                    Return mvarLabel.Value
                Case ERepresentation.ERCodeName
                    Return mvarCode.Value & " " & mvarLabel.Value
                Case ERepresentation.ERNameCode
                    Return mvarLabel.Value & " (" & mvarCode.Value & ")"
            End Select
        End If
        ' Reached when the company has no presentation or its Representation matches none of the
        ' three cases. The class has no Inherits, so this is Object.ToString and returns the type
        ' name.
        Return MyBase.ToString()
    End Function

#End Region


End Class
