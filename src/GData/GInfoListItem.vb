''' <summary>
''' Holds one item of an info list and passes add, update and delete to GGlobal.MMoreInfo once its
''' validators pass; GGlobal.GDI.ResetInfoListItemIsEmpty is then called. Shared builders produce
''' GItemList selections filtered by company and list code. Localized labels are stored through
''' MLocalizedLabel under a composite "ListCode-ItemCode" key. FindBestLabel tries the requested
''' language, then the default language, then the item's own Label.
''' </summary>
Public Class GInfoListItem
  Private Const MyDomain As EGDDomain = EGDDomain.EGDDGInfoListItem

  Private mvarCompanyCode As GBasic.GBString
  Private mvarCode As GBasic.GBString
  Private mvarInfoList_Code As GBasic.GBString
  Private mvarStatus As Byte
  Private mvarLabel As GBasic.GBString

  Private mvarExternalRef As GBasic.GBString

  Public Property Label() As GBasic.GBString
    Get
      Label = mvarLabel
    End Get
    Set(ByVal Value As GBasic.GBString)
      mvarLabel = Value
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

  Public Property Code() As GBasic.GBString
    Get
      Code = mvarCode
    End Get
    Set(ByVal Value As GBasic.GBString)
      mvarCode = Value
    End Set
  End Property

  Public Property InfoList_Code() As GBasic.GBString
    Get
      InfoList_Code = mvarInfoList_Code
    End Get
    Set(ByVal Value As GBasic.GBString)
      mvarInfoList_Code = Value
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

  Public Property ExternalRef As GBasic.GBString
    Get
      ExternalRef = mvarExternalRef
    End Get
    Set(ByVal value As GBasic.GBString)
      mvarExternalRef = value
    End Set
  End Property


  Public Function AddNew(ByRef GCommit As Boolean) As Boolean

    ' ResetInfoListItemIsEmpty runs whenever validation passes, even if AddNewInfoListItem returns
    ' False.
    AddNew = ValidateAddNew()
    If AddNew Then
      AddNew = GGlobal.MMoreInfo.AddNewInfoListItem(Me, GCommit)
      GGlobal.GDI.ResetInfoListItemIsEmpty()
    End If

  End Function

  Public Function Delete(ByRef GCommit As Boolean) As Boolean

    ' ValidateDelete always returns True, so deletion is always attempted and the reset always
    ' follows, whatever the storage result.
    Delete = ValidateDelete()
    If Delete Then
      Delete = GGlobal.MMoreInfo.DeleteInfoListItem(Me, GCommit)
      GGlobal.GDI.ResetInfoListItemIsEmpty()
    End If

  End Function

  Public Function Update(ByRef GCommit As Boolean) As Boolean

    Update = ValidateUpdate()
    If Update Then
      Update = GGlobal.MMoreInfo.UpdateInfoListItem(Me, GCommit)
      GGlobal.GDI.ResetInfoListItemIsEmpty()
    End If

  End Function


  ''' <summary>
  ''' Restricts items to one list within one company. Each VBtoSQLEgal result is appended directly
  ''' after its column name, and FirstItemIsEmpty is passed as False.
  ''' </summary>
  Shared Function MakeItemList(CompanyCode As GBasic.GBString, _
                               InfoListCode As GBasic.GBString) As GBasic.GItemList

    Dim FirstItemIsEmpty As Boolean = False
    Return GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, _
            FirstItemIsEmpty, _
            "InfoListItem", _
                        "WHERE InfoList_Code" + InfoListCode.VBtoSQLEgal() + _
                        " AND CompanyCode" + CompanyCode.VBtoSQLEgal())

  End Function

  ''' <summary>
  ''' Filters on Company.ConfigCompanys rather than a single company code and orders rows by
  ''' company, then code. Company.IsOtherConfigSuppliers is forwarded to the list builder.
  ''' </summary>
  Shared Function MakeItemListWithoutCode(Company As GCompany, _
                                 InfoListCode As GBasic.GBString, WithSuppliers As Boolean) As GBasic.GItemList

    Dim SQLCommand As String

    SQLCommand = "SELECT CompanyCode,Code,Label"
    SQLCommand += " FROM InfoListItem"
    SQLCommand += " WHERE CompanyCode" + Company.ConfigCompanys.VBToSQLEgal
    SQLCommand += " AND InfoList_Code" + InfoListCode.VBtoSQLEgal()
    SQLCommand += " ORDER BY CompanyCode,Code"

    Return GBasic.GItemList.MakeListCodeAndCompany(GGlobal.MDB, True, Company.IsOtherConfigSuppliers, SQLCommand, _
               "Code", "CompanyCode", "Label", False, 5)

  End Function

  ''' <summary>
  ''' Members are numbered from 0 in declaration order and passed as error numbers, so reordering
  ''' changes the reported codes; EMandatoryInfo is the one raised for an empty Label.
  ''' </summary>
  Private Enum Error_Renamed
    EMandatoryCompanyCode
    EMandatoryCode
    EMandatoryInfo
    EMandatoryInfoList
  End Enum

  ''' <summary>
  ''' Checks company code, list code, item code and label in that order and records only the first
  ''' missing one, because each later check needs OK to still be True. And evaluates both operands,
  ''' so every wrapper must be non-Nothing even after an earlier failure.
  ''' </summary>
  Private Function Mandatory() As Boolean
    Dim OK As Boolean

    OK = True

    If mvarCompanyCode.Value = "" Then
      GGlobal.GDI.Error.Init(MMessage, CInt(EGDDomain.EGDDGInfoListItem), Error_Renamed.EMandatoryCompanyCode, _
      EErrorLevel.Fatal, "GInfoListItem", "Mandatory")
      OK = False
    End If

    If OK And mvarInfoList_Code.Value = "" Then
      GGlobal.GDI.Error.Init(MMessage, CInt(EGDDomain.EGDDGInfoListItem), Error_Renamed.EMandatoryInfoList, EErrorLevel.Fatal, _
                    "GInfoListItem", "Mandatory")
      OK = False
    End If

    If OK And mvarCode.Value = "" Then
      GGlobal.GDI.Error.Init(MMessage, CInt(EGDDomain.EGDDGInfoListItem), Error_Renamed.EMandatoryCode, EErrorLevel.Fatal, _
                    "GInfoListItem", "Mandatory")
      OK = False
    End If

    If OK And mvarLabel.Value = "" Then
      GGlobal.GDI.Error.Init(MMessage, CInt(EGDDomain.EGDDGInfoListItem), Error_Renamed.EMandatoryInfo, EErrorLevel.Fatal, _
                    "GInfoListItem", "Mandatory")
      OK = False
    End If

    Mandatory = OK

  End Function

  ''' <summary>
  ''' The item shows as its label wherever ToString is used.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return mvarLabel.Value
  End Function


  Private Function ValidateDelete() As Boolean
    Dim OK As Boolean

    OK = True

    Return OK

  End Function

  Private Function ValidateUpdate() As Boolean
    Dim OK As Boolean

    OK = Mandatory()

    Return OK

  End Function

  Private Function ValidateAddNew() As Boolean
    Dim OK As Boolean

    OK = Mandatory()

    Return OK

  End Function

  ''' <summary>
  ''' Assigns through .Value, so it must run after New has created the wrappers. It sets the four
  ''' text fields to empty and Status to 1, but leaves ExternalRef untouched.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()

    mvarCompanyCode.Value = ""
    mvarCode.Value = ""
    mvarInfoList_Code.Value = ""
    mvarLabel.Value = ""
    mvarStatus = 1

  End Sub

  Public Sub New()
    MyBase.New()

    mvarCompanyCode = New GBasic.GBString
    mvarCode = New GBasic.GBString
    mvarInfoList_Code = New GBasic.GBString
    mvarLabel = New GBasic.GBString
    mvarExternalRef = New GBasic.GBString
    Class_Initialize_Renamed()

  End Sub

  ' ===================================================
  '  Localization
  ' ===================================================

  Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean

    ' Removes the localized labels stored under this item's composite key. The third argument is
    ' 0, as in every other MLocalizedLabel call in this class, so the keys match.
    Return MLocalizedLabel.DeleteAll(CompanyCode, _
                                     GetLocalizedCode(Me), _
                                     0, _
                                     ELocalizationObjectType.EInfoListItem, _
                                     GCommit)

  End Function

  Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, _
                                       ByVal GCommit As Boolean) As Boolean

    ' Stores LabelView under the "InfoList_Code-Code" key, which is the same key
    ' FindInfoListItemLabel and FindAllLabels later query.
    Return MLocalizedLabel.AddNew(CompanyCode, _
                                  GetLocalizedCode(Me), _
                                  0, _
                                  LabelView, _
                                  ELocalizationObjectType.EInfoListItem, _
                                  GCommit)

  End Function


  Private Shared Function GetLocalizedCode(ByVal InfoListCode As String, _
                                           ByVal InfoListItemCode As String) As GBasic.GBString

    ' List "L1" and item "A7" give the key "L1-A7".
    Return New GBasic.GBString(InfoListCode & "-" & InfoListItemCode)

  End Function

  Friend Shared Sub LocalizedCodeToInfoListCode(ByVal LocalizedCode As String, _
                                                ByRef InfoListCode As String, _
                                                ByRef InfoListItemCode As String)

    ' Only a key that splits into exactly two parts is decoded. "L1-A-7" yields three parts, so
    ' both ByRef outputs keep what the caller passed in, and codes containing "-" cannot be
    ' recovered.
    Dim s As String() = LocalizedCode.Split("-"c)

    If s.Length = 2 Then
      InfoListCode = s(0)
      InfoListItemCode = s(1)
    End If

  End Sub

  Friend Shared Function GetLocalizedCode(ByVal InfoListItem As GInfoListItem) As GBasic.GBString

    ' Uses the item's current InfoList_Code and Code values, so changing either after labels are
    ' stored points the item at a different key.
    Return GetLocalizedCode(InfoListItem.InfoList_Code.Value, _
                            InfoListItem.Code.Value)

  End Function


  ' ---------------------------------------------------------
  '  FindBestLabel()
  '
  '  Find best label.
  ' ---------------------------------------------------------
  Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, _
                                       ByVal InfoListCode As GBasic.GBString, _
                                       ByVal Code As GBasic.GBString, _
                                       ByVal ExpectedLanguage As EListLanguage, _
                                       ByRef Label As GLabelView) As Boolean

    ' Serves only as the buffer that GDI.FindInfoListItem fills for the fallback.
    Dim InfoListItem As New GInfoListItem

    If FindBestLocalizedLabel(CompanyCode, _
                              InfoListCode, _
                              Code, _
                              ExpectedLanguage, _
                              Label) Then

      ' Exists in table InfoListItemDesc.
      Return True

    End If

    ' If localized label does not exist, then take the label in the 'InfoListItem'.
    If GDI.FindInfoListItem(CompanyCode, _
                            InfoListCode, _
                            Code, _
                            InfoListItem) Then

      ' Uses the item's own Label, tagged with the default language. Its fields are written here,
      ' so the caller must pass an existing GLabelView.
      Label.Label = InfoListItem.Label.Value
      Label.Language = GDI.DefaultLanguage
      Return True

    End If

    ' Reached only when no localized label exists in the requested or default language and no item
    ' is found.
    Return False

  End Function

  Public Shared Function FindBestLabel(ByVal InfoListItem As GInfoListItem, _
                                       ByVal ExpectedLanguage As EListLanguage) As GLabelView

    Dim Label As New GLabelView

    ' If exists in table InfoListItemDesc.
    If FindBestLocalizedLabel(InfoListItem.CompanyCode, _
                              InfoListItem.InfoList_Code, _
                              InfoListItem.Code, _
                              ExpectedLanguage, _
                              Label) Then

      Return Label

    End If

    ' This overload never returns Nothing; without a localized row, it returns the item's own
    ' Label tagged with the default language, even if that label is empty.
    Label.Label = InfoListItem.Label.Value
    Label.Language = GDI.DefaultLanguage

    Return Label

  End Function

  ' -------------------------------------------------------------------------------
  '  FindBestLocalizedLabel
  '
  '  Find best localized label.
  ' -------------------------------------------------------------------------------
  Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, _
                                                 ByVal InfoListCode As GBasic.GBString, _
                                                 ByVal Code As GBasic.GBString, _
                                                 ByVal ExpectedLanguage As EListLanguage, _
                                                 ByRef Label As GLabelView) As Boolean

    If FindInfoListItemLabel(CompanyCode, _
                             InfoListCode, _
                             Code, _
                             ExpectedLanguage, _
                             Label) Then

      Return True

    ElseIf ExpectedLanguage <> GDI.DefaultLanguage AndAlso _
       FindInfoListItemLabel(CompanyCode, _
                             InfoListCode, _
                             Code, _
                             GDI.DefaultLanguage, _
                             Label) Then

      ' The second lookup is skipped when the requested language already is the default.
      ' Requesting language X with default Y and no X row returns the Y row.
      Return True

    End If

    Return False

  End Function

  Public Shared Function FindInfoListItemLabel(ByVal CompanyCode As GBasic.GBString, _
                                               ByVal InfoListCode As GBasic.GBString, _
                                               ByVal Code As GBasic.GBString, _
                                               ByVal Language As EListLanguage, _
                                               ByRef Label As GLabelView) As Boolean

    Return MLocalizedLabel.Find(CompanyCode, _
                                GetLocalizedCode(InfoListCode.Value, Code.Value), _
                                0, _
                                Language, _
                                ELocalizationObjectType.EInfoListItem, _
                                Label)

  End Function

  ''' <summary>
  ''' Parameters come in the order CompanyCode, Code, InfoListCode, which is the reverse of
  ''' GetLocalizedCode's list-then-item order, so callers must pass the item code second.
  ''' </summary>
  Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, _
                                       ByVal Code As GBasic.GBString, _
                                       ByVal InfoListCode As GBasic.GBString) As GLabelView()

    Return MLocalizedLabel.FindAll(CompanyCode, _
                                   GetLocalizedCode(InfoListCode.Value, Code.Value), _
                                   0, _
                                   ELocalizationObjectType.EInfoListItem)

  End Function

End Class
