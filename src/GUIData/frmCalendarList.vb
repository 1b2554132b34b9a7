Option Strict Off
Option Explicit On
''' <summary>
''' The calendars of the type CalendarType (set before the list is shown).
''' </summary>
Friend Class frmCalendarList
	Inherits frmDataList

	Public Shared CalendarType As GData.GDeclaration.ECalendarType

	Protected Overrides ReadOnly Property Table() As String
		Get
			Return "Calendar"
		End Get
	End Property

	Protected Overrides ReadOnly Property Where() As String
		Get
			Return " AND Type=" & CInt(CalendarType)
		End Get
	End Property

	Protected Overrides ReadOnly Property UpdRight() As String
		Get
			Select Case CalendarType
				Case GData.GDeclaration.ECalendarType.ECATDayCode
					Return "SGDDayCodeCalendarUpd"
				Case GData.GDeclaration.ECalendarType.ECATPrice
					Return "SGDPriceCalendarUpd"
				Case GData.GDeclaration.ECalendarType.ECATSale
					Return "SGDSaleCalendarUpd"
				Case GData.GDeclaration.ECalendarType.ECATWeather
					Return "SGDWeatherCalendarUpd"
				Case GData.GDeclaration.ECalendarType.ECATShow
					Return "SGDShowCalendarUpd"
				Case Else
					Return "SGDActivityCalendarUpd"
			End Select
		End Get
	End Property

	Protected Overrides ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDCalendarList
		End Get
	End Property

	Protected Overrides Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Dim f As New frmNewCalendar
		f.CalendarType = CalendarType
		f.Copy = Copy
		If Copy Then
			f.CalendarCode.Value = Cell(CCODE)
			f.CalendarCompanyCode.Value = Cell(CCOMPANY)
		End If
		Return f
	End Function

	Protected Overrides Function OpenForm() As System.Windows.Forms.Form
		Select Case CalendarType
			Case GData.GDeclaration.ECalendarType.ECATDayCode
				Dim f As New mdiCalendarDayCode
				f.CalendarCode.Value = Cell(CCODE)
				f.CalendarCompanyCode.Value = Cell(CCOMPANY)
				f.CalendarType = CalendarType
				Return f
			Case GData.GDeclaration.ECalendarType.ECATActivity, GData.GDeclaration.ECalendarType.CalendarEventAllocation
				Dim f As New mdiCalendarAuto
				f.CalendarCode.Value = Cell(CCODE)
				f.CalendarCompanyCode.Value = Cell(CCOMPANY)
				f.CalendarType = CalendarType
				Return f
			Case Else
				Dim f As New mdiCalendar
				f.CalendarCode.Value = Cell(CCODE)
				f.CalendarCompanyCode.Value = Cell(CCOMPANY)
				f.CalendarType = CalendarType
				Return f
		End Select
	End Function

	Protected Overrides Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Dim Calendar As New GData.GCalendar
		Return UpgradeSupport.GDataGDGlobal_definst.GD.FindCalendar(CompanyCode, Code, CalendarType, Calendar) AndAlso Calendar.Delete(True)
	End Function
End Class
