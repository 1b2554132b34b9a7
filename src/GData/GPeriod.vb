' Represents a dated period of a given period type within a company calendar, and hands its
' inserts, updates and deletes to GGlobal.MPlanning. Each public write method runs a private
' validation first and calls the manager only when that validation returns True; any error is left
' in GGlobal.GDI.Error. The constructor allocates the wrapper objects and then applies the
' defaults, and that order must be kept.
Option Strict Off
Option Explicit On

''' <summary>
''' The ProgId attribute gives the name COM clients use to create this class.
''' </summary>
<System.Runtime.InteropServices.ProgId("GPeriod_NET.GPeriod")> Public Class GPeriod
	'local variable(s) to hold property value(s)
	Private mvarCompanyCode As GBasic.GBString 'Sous-ensemble du dictionnaire
	
	''' <summary>
	''' The values start at 0 in declaration order and are passed as the error number, so reordering
	''' them changes the numbers reported.
	''' </summary>
	Private Enum EError
		EMandatoryCompanyCode
		EMandatoryCalendarCode
		EMandatoryPeriodTypeCode
		EMandatoryStartDate
		EMandatoryEndDate
	End Enum
	
	
	Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPeriod
	
	
	Private mvarStatus As Byte
	
	Private mvarCalendar_Code As GBasic.GBString
	Private mvarCalendar_Type As GDeclaration.ECalendarType
	''' <summary>
	''' Given a fresh value from GB.InternalRef on every AddNew attempt, including attempts that
	''' then fail validation.
	''' </summary>
	Private mvarInternalRef As Double
	
	Private mvarStartDate As GBasic.GBDate
	Private mvarEndDate As GBasic.GBDate
	
    Private mvarPeriodType_Code As GBasic.GBString
	
	Public Property PeriodType_Code() As GBasic.GBString
		Get
			PeriodType_Code = mvarPeriodType_Code
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarPeriodType_Code = Value
		End Set
	End Property
	
	
	Public Property EndDate() As GBasic.GBDate
		Get
			EndDate = mvarEndDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarEndDate = Value
		End Set
	End Property
	
	
	Public Property StartDate() As GBasic.GBDate
		Get
			StartDate = mvarStartDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarStartDate = Value
		End Set
	End Property
	
	
	Public Property InternalRef() As Double
		Get
			InternalRef = mvarInternalRef
		End Get
		Set(ByVal Value As Double)
			mvarInternalRef = Value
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
	
	
	Public Property Calendar_Code() As GBasic.GBString
		Get
			Calendar_Code = mvarCalendar_Code
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCalendar_Code = Value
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
			AddNew = GGlobal.MPlanning.AddNewPeriod(Me, GCommit)
		End If
	End Function
	
	
	Public Function Delete(ByRef GCommit As Boolean) As Boolean
		Delete = ValidateDelete()
		If Delete = True Then
			Delete = GGlobal.MPlanning.DeletePeriod(Me, GCommit)
		End If
	End Function
	
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		Update = ValidateUpdate()
		If Update = True Then
			Update = GGlobal.MPlanning.UpdatePeriod(Me, GCommit)
		End If
	End Function
	
	
	''' <summary>
	''' Checks company, calendar code, period type code, start date and end date in that order, and
	''' reports only the first one that is missing.
	''' </summary>
	Private Function Mandatory() As Boolean
		Dim ok As Boolean
		
		ok = True
		If mvarCompanyCode.Value = "" Then 
			GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriod, GData.GPeriod.EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriod", "Mandatory", "", "", 0, "")
			ok = False
		End If
		If ok And mvarCalendar_Code.Value = "" Then 
			GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriod, GData.GPeriod.EError.EMandatoryCalendarCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriod", "Mandatory", "", "", 0, "")
            ok = False
        End If
        If ok And mvarPeriodType_Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriod, GData.GPeriod.EError.EMandatoryPeriodTypeCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriod", "Mandatory", "", "", 0, "")
            ok = False
        End If
        If ok And mvarStartDate.DateTimeIsNull Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriod, GData.GPeriod.EError.EMandatoryStartDate, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriod", "Mandatory", "", "", 0, "")
            ok = False
        End If
        If ok And mvarEndDate.DateTimeIsNull Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGPeriod, GData.GPeriod.EError.EMandatoryEndDate, GBasic.GDeclaration.EErrorLevel.ELError, "GPeriod", "Mandatory", "", "", 0, "")
            ok = False
        End If
        Mandatory = ok
    End Function
	
	''' <summary>
	''' No rule applies here, so a delete always reaches MPlanning.DeletePeriod.
	''' </summary>
	Private Function ValidateDelete() As Boolean
		Dim ok As Boolean
		
		ok = True
		ValidateDelete = ok
	End Function
	
	''' <summary>
	''' Update reuses only Mandatory, so InternalRef keeps its current value.
	''' </summary>
	Private Function ValidateUpdate() As Boolean
		ValidateUpdate = Mandatory
	End Function
	
	Private Function ValidateAddNew() As Boolean
		' Overwritten before the mandatory check, even when that check then fails.
		mvarInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
		ValidateAddNew = Mandatory
	End Function
	
	Private Sub Class_Initialize_Renamed()
		mvarCompanyCode.Value = ""
		mvarCalendar_Code.Value = ""
		mvarPeriodType_Code.Value = ""
		' Both dates default to the current time rather than to a null date.
		mvarStartDate.Value = Now
		mvarEndDate.Value = Now
		mvarStatus = 1
	End Sub
    ''' <summary>
    ''' Calendar_Type and InternalRef get no explicit default, so they start at zero.
    ''' </summary>
    Public Sub New()
        mvarCompanyCode = New GBasic.GBString
        mvarCalendar_Code = New GBasic.GBString
        mvarStartDate = New GBasic.GBDate
        mvarEndDate = New GBasic.GBDate
        mvarPeriodType_Code = New GBasic.GBString
        Class_Initialize_Renamed()
    End Sub
End Class
