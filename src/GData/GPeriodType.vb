' Represents a period type tied to one company calendar, validates it, and delegates storage,
' deletion and period enumeration to GGlobal.MPlanning. Insert and update require the mandatory
' fields and then a calendar check, while delete runs the calendar check alone. ValidateCalendar
' looks the calendar up by company, code and type and rejects activity and sale calendars.
' FindFirstPeriod and FindNextPeriod work as a cursor pair, and MakeItemList builds a filtered
' pick list.
Option Strict Off
Option Explicit On

Public Class GPeriodType
	Private mvarCompanyCode As GBasic.GBString
	'Sous-ensemble du dictionnaire
	
	'UPGRADE_NOTE: Error_Renamed étant une instruction, le membre a été renommé. Cliquez ici pour en savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	Private Enum Error_Renamed
		EMandatoryCompanyCode
		EMandatoryCode
		EMandatoryLabel
		EMandatoryCalendarCode
		EPeriodTypeImpossible
		''' <summary>
		''' Members 0 to 4 are numbered implicitly and this member is fixed at 6. These numbers are
		''' what Error.Init receives.
		''' </summary>
		EValidateDeleteBed = 6
	End Enum
	
	
	Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPeriodType
	
	
	Private mvarCode As GBasic.GBString
	Private mvarLabel As GBasic.GBString
	Private mvarCalendar_Code As GBasic.GBString
    Private mvarCalendar_Type As GDeclaration.ECalendarType
	Private mvarExternalRef As GBasic.GBString

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarExternalRef = value
        End Set
    End Property

    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property


    Public Property Calendar_Type() As GDeclaration.ECalendarType
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GDeclaration.ECalendarType)
            mvarCalendar_Type = Value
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


    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew = True Then
            AddNew = GGlobal.MPlanning.AddNewPeriodType(Me, GCommit)
        End If
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete()
        If Delete = True Then
            Delete = GGlobal.MPlanning.DeletePeriodType(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Goes straight to MPlanning.DeleteAllPeriod without validating this period type.
    ''' </summary>
    Public Function DeleteAllPeriod(ByRef GCommit As Boolean) As Boolean
		DeleteAllPeriod = GGlobal.MPlanning.DeleteAllPeriod(Me, GCommit)
	End Function
	
	
	Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GPeriodType)
		FindByExternalRef = GGlobal.MPlanning.FindPeriodTypeByExternalRef(ExternalRef)
	End Function
	
	
	''' <summary>
	''' Builds only the WHERE clause, with VBtoSQLEgal supplying each code comparison. CStr turns
	''' the enum into its numeric text, so a calendar type with value 2 gives "Calendar_Type=2".
	''' </summary>
	Public Shared Function MakeItemList(ByVal CompanyCode As GBasic.GBString, ByVal CalendarCode As GBasic.GBString, ByVal CalendarType As GDeclaration.ECalendarType) As GBasic.GItemList
		Dim WText As String
		WText = "WHERE Calendar_Code" & CalendarCode.VBtoSQLEgal
		WText = WText & " AND Calendar_Type=" & CStr(CalendarType)
		WText = WText & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
		MakeItemList = GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, False, "PeriodType", WText)
	End Function
	
	
	Public Function FindFirstPeriod(ByRef Period As GPeriod) As Boolean
		FindFirstPeriod = GGlobal.MPlanning.FindFirstPeriod(Me, Period)
	End Function
	
	
	''' <summary>
	''' Receives no period type, so it carries on from the enumeration started by FindFirstPeriod;
	''' call that method first.
	''' </summary>
	Public Function FindNextPeriod(ByRef Period As GPeriod) As Boolean
		FindNextPeriod = GGlobal.MPlanning.FindNextPeriod(Period)
	End Function
	
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		Update = ValidateUpdate()
		If Update = True Then
			Update = GGlobal.MPlanning.UpdatePeriodType(Me, GCommit)
		End If
	End Function
	
	
	''' <summary>
	''' Checks company code, code, label and calendar code in that order, and reports only the first
	''' missing field.
	''' </summary>
	Private Function Mandatory() As Boolean
		Dim ok As Boolean
		
		ok = True
		If mvarCompanyCode.Value = "" Then 
			GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriodType, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriodType", "Mandatory", "", "", 0, "")
			ok = False
		End If
		If ok And mvarCode.Value = "" Then 
			GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriodType, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriodType", "Mandatory", "", "", 0, "")
			ok = False
		End If
		If ok And mvarLabel.Value = "" Then 
			GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriodType, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriodType", "Mandatory", "", "", 0, "")
			ok = False
		End If
		If ok And mvarCalendar_Code.Value = "" Then 
			GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriodType, Error_Renamed.EMandatoryCalendarCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriodType", "Mandatory", "", "", 0, "")
			ok = False
		End If
		Mandatory = ok
	End Function
	
	''' <summary>
	''' Delete also runs the calendar check, so a period type whose calendar is an activity or sale
	''' calendar cannot be deleted through this method.
	''' </summary>
	Private Function ValidateDelete() As Boolean
		ValidateDelete = ValidateCalendar
	End Function
	
	Private Function ValidateUpdate() As Boolean
		ValidateUpdate = Mandatory
		If ValidateUpdate = True Then
			ValidateUpdate = ValidateCalendar
		End If
	End Function
	
	Private Function ValidateAddNew() As Boolean
		ValidateAddNew = Mandatory
		If ValidateAddNew = True Then
			ValidateAddNew = ValidateCalendar
		End If
	End Function
	
	Private Function ValidateCalendar() As Boolean
		Dim ok As Boolean
		Dim Calendar As GCalendar
		
		Calendar = New GCalendar
		' ok starts as the lookup result, so a False lookup fails the check without raising an
		' error here. The type test still reads the Calendar object, and an activity or sale type
		' raises EPeriodTypeImpossible with the company and calendar codes as extra text.
		ok = GGlobal.MPlanning.FindCalendar(mvarCompanyCode, mvarCalendar_Code, mvarCalendar_Type, Calendar)
		If Calendar.CType = GDeclaration.ECalendarType.ECATActivity Or Calendar.CType = GDeclaration.ECalendarType.ECATSale Then
			GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriodType, Error_Renamed.EPeriodTypeImpossible, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriodType", "ValidateCalendar", mvarCompanyCode.Value & " " & mvarCalendar_Code.Value, "", 0, "")
			ok = False
		End If
        ValidateCalendar = ok
    End Function

    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarCalendar_Code.Value = ""
        ' ECATNone is the starting calendar type, while ExternalRef keeps the state of its new
        ' wrapper.
        mvarCalendar_Type = GDeclaration.ECalendarType.ECATNone
    End Sub

    ''' <summary>
    ''' The wrappers are created before Class_Initialize_Renamed assigns their Value members.
    ''' </summary>
    Public Sub New()
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarCalendar_Code = New GBasic.GBString
        mvarExternalRef = New GBasic.GBString

        Class_Initialize_Renamed()
    End Sub
End Class
