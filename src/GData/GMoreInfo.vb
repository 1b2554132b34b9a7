' Describes one configurable, typed information field (code, label, type, length and value limits,
' optional value list, visibility flags) and checks candidate values against it. Values are kept
' as text. The GetStringValue/GetValue pairs convert each supported type to and from that text.
' IsValidStringValue parses text by MIType, then hands it to the private IsValidValue overloads,
' which apply the supported range narrowed by MinValue, MaxValue, MinLength, MaxLength and RegExp.
' AddNew, Update and Delete run private checks that record errors in GGlobal.GDI.Error, and a
' failed check stops the GGlobal.MMoreInfo call. Labels come from localized labels first and fall
' back to the record's own Label.
Imports GBasic
Imports GData.GDeclaration

''' <summary>
''' The lookup key used throughout is CompanyCode plus Code: Find takes both, and ValidateVisible
''' and the localized label calls filter on both.
''' </summary>
Public Class GMoreInfo
  Private mvarUpdateDate As New GBDate
  Private mvarInsertDate As New GBDate
  Private mvarCompanyCode As New GBString
  Private mvarCode As New GBString
  Private mvarLabel As New GBString
  Private mvarInfoListCode As New GBString
  Private mvarInfoList_CompanyCode As New GBString
  Private mvarMinLength As Int16 = 0
  ''' <summary>
  ''' Takes the value of MAX_STORABLE_LENGTH when the instance is built; IsValidValue still caps it
  ''' at the current shared value, so a MaxLength of 200 acts as 128.
  ''' </summary>
  Private mvarMaxLength As Int16 = MAX_STORABLE_LENGTH
  Private mvarFormat As New GBString
  Private mvarRegExp As New GBString
  ''' <summary>
  ''' Defaults to True, so an EMITList field also accepts text that is not in its list, as long as
  ''' that text passes the length and RegExp checks.
  ''' </summary>
  Private mvarFreeEdit As New GBBoolean(True)
  Private mvarMultiLine As New GBBoolean(False)
  ''' <summary>
  ''' A new instance is a text field; Mandatory rejects EMITNone, so a type must be set before
  ''' AddNew or Update.
  ''' </summary>
  Private mvarMIType As GDeclaration.EMoreInfoType = GDeclaration.EMoreInfoType.EMITText
  Private mvarProcessType As GDeclaration.EMoreInfoProcess = GDeclaration.EMoreInfoProcess.EMIPNone
  Private mvarInfoSys As New GBBoolean(False)
  Private mvarVisible As New GBBoolean(True)
  Private mvarPersonalData As New GBBoolean(False)
  Private mvarDefaultValue As New GBString
  Private mvarMinValue As New GBString
  Private mvarMaxValue As New GBString
  Private mvarExternalRef As New GBString
  Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGMoreInfo
  ''' <summary>
  ''' CInt of these members is the error number passed to GDI.Error.Init, so reordering or inserting
  ''' members changes the reported codes.
  ''' </summary>
  Private Enum EError
    EMandatoryCompanyCode
    EMandatoryCode
    EMandatoryLabel
    EMandatoryMoreInfoType
    EValidateVisible
    EValidateDelete
  End Enum
  ''' <summary>
  ''' IsValidStringValue returns the first check that fails, so one status never reports several
  ''' failures at once.
  ''' </summary>
  Public Enum EMIValidationStatus
    OK
    InvalidCast
    ValueGreaterThanMax
    ValueLowerThanMin
    LenghtGreaterThanMax
    LengthLowerThanMin
    ValueNotMatchRegExp
    ValueNotInList
    ' A multi-line text where the field takes one line (044's mdiMoreInfo warns of it).
    MultiLine
  End Enum
  ''' <summary>
  ''' Shared and writable: it bounds every value in IsValidStringValue and IsValidValue for all
  ''' instances, and seeds mvarMaxLength for instances created afterwards.
  ''' </summary>
  Public Shared MAX_STORABLE_LENGTH As Int16 = 128

  ' ********************************
  ' Factory Method
  ' ********************************
  Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
    ' Builds the list through the shared default helper for the MoreInfo table, with no filter on
    ' Type.
    Return GGData.MakeDefaultItemList("MoreInfo", Company, WithSuppliers)
  End Function

  Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal Type As GDeclaration.EMoreInfoType) As GBasic.GItemList
    ' Appends to 'WHERE CompanyCode' the comparison produced by ConfigCodeToSQLEgal, then
    ' restricts Type to the enum's numeric value; for example, a Type whose value is 3 adds ' AND
    ' Type=3'.
    Return GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, Company.IsOtherConfigSuppliers, "MoreInfo", "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " AND Type=" & CInt(Type))
  End Function

  Public Shared Function MakeItemListAllCompanies() As GBasic.GItemList

    ' Passes no WHERE clause, so rows of every company are listed; the flag handed over is True
    ' only when more than one company exists.
    Return GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, GGlobal.GDI.NumberOfCompany > 1, "MoreInfo", Nothing)

  End Function

  Public Property PersonalData() As GBasic.GBBoolean
    Get
      ' Getters like this one hand out the stored wrapper object itself, so setting .Value on the
      ' result changes this record, as ValidateUpdate does with UpdateDate.
      Return mvarPersonalData
    End Get
    Set(ByVal Value As GBasic.GBBoolean)
      mvarPersonalData = Value
    End Set
  End Property

  Public Property ExternalRef() As GBasic.GBString
    Get
      Return mvarExternalRef
    End Get
    Set(ByVal Value As GBasic.GBString)
      mvarExternalRef = Value
    End Set
  End Property

  Public Property MIType() As GDeclaration.EMoreInfoType
    Get
      MIType = mvarMIType
    End Get
    Set(ByVal Value As GDeclaration.EMoreInfoType)
      mvarMIType = Value
    End Set
  End Property

  Public Property ProcessType() As GDeclaration.EMoreInfoProcess
    Get
      ProcessType = mvarProcessType
    End Get
    Set(ByVal Value As GDeclaration.EMoreInfoProcess)
      mvarProcessType = Value
    End Set
  End Property

  Public Property FreeEdit() As GBBoolean
    Get
      FreeEdit = mvarFreeEdit
    End Get
    Set(ByVal Value As GBBoolean)
      mvarFreeEdit = Value
    End Set
  End Property

  Public Property MultiLine() As GBBoolean
    Get
      MultiLine = mvarMultiLine
    End Get
    Set(ByVal Value As GBBoolean)
      mvarMultiLine = Value
    End Set
  End Property

  Public Property Format() As GBString
    Get
      Return mvarFormat
    End Get
    Set(ByVal Value As GBString)
      mvarFormat = Value
    End Set
  End Property

  Public Property RegExp() As GBString
    Get
      Return mvarRegExp
    End Get
    Set(ByVal Value As GBString)
      mvarRegExp = Value
    End Set
  End Property

  ''' <summary>
  ''' Not checked on assignment; at validation IsValidValue clamps MaxLength to MAX_STORABLE_LENGTH
  ''' and MinLength to at least 0.
  ''' </summary>
  Public Property MaxLength() As Int16
    Get
      MaxLength = mvarMaxLength
    End Get
    Set(ByVal Value As Int16)
      mvarMaxLength = Value
    End Set
  End Property

  Public Property MinLength() As Int16
    Get
      MinLength = mvarMinLength
    End Get
    Set(ByVal Value As Int16)
      mvarMinLength = Value
    End Set
  End Property

  ''' <summary>
  ''' Used with InfoList_CompanyCode to look up list items when MIType is EMITList.
  ''' </summary>
  Public Property InfoListCode() As GBasic.GBString
    Get
      InfoListCode = mvarInfoListCode
    End Get
    Set(ByVal Value As GBasic.GBString)
      mvarInfoListCode = Value
    End Set
  End Property

  ''' <summary>
  ''' When True, Delete is refused, and hiding the field through Update triggers the TextField usage
  ''' check.
  ''' </summary>
  Public Property InfoSys() As GBBoolean
    Get
      InfoSys = mvarInfoSys
    End Get
    Set(ByVal Value As GBBoolean)
      mvarInfoSys = Value
    End Set
  End Property

  Public Property Visible() As GBBoolean
    Get
      Visible = mvarVisible
    End Get
    Set(ByVal Value As GBBoolean)
      mvarVisible = Value
    End Set
  End Property

  Public Property DefaultValue() As GBasic.GBString
    Get
      DefaultValue = mvarDefaultValue
    End Get
    Set(ByVal Value As GBasic.GBString)
      mvarDefaultValue = Value
    End Set
  End Property

  ''' <summary>
  ''' Kept as text and parsed with the field's type at validation time; text that does not parse
  ''' leaves the supported bound in force.
  ''' </summary>
  Public Property MinValue() As GBasic.GBString
    Get
      Return mvarMinValue
    End Get
    Set(ByVal Value As GBString)
      mvarMinValue = Value
    End Set
  End Property

  Public Property MaxValue() As GBasic.GBString
    Get
      Return mvarMaxValue
    End Get
    Set(ByVal Value As GBString)
      mvarMaxValue = Value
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
      Return mvarInsertDate
    End Get
    Set(ByVal Value As GBDate)
      mvarInsertDate = Value
    End Set
  End Property

  Public Property UpdateDate() As GBDate
    Get
      Return mvarUpdateDate
    End Get
    Set(ByVal Value As GBDate)
      mvarUpdateDate = Value
    End Set
  End Property

  Public Property InfoList_CompanyCode() As GBasic.GBString
    Get
      Return mvarInfoList_CompanyCode
    End Get
    Set(ByVal Value As GBasic.GBString)
      mvarInfoList_CompanyCode = Value
    End Set
  End Property

#Region "MoreInfo Values Management"

  ''' <summary>
  ''' Gives the lowest accepted value of each numeric or date type as text, so the IsValidValue
  ''' overloads can parse it back with GetValue; every other type gets an empty string.
  ''' </summary>
  Public Shared Function GetSupportedMinValue(ByVal Type As GDeclaration.EMoreInfoType) As String
    Select Case Type
      Case EMoreInfoType.EMITInteger
        Return GetStringValue([Integer].MinValue)
      Case EMoreInfoType.EMITLong
        Return GetStringValue(Int64.MinValue)
      Case EMoreInfoType.EMITUlong
        Return GetStringValue(UInt64.MinValue)
      Case EMoreInfoType.EMITDate
        ' Formatted with the current culture's 'd' pattern; the matching GetValue parses with the
        ' current culture too, so the pair round-trips within one culture.
        Return GetStringValue(New DateTime(1753, 1, 1), Type)
      Case EMoreInfoType.EMITDateTime
        Return GetStringValue(New DateTime(1753, 1, 1, 0, 0, 0), Type)
      Case Else
        Return ""
    End Select

  End Function


  ''' <summary>
  ''' Mirror of GetSupportedMinValue; the 20-digit UInt64 maximum is read back unchanged by
  ''' UInt64.TryParse.
  ''' </summary>
  Public Shared Function GetSupportedMaxValue(ByVal Type As GDeclaration.EMoreInfoType) As String
    Select Case Type
      Case EMoreInfoType.EMITInteger
        Return GetStringValue(Int32.MaxValue)
      Case EMoreInfoType.EMITLong
        Return GetStringValue(Int64.MaxValue)
      Case EMoreInfoType.EMITUlong
        Return GetStringValue(UInt64.MaxValue)
      Case EMoreInfoType.EMITDate
        Return GetStringValue(New DateTime(9998, 12, 31), Type)
      Case EMoreInfoType.EMITDateTime
        Return GetStringValue(New DateTime(9998, 12, 31, 0, 0, 0), Type)
      Case Else
        Return ""
    End Select

  End Function


  ''' <summary>
  ''' For example, an EMITInteger field with MinValue '10' turns '5' into 5 and returns
  ''' ValueLowerThanMin, while 'abc' returns InvalidCast before any range check.
  ''' </summary>
  Public Function IsValidStringValue(ByVal value As String) As EMIValidationStatus
    ' This runs before any type-specific check, so a 129-character value reports
    ' LenghtGreaterThanMax even for numeric or list fields.
    If value.Length > MAX_STORABLE_LENGTH Then
      Return EMIValidationStatus.LenghtGreaterThanMax
    End If
    Select Case MIType
      Case EMoreInfoType.EMITList ' only values in the specified list
        Dim myItem As New GInfoListItem
        ' When the value is found as a list item, this Case ends without a Return and the method
        ' reaches OK at the end, with no length or RegExp check.
        If Not GGlobal.GDI.FindInfoListItem(InfoList_CompanyCode, InfoListCode, New GBString(value), myItem) Then
          ' Values missing from the list are accepted only as free text, going through the same
          ' length and RegExp checks as EMITText.
          If FreeEdit.Value Then
            Return IsValidValue(value)
          Else
            Return EMIValidationStatus.ValueNotInList
          End If
        End If
      ' Only the exact strings '0' and '1' are valid booleans; no range check follows.
      Case EMoreInfoType.EMITBoolean
        Dim dummyValue As Boolean
        If Not GetValue(value, dummyValue) Then
          Return EMIValidationStatus.InvalidCast
        End If
      Case EMoreInfoType.EMITText
        Return IsValidValue(value)
      Case EMoreInfoType.EMITDate
        Dim dummyValue As Date
        ' GetValue for EMITDate drops the time part, so the range check compares whole days.
        If Not GetValue(value, MIType, dummyValue) Then
          Return EMIValidationStatus.InvalidCast
        Else
          Return IsValidValue(dummyValue, MIType)
        End If
      Case EMoreInfoType.EMITDateTime
        Dim dummyValue As Date
        If Not GetValue(value, MIType, dummyValue) Then
          Return EMIValidationStatus.InvalidCast
        Else
          Return IsValidValue(dummyValue, MIType)
        End If
      Case EMoreInfoType.EMITInteger
        Dim dummyValue As Integer
        If Not GetValue(value, dummyValue) Then
          Return EMIValidationStatus.InvalidCast
        Else
          Return IsValidValue(dummyValue)
        End If
      Case EMoreInfoType.EMITLong
        Dim dummyValue As Long
        If Not GetValue(value, dummyValue) Then
          Return EMIValidationStatus.InvalidCast
        Else
          Return IsValidValue(dummyValue)
        End If
      Case EMoreInfoType.EMITUlong
        Dim dummyValue As ULong
        If Not GetValue(value, dummyValue) Then
          Return EMIValidationStatus.InvalidCast
        Else
          Return IsValidValue(dummyValue)
        End If
    End Select

    ' Reached by list values found in the list, by valid booleans, and by any MIType not handled
    ' above, such as EMITNone.
    Return EMIValidationStatus.OK
  End Function

  ''' <summary>
  ''' Checks length against MinLength..MaxLength clamped to 0..MAX_STORABLE_LENGTH, then RegExp; for
  ''' example, MinLength -5 and MaxLength 200 act as 0 and 128.
  ''' </summary>
  Private Function IsValidValue(ByVal value As String) As EMIValidationStatus
    Dim MinL As Int16 = Math.Max(MinLength, 0S)
    Dim MaxL As Int16 = Math.Min(MaxLength, MAX_STORABLE_LENGTH)
    Dim valueLength% = value.Length
    If value.Length > MaxL Then
      Return EMIValidationStatus.LenghtGreaterThanMax
    ElseIf value.Length < MinL Then
      Return EMIValidationStatus.LengthLowerThanMin
    End If
    ' An empty RegExp skips this check. IsMatch is not anchored, so the pattern '[0-9]' accepts
    ' 'a1b'; a rule over the whole value needs ^ and $ in RegExp.
    If Not String.IsNullOrEmpty(RegExp.Value) Then
      Try
        ' The pattern is rebuilt from RegExp on every call.
        Dim myRegExp As New System.Text.RegularExpressions.Regex(RegExp.Value)
        If Not myRegExp.IsMatch(value) Then
          Return EMIValidationStatus.ValueNotMatchRegExp
        End If
      Catch ex As Exception
        ' invalid regular expression, fail safe: validation ok.
      End Try
    End If
    Return EMIValidationStatus.OK
  End Function

  ''' <summary>
  ''' Any type other than EMITDate or EMITDateTime returns InvalidCast without looking at value.
  ''' </summary>
  Private Function IsValidValue(ByVal value As Date, ByVal type As GDeclaration.EMoreInfoType) As EMIValidationStatus
    Dim minValue As Date, maxValue As Date
    Select Case type
      Case EMoreInfoType.EMITDate, EMoreInfoType.EMITDateTime
        ' Starts from the supported range, parsed back from its own formatted text.
        GetValue(GetSupportedMinValue(type), type, minValue)
        GetValue(GetSupportedMaxValue(type), type, maxValue)
      Case Else
        Return EMIValidationStatus.InvalidCast
    End Select
    Dim myValue As Date
    ' A field MinValue earlier than the supported minimum is ignored, and one that fails to parse
    ' leaves the supported minimum; MaxValue below is treated the same way against the supported
    ' maximum.
    If GetValue(Me.MinValue.Value, type, myValue) Then
      If myValue >= minValue Then
        minValue = myValue
      End If
    End If

    If GetValue(Me.MaxValue.Value, type, myValue) Then
      If myValue <= maxValue Then
        maxValue = myValue
      End If
    End If

    ' Max is tested before min, so when MinValue is above MaxValue a value between the two reports
    ' ValueGreaterThanMax.
    If value > maxValue Then
      Return EMIValidationStatus.ValueGreaterThanMax
    ElseIf value < minValue Then
      Return EMIValidationStatus.ValueLowerThanMin
    End If
    Return EMIValidationStatus.OK
  End Function

  ''' <summary>
  ''' Unlike the date overload, a parseable MinValue or MaxValue replaces the bound outright;
  ''' MinValue '10' with an empty MaxValue gives 10..Int32.MaxValue, so 5 returns ValueLowerThanMin.
  ''' </summary>
  Private Function IsValidValue(ByVal value As Int32) As EMIValidationStatus
    Dim minValue As Int32
    GetValue(GetSupportedMinValue(EMoreInfoType.EMITInteger), minValue)
    Dim MaxValue As Int32
    GetValue(GetSupportedMaxValue(EMoreInfoType.EMITInteger), MaxValue)

    Dim myValue As Int32
    ' myValue is reused for both parses; the MaxValue parse overwrites it only after minValue has
    ' already been copied.
    If GetValue(Me.MinValue.Value, myValue) Then
      minValue = myValue
    End If
    If GetValue(Me.MaxValue.Value, myValue) Then
      MaxValue = myValue
    End If
    If value > MaxValue Then
      Return EMIValidationStatus.ValueGreaterThanMax
    ElseIf value < minValue Then
      Return EMIValidationStatus.ValueLowerThanMin
    End If
    Return EMIValidationStatus.OK
  End Function

  ''' <summary>
  ''' Same rules as the Int32 overload, over the Int64 range.
  ''' </summary>
  Private Function IsValidValue(ByVal value As Int64) As EMIValidationStatus
    Dim minValue As Int64
    GetValue(GetSupportedMinValue(EMoreInfoType.EMITLong), minValue)
    Dim MaxValue As Int64
    GetValue(GetSupportedMaxValue(EMoreInfoType.EMITLong), MaxValue)

    Dim myValue As Int64
    If GetValue(Me.MinValue.Value, myValue) Then
      minValue = myValue
    End If
    If GetValue(Me.MaxValue.Value, myValue) Then
      MaxValue = myValue
    End If
    If value > MaxValue Then
      Return EMIValidationStatus.ValueGreaterThanMax
    ElseIf value < minValue Then
      Return EMIValidationStatus.ValueLowerThanMin
    End If
    Return EMIValidationStatus.OK
  End Function

  ''' <summary>
  ''' Same rules over UInt64; a negative MinValue text fails to parse, so the minimum stays 0.
  ''' </summary>
  Private Function IsValidValue(ByVal value As ULong) As EMIValidationStatus
    Dim minValue As UInt64
    GetValue(GetSupportedMinValue(EMoreInfoType.EMITUlong), minValue)
    Dim MaxValue As UInt64
    GetValue(GetSupportedMaxValue(EMoreInfoType.EMITUlong), MaxValue)

    Dim myValue As UInt64
    If GetValue(Me.MinValue.Value, myValue) Then
      minValue = myValue
    End If
    If GetValue(Me.MaxValue.Value, myValue) Then
      MaxValue = myValue
    End If
    If value > MaxValue Then
      Return EMIValidationStatus.ValueGreaterThanMax
    ElseIf value < minValue Then
      Return EMIValidationStatus.ValueLowerThanMin
    End If
    Return EMIValidationStatus.OK
  End Function

  ''' <summary>
  ''' Storage form of booleans; the Boolean GetValue reads back only '0' and '1'.
  ''' </summary>
  Public Shared Function GetStringValue(ByVal value As Boolean) As String
    If value Then Return "1" Else Return "0"
  End Function
  ''' <summary>
  ''' Date uses the short date pattern 'd' and DateTime the general pattern 'G', both of the current
  ''' culture; any other type gives an empty string.
  ''' </summary>
  Public Shared Function GetStringValue(ByVal value As Date, ByVal type As GDeclaration.EMoreInfoType) As String
    Select Case type
      Case EMoreInfoType.EMITDate
        Return value.ToString("d")
      Case EMoreInfoType.EMITDateTime
        Return value.ToString("G")
      Case Else
        Return ""
    End Select
  End Function
  Public Shared Function GetStringValue(ByVal value As Int32) As String
    Return value.ToString
  End Function
  Public Shared Function GetStringValue(ByVal value As Int64) As String
    Return value.ToString
  End Function
  Public Shared Function GetStringValue(ByVal value As UInt64) As String
    Return value.ToString
  End Function
  Public Shared Function GetStringValue(ByVal value As String) As String
    Return value.ToString
  End Function

  ''' <summary>
  ''' Each GetValue returns whether parsing succeeded and writes the result through value; this one
  ''' leaves value unchanged on failure, while the TryParse-based ones set it to 0.
  ''' </summary>
  Public Shared Function GetValue(ByVal stringValue As String, ByRef value As Boolean) As Boolean
    Select Case stringValue
      Case "0" : value = False : Return True
      Case "1" : value = True : Return True
      Case Else : Return False
    End Select
  End Function
  Public Shared Function GetValue(ByVal stringValue As String, ByRef value As Int32) As Boolean
    Return Int32.TryParse(stringValue, value)
  End Function
  Public Shared Function GetValue(ByVal stringValue As String, ByRef value As Int64) As Boolean
    Return Int64.TryParse(stringValue, value)
  End Function
  Public Shared Function GetValue(ByVal stringValue As String, ByRef value As UInt64) As Boolean
    Return UInt64.TryParse(stringValue, value)
  End Function
  ''' <summary>
  ''' Parses with the current culture, the same one GetStringValue formats with; for EMITDate any
  ''' time of day is dropped, keeping year, month and day, and other types return False.
  ''' </summary>
  Public Shared Function GetValue(ByVal stringValue As String, ByVal type As GDeclaration.EMoreInfoType, ByRef value As Date) As Boolean
    Select Case type
      Case EMoreInfoType.EMITDate
        Dim result As Boolean = Date.TryParse(stringValue, value)
        If result Then value = New Date(value.Year, value.Month, value.Day)
        Return result
      Case EMoreInfoType.EMITDateTime
        Return Date.TryParse(stringValue, value)
      Case Else
        Return False
    End Select
  End Function

#End Region

  ''' <summary>
  ''' Mandatory runs first, and only if it passes is the record written by MMoreInfo.AddNewMoreInfo,
  ''' with GCommit passed through unchanged.
  ''' </summary>
  Public Function AddNew(ByVal GCommit As Boolean) As Boolean

    ' With all benefits of database consistency checking

    AddNew = ValidateAddNew()

    If AddNew Then AddNew = GGlobal.MMoreInfo.AddNewMoreInfo(Me, GCommit)

  End Function

  ''' <summary>
  ''' Loads this instance through MMoreInfo.FindMoreInfo and returns that call's result.
  ''' </summary>
  Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean

    ' With benefits of database consistency checking

    Find = GGlobal.MMoreInfo.FindMoreInfo(CompanyCode, Code, Me)

  End Function
  ''' <summary>
  ''' Returns a collection filled by MMoreInfo instead of loading this instance.
  ''' </summary>
  Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GMoreInfo)
    Return GGlobal.MMoreInfo.FindMoreInfoByExternalRef(ExternalRef)
  End Function

  Public Shared Function FindByDTAKey(ByVal DTA_Key As GBString) As GGenericCollection(Of GMoreInfo)
    Return GGlobal.MMoreInfo.FindMoreInfoByDTAKey(DTA_Key)
  End Function

  ' With all benefits of database consistency checking

  <Obsolete()> _
  Public Function FindFirst(ByVal CompanyCode As GBString) As Boolean
    ' Behaves like the two-argument overload with WithCompanySuppliers set to True.
    FindFirst = GGlobal.GDI.FindFirstMoreInfo(CompanyCode, True, Me)
  End Function

  Public Function FindFirst(ByVal CompanyCode As GBString, ByVal WithCompanySuppliers As Boolean) As Boolean
    FindFirst = GGlobal.GDI.FindFirstMoreInfo(CompanyCode, WithCompanySuppliers, Me)
  End Function

  Public Function FindNext() As Boolean

    FindNext = GGlobal.MMoreInfo.FindNext(Me)

  End Function

  Public Function Delete(ByVal GCommit As Boolean) As Boolean

    ' Refused, with EValidateDelete recorded, whenever InfoSys is set; otherwise MMoreInfo deletes
    ' the record.
    Delete = ValidateDelete()

    If Delete Then Delete = GGlobal.MMoreInfo.DeleteMoreInfo(Me, GCommit)

  End Function

  Public Function Update(ByVal GCommit As Boolean) As Boolean

    ' ValidateUpdate stamps UpdateDate with Now as soon as Mandatory passes, before the visibility
    ' check, so the in-memory date changes even if the update is then refused.
    Update = ValidateUpdate()

    If Update Then
      ' The TextField usage query runs only when a field with InfoSys set is being hidden; fields
      ' without InfoSys can be hidden with no query.
      If Me.InfoSys.Value And Not Me.Visible.Value Then

        Update = ValidateVisible()

      End If
    End If

    If Update Then Update = GGlobal.MMoreInfo.UpdateMoreInfo(Me, GCommit)

  End Function

  Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
    ' Removes every localized label stored for this CompanyCode and Code under the EMoreInfo
    ' object type.
    Return MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, ELocalizationObjectType.EMoreInfo, GCommit)
  End Function

  Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
    Return MLocalizedLabel.AddNew(CompanyCode, Code, 0, LabelView, GDeclaration.ELocalizationObjectType.EMoreInfo, GCommit)
  End Function
#Region "Validation"

  Private Function ValidateDelete() As Boolean

    ValidateDelete = True

    If mvarInfoSys.Value Then
      With GGlobal.GDI.Error
        .Init(GGlobal.MMessage, EGDDomain.EGDDGMoreInfo, CInt(EError.EValidateDelete), GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfo", "ValidateDelete")
      End With
      ValidateDelete = False
    End If

  End Function

  Private Function ValidateUpdate() As Boolean

    ValidateUpdate = Mandatory()

    If ValidateUpdate Then UpdateDate.Value = Now

  End Function

  Private Function ValidateAddNew() As Boolean

    ValidateAddNew = Mandatory()

  End Function

  ''' <summary>
  ''' Checks CompanyCode, Code, Label and MIType in that order; each later test requires Mandatory
  ''' to still be True, so only the first missing item is recorded in GDI.Error.
  ''' </summary>
  Private Function Mandatory() As Boolean

    Mandatory = True

    If mvarCompanyCode.Value = "" Then
      With GGlobal.GDI.Error
        .Init(GGlobal.MMessage, EGDDomain.EGDDGMoreInfo, CInt(EError.EMandatoryCompanyCode), GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfo", "Mandatory")
      End With
      Mandatory = False
    End If
    If Mandatory And mvarCode.Value = "" Then
      With GGlobal.GDI.Error
        .Init(GGlobal.MMessage, EGDDomain.EGDDGMoreInfo, CInt(EError.EMandatoryCode), GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfo", "Mandatory")
      End With
      Mandatory = False
    End If
    If Mandatory And mvarLabel.Value = "" Then
      With GGlobal.GDI.Error
        .Init(GGlobal.MMessage, EGDDomain.EGDDGMoreInfo, CInt(EError.EMandatoryLabel), GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfo", "Mandatory")
      End With
      Mandatory = False
    End If
    If Mandatory And mvarMIType = GDeclaration.EMoreInfoType.EMITNone Then
      With GGlobal.GDI.Error
        .Init(GGlobal.MMessage, EGDDomain.EGDDGMoreInfo, CInt(EError.EMandatoryMoreInfoType), GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfo", "Mandatory")
      End With
      Mandatory = False
    End If

  End Function

  ' Validate that MoreInfo can be set Unvisible
  Private Function ValidateVisible() As Boolean
    ' Looks for TextField rows that point at this field through MoreInfo_CompanyCode and
    ' MoreInfo_Code; any such row blocks hiding it.
    Dim SQLcmd As String
    Dim rdoResultSet As GMDBResultSet = Nothing
    Dim HowMany As Integer
    Dim rdoCompanyCode As New GBasic.GBString
    Dim rdoPrintingFormatCode As New GBasic.GBString
    Dim isOK As Boolean = True

    SQLcmd = "SELECT CompanyCode,PrintingFormat_Code"
    SQLcmd = SQLcmd & " FROM TextField"
    SQLcmd = SQLcmd & " WHERE MoreInfo_CompanyCode" & mvarCompanyCode.VBtoSQLEgal
    SQLcmd = SQLcmd & " AND MoreInfo_Code" & mvarCode.VBtoSQLEgal

    ' When the query itself fails, isOK stays False and the update is refused, even though no
    ' usage was found.
    isOK = GGlobal.MDB.ExecuteQueryWithResult(SQLcmd, rdoResultSet, HowMany)

    If isOK Then
      ' HowMany is used as a Boolean, so any non-zero row count means the field is in use; only
      ' the current row's company and printing format codes go into the error text, for example
      ' 'C1 PF2'.
      If HowMany Then
        rdoCompanyCode.SQLToVB(rdoResultSet.rdoColumns("CompanyCode").Value)
        rdoPrintingFormatCode.SQLToVB(rdoResultSet.rdoColumns("PrintingFormat_Code").Value)
        With GGlobal.GDI.Error
          .Init(GGlobal.MMessage, EGDDomain.EGDDGMoreInfo, CInt(EError.EValidateVisible), GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfo", "ValidateVisible", rdoCompanyCode.Value & " " & rdoPrintingFormatCode.Value)
        End With
        Return False
      End If
      isOK = True
    End If

    Return isOK

  End Function

#End Region

#Region "MoreInfo Labels"
  ''' <summary>
  ''' Tries the localized label in ExpectedLanguage, then in the default language, then the record's
  ''' own Label loaded through GDI.FindMoreInfo and tagged with the default language; returns False
  ''' only when all three fail.
  ''' </summary>
  Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
    Dim MoreInfo As New GMoreInfo
    If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
      Return True
    ElseIf GGlobal.GDI.FindMoreInfo(CompanyCode, Code, MoreInfo) Then
      ' Label is written through here, so the caller must pass an existing GLabelView.
      Label.Label = MoreInfo.Label.Value
      Label.Language = GGlobal.GDI.DefaultLanguage
      Return True
    Else
      Return False
    End If
  End Function
  ''' <summary>
  ''' Same fallback as the other overload, but uses the given instance instead of loading it, so it
  ''' always returns a GLabelView, whose Label may be empty.
  ''' </summary>
  Public Shared Function FindBestLabel(ByVal MoreInfo As GMoreInfo, ByVal ExpectedLanguage As EListLanguage) As GLabelView
    Dim Label As New GLabelView
    If Not FindBestLocalizedLabel(MoreInfo.CompanyCode, MoreInfo.Code, ExpectedLanguage, Label) Then
      Label.Label = MoreInfo.Label.Value
      Label.Language = GGlobal.GDI.DefaultLanguage

    End If
    Return Label
  End Function
  Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
    If FindMoreInfoLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
      Return True
    ElseIf Not (ExpectedLanguage = GGlobal.GDI.DefaultLanguage) AndAlso FindMoreInfoLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
      Return True
    Else
      Return False
    End If
  End Function
  Public Shared Function FindMoreInfoLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Language As EListLanguage, ByRef Label As GLabelView) As Boolean
    Return MLocalizedLabel.Find(CompanyCode, Code, 0, Language, ELocalizationObjectType.EMoreInfo, Label)
  End Function
  ''' <summary>
  ''' Returns, as an array from MLocalizedLabel.FindAll, every label stored for this company and
  ''' code.
  ''' </summary>
  Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GLabelView()
    Return MLocalizedLabel.FindAll(CompanyCode, Code, 0, ELocalizationObjectType.EMoreInfo)
  End Function


#End Region

End Class
