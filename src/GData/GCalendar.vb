' Holds one planning calendar and carries its validation, storage and period lookups, all of which
' go through MPlanning. State lives in private backing fields behind properties. The getters hand
' out the stored GBString and GBDate objects themselves, so changing a returned object's Value
' changes the calendar. Write methods validate first and reach MPlanning only when validation
' returns True, passing GCommit through. Lookups and DeleteAllPeriodTypes skip validation and
' return MPlanning's answer directly.
Imports GBasic

Public Class GCalendar

    Private mvarUpdateDate As New GBDate
    Private mvarInsertDate As New GBDate
    Private mvarCompanyCode As New GBString
    Private mvarCode As New GBString
    Private mvarLabel As New GBString
    Private mvarStatus As Byte
    Private mvarCType As GDeclaration.ECalendarType
    Private mvarPeriodType_Code As New GBString
    Private mvarExternalRef As New GBString
    ''' <summary>
    ''' EMandatoryCompanyCode to EMandatoryType take 0 to 3 by position. EValidateDeleteBed is
    ''' pinned to 7, so any member added after it would continue from 8.
    ''' </summary>
    Private Enum Error_Renamed

        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryType

        EValidateDeleteBed = 7
    End Enum

    ''' <summary>
    ''' Builds the list query by string concatenation. The company clause comes from
    ''' ConfigCodeToSQLEgal(True), appended right after the column name, and the type enters as its
    ''' number, so a type whose value is 2 gives AND Type=2. Rows come back ordered by Code then
    ''' CompanyCode, and the three column names tell GGData.MakeItemList which columns to read.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal Type As GDeclaration.ECalendarType) As GBasic.GItemList

        Dim Query As String

        Query = " SELECT Code, CompanyCode, Label"
        Query = Query + " FROM Calendar"
        Query = Query + " WHERE CompanyCode" + Company.ConfigCodeToSQLEgal(True)
        Query = Query + " AND Type=" + CStr(Type)
        Query = Query + " ORDER BY Code,CompanyCode"

        MakeItemList = GGData.MakeItemList(True, Company.IsOtherConfigSuppliers, Query, "Code", "CompanyCode", "Label")

    End Function

    ''' <summary>
    ''' Setters swap the whole object, so a reference taken earlier from a getter no longer belongs
    ''' to this calendar.
    ''' </summary>
    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property PeriodType_Code() As GBasic.GBString
        Get
            PeriodType_Code = mvarPeriodType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPeriodType_Code = Value
        End Set
    End Property

    Public Property [CType]() As GDeclaration.ECalendarType
        Get
            [CType] = mvarCType
        End Get
        Set(ByVal Value As GDeclaration.ECalendarType)
            mvarCType = Value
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
    ''' Only the type match is checked; neither calendar goes through Mandatory before
    ''' MPlanning.CopyPeriods receives both.
    ''' </summary>
    Public Function CopyPeriods(ByRef CopyCalendar As GCalendar, ByRef GCommit As Boolean) As Boolean

        Dim LCancel As Boolean

        LCancel = ValidateCopyPeriods(CopyCalendar)
        If LCancel Then
            LCancel = MPlanning.CopyPeriods(Me, CopyCalendar, GCommit)
        End If

        CopyPeriods = LCancel

    End Function

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean

        Dim LCancel As Boolean

        ' AddNew checks the required codes only and sets neither InsertDate nor UpdateDate here.
        LCancel = ValidateAddNew()
        If LCancel Then
            LCancel = MPlanning.AddNewCalendar(Me, GCommit)
        End If

        AddNew = LCancel

    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim LCancel As Boolean

        ' ValidateDelete always returns True, so nothing local blocks a delete.
        LCancel = ValidateDelete()
        If LCancel Then
            LCancel = MPlanning.DeleteCalendar(Me, GCommit)
        End If

        Delete = LCancel
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean

        Dim LCancel As Boolean

        LCancel = ValidateUpdate()
        If LCancel Then
            LCancel = MPlanning.UpdateCalendar(Me, GCommit)
        End If

        Update = LCancel

    End Function

    ''' <summary>
    ''' Shared lookup that needs no instance; the collection comes straight from
    ''' MPlanning.FindCalendarByExternalRef.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GCalendar)

        FindByExternalRef = MPlanning.FindCalendarByExternalRef(ExternalRef)

    End Function

    Public Function DeleteAllPeriodTypes(ByRef GCommit As Boolean) As Boolean

        DeleteAllPeriodTypes = MPlanning.DeleteAllPeriodTypes(Me, GCommit)

    End Function

    ''' <summary>
    ''' PeriodType is passed by reference, so MPlanning.FindPeriodTypeWithDate can set it for
    ''' DateValidity; the Boolean that call returns is passed back unchanged.
    ''' </summary>
    Public Function FindPeriodType(ByRef DateValidity As GBDate, ByRef PeriodType As GPeriodType) As Boolean

        FindPeriodType = MPlanning.FindPeriodTypeWithDate(Me, DateValidity, PeriodType)

    End Function

    ''' <summary>
    ''' NbUnit, Prorata and Interval go by reference along with PeriodType, so
    ''' MPlanning.FindProrataPeriodTypeWithDate can set any of them.
    ''' </summary>
    Public Function FindProrataPeriodType(ByRef StartDate As GBDate, ByRef PeriodType As GPeriodType, ByRef NbUnit As Short, ByRef Prorata As Short, ByRef Interval As String) As Boolean

        FindProrataPeriodType = MPlanning.FindProrataPeriodTypeWithDate(Me, StartDate, PeriodType, NbUnit, Prorata, Interval)

    End Function

    ''' <summary>
    ''' Returns True when all required data is present. Checks run CompanyCode, Code, Label, then
    ''' type, and the first failure turns off the rest, so each call raises at most one error. A
    ''' calendar with an empty Code and CType ECATNone reports only EMandatoryCode.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Dim LCancel As Boolean

        LCancel = True

        If mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCalendar, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            LCancel = False
        End If
        If LCancel And mvarCode.Value = "" Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCalendar, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            LCancel = False
        End If
        If LCancel And mvarLabel.Value = "" Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCalendar, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            LCancel = False
        End If

        If LCancel And mvarCType = GDeclaration.ECalendarType.ECATNone Then
            GDI.Error.Init(MMessage, EGDDomain.EGDDGCalendar, Error_Renamed.EMandatoryType, GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            LCancel = False
        End If

        Mandatory = LCancel

    End Function

    Private Function ValidateDelete() As Boolean
        Dim LCancel As Boolean

        LCancel = True

        ValidateDelete = LCancel
    End Function

    Private Function ValidateCopyPeriods(ByRef CopyCalendar As GCalendar) As Boolean

        Dim LCancel As Boolean

        LCancel = True

        ' CopyPeriods is refused when the source calendar's type differs from this one's. The
        ' error is raised as plain text rather than as an enum code.
        If CopyCalendar.CType <> mvarCType Then
            GDI.Error.InitWithString("Calendar types are different", GBasic.GDeclaration.EErrorLevel.ELError, "GCalendar", "Mandatory")
            LCancel = False
        End If

        ValidateCopyPeriods = LCancel

    End Function

    Private Function ValidateUpdate() As Boolean

        Dim LCancel As Boolean

        LCancel = Mandatory()

        ' UpdateDate is stamped before MPlanning.UpdateCalendar runs, so the new time is already
        ' on the object when that call receives it. It stays there even if the call returns False.
        If LCancel Then
            UpdateDate.Value = Now
        End If

        ValidateUpdate = LCancel

    End Function

    Private Function ValidateAddNew() As Boolean

        Dim LCancel As Boolean

        LCancel = Mandatory()

        ValidateAddNew = LCancel

    End Function

End Class
