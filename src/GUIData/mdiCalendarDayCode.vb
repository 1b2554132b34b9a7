' Edits the day codes of one calendar. Load fetches the calendar by the caller-set company, code
' and type, and the first Activated reads its Period rows into DayCodes, keyed by date string,
' then paints the shown month from that collection. Double-clicking a day opens a dialog that
' shares the DayCodes collection and the calendar control, so edits stay in memory and mark the
' form modified. OK rewrites the calendar in one transaction: it updates the label, deletes every
' period type, then adds one period type and one single-day period for each non-empty day code.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class mdiCalendarDayCode
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set by the caller before Load, together with CalendarCompanyCode and CalendarType, as the
	''' search keys passed to GD.FindCalendar.
	''' </summary>
	Public CalendarCode As New GBasic.GBString
	Public CalendarCompanyCode As New GBasic.GBString
	Public CalendarType As GData.GDeclaration.ECalendarType
	''' <summary>
	''' Filled by FindCalendar in Load. Its company, code and type scope both the Period query in
	''' LoadPeriod and every record written by cmdOk_Click.
	''' </summary>
	Dim Calendar As New GData.GCalendar
	Private MDIKey As String
	''' <summary>
	''' Set by label edits and day double-clicks. Cleared after the first activation load and after
	''' a successful save. Controls whether OK writes anything and whether closing asks for
	''' confirmation.
	''' </summary>
	Dim Modify As Boolean
	''' <summary>
	''' Holds GDayCode items keyed by DateDay.DateFormatStringDB. loadCalendar must build its lookup
	''' keys in the same format, and Collection.Add raises an error if two periods share a start
	''' date.
	''' </summary>
	Dim DayCodes As New Collection
	
	''' <summary>
	''' Indexes into message group 50, read in LoadMessage.
	''' </summary>
	Private Enum ELabel
		ETitle
		ELFraId = 5
		ELlblCode = 6
	End Enum
	
	Dim CELL_FORECOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(252, 195, 0)
	Dim CAL_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(56, 63, 70)
	''' <summary>
	''' Set only when Load finds the calendar, so control setup and data loading run once, on the
	''' first activation rather than on every one.
	''' </summary>
	Dim bInitCalendarOnActivate As Boolean
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		Me.MdiParent = GGlobal.mdiMainForm
		' Registers the form in the main form's MDIs collection. Closed removes it under the same
		' key.
		Form_Initialize_Renamed()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		GGlobal.MHelp.DisplayTopic((Me.Handle.ToInt32), "GUIData_DayCodeCalendar.htm")
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim PeriodType As GData.GPeriodType
		Dim Period As GData.GPeriod
		Dim DayCode As GDayCode
		Dim Err As New GUI.GErrorMessage
		Dim bRes As Boolean = True
		' With no changes, bRes stays True and the form simply closes.
		If Modify Then
			GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
			GD.BeginTransaction()
			Calendar.Label.Value = mskLabel.Text
			bRes = Calendar.Update(False)
			' Deleting every period type first makes the stored set mirror DayCodes exactly. Days
			' whose code was cleared to "" are skipped below and so disappear from the database.
			If bRes Then bRes = Calendar.DeleteAllPeriodTypes(False)
			If bRes Then
				
				For	Each DayCode In DayCodes
					If DayCode.DayCode.Value <> "" Then
						PeriodType = New GData.GPeriodType
						PeriodType.CompanyCode.Value = Calendar.CompanyCode.Value
						PeriodType.Calendar_Code.Value = Calendar.Code.Value
						PeriodType.Calendar_Type = Calendar.CType
						PeriodType.Code.Value = DayCode.DayCode.Value
						' The day code doubles as the period type's label.
						PeriodType.Label.Value = DayCode.DayCode.Value
						bRes = PeriodType.AddNew(False)
						If Not bRes Then
							' Leaving with bRes False skips the remaining days and reaches
							' EndTransaction with the failure.
							Exit For
						End If
						
						Period = New GData.GPeriod
						Period.CompanyCode.Value = Calendar.CompanyCode.Value
						Period.Calendar_Code.Value = Calendar.Code.Value
						Period.Calendar_Type = Calendar.CType
						Period.PeriodType_Code.Value = PeriodType.Code.Value
						' Makes the period cover the whole day. Day D at 00:00 plus one day gives
						' D+1 at 00:00, and minus one second gives D at 23:59:59.
						Period.EndDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, DayCode.DateDay.Value)
						Period.EndDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, Period.EndDate.Value)
						Period.StartDate.Value = DayCode.DateDay.Value
						bRes = Period.AddNew(False)
                        Period = Nothing : PeriodType = Nothing
                        If Not bRes Then
                            Exit For
                        End If
					End If
				Next DayCode
			End If
			' Passes the combined outcome, so any failed step ends the transaction with False.
			GD.EndTransaction(bRes)
			GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		End If
		If bRes Then
			Modify = False
			Me.Close()
		Else
			Err.Display(GD.Error)
		End If
	End Sub

	Private Sub mdiCalendarDayCode_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		GU.SetFocus(mskLabel)
		' The order matters: InitCalendar sets the range and styles, LoadPeriod fills DayCodes,
		' loadCalendar paints from it, and UpdateContext then sets the state of OK.
		If bInitCalendarOnActivate Then
			bInitCalendarOnActivate = False
			InitCalendar()
			LoadPeriod()
			loadCalendar()
			UpdateContext()
			InitCalendarToday()
			picCalendar.BackColor = System.Drawing.SystemColors.Control
			' Load sets mskLabel.Text, which can raise mskLabel_Change and set Modify. Clearing it
			' here keeps a freshly loaded form unmodified.
			Modify = False
		End If
	End Sub
	
	Private Sub Form_Initialize_Renamed()
		' The key is the main form's current counter as a trimmed string, since Str puts a leading
		' space before positive numbers. The counter is then bumped so the next form gets a
		' different key.
		MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
		Call GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
		GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
	End Sub

	Private Sub mdiCalendarDayCode_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim bRes As Boolean
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		GGlobal.mdiMainForm.CenterMDI(Me)
		lblCodeValue.BackColor = System.Drawing.SystemColors.Control
		bRes = GD.FindCalendar(CalendarCompanyCode, CalendarCode, CalendarType, Calendar)
		' If the calendar is not found, nothing is shown or loaded, and activation skips
		' initialisation.
		If bRes Then
			lblCodeValue.Text = Calendar.Code.Value
			mskLabel.Text = Calendar.Label.Value
			LoadIcon()
			LoadMessage()
			bInitCalendarOnActivate = True
		End If
		' A calendar owned by another company is shown read-only, with its company code made
		' visible.
		If bRes And GGlobal.UI.Company.Code.Value <> Calendar.CompanyCode.Value Then
			mskLabel.GEnabled = False
			lblCompanyCode.Visible = True
			lblCompanyCodeValue.Visible = True
			lblCompanyCodeValue.Text = Calendar.CompanyCode.Value
		Else
			lblCompanyCode.Visible = False
			lblCompanyCodeValue.Visible = False
		End If
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub InitCalendarToday()
        Dim intDayToday As Integer
        Dim strCtnr As String
        Dim d As New GBasic.GBDate
		
        d.Value = Now()
        ' Clamps today into the configured range. If today is 10 days past EndDate, DateDiff
        ' returns 10, which is above 0, so EndDate is used instead.
        If DateDiff("d", GD.GDConfig.EndDate.Value, d.Value) > 0 Then
            d.Value = GD.GDConfig.EndDate.Value
        ElseIf DateDiff("d", d.Value, GD.GDConfig.StartDate.Value) > 0 Then
            d.Value = GD.GDConfig.StartDate.Value
        End If

        fpCalendar.CurrentDate = d.DateFormatStringRevDB
        fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDay

        ' read jour d'aujourd'hui
        intDayToday = Format(d.Value, "dd")
        ' Selects the day cell by day of month; for example, the 17th gives index 17.
        fpCalendar.ElementIndex = intDayToday
        strCtnr = fpCalendar.ElementText

        ' reinitalise couleurs
        fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDateCaption
        fpCalendar.ElementTextStyle = CalObjXLib.ElementTextStyleConstants.FpCStyleTextWrapped
        fpCalendar.ElementTextWrap = True
        fpCalendar.ElementForeColor = CELL_FORECOLOR

        ' Copies the selected day's cell text into the date caption, so the caption shows that
        ' day's code in the highlight colour.
        fpCalendar.ElementText = strCtnr
	End Sub
	
	Private Sub InitCalendar()
		Dim i As Short
		Dim d As New GBasic.GBDate
		
		fpCalendar.WeekDayHeader = CalObjXLib.WeekDayHdrConstants.FpCWDHFullName
		fpCalendar.FirstDayOfWeek = CalObjXLib.FirstDayOfWeekConstants.FpCFirstSunday
		' Limits navigation to the configured start and end dates. Today is then clamped into the
		' same range below.
		fpCalendar.DateMax = GD.GDConfig.EndDate.DateFormatStringRevDB
		fpCalendar.DateMin = GD.GDConfig.StartDate.DateFormatStringRevDB
		fpCalendar.DisplayFormat = CalObjXLib.FormatConstants.FpCMonthYear
		d.Value = Now
		
		If DateDiff(Microsoft.VisualBasic.DateInterval.Day, GD.GDConfig.EndDate.Value, d.Value) > 0 Then 
			d.Value = GD.GDConfig.EndDate.Value
		ElseIf DateDiff(Microsoft.VisualBasic.DateInterval.Day, d.Value, GD.GDConfig.StartDate.Value) > 0 Then 
			d.Value = GD.GDConfig.StartDate.Value
		End If
		
		fpCalendar.CurrentDate = d.DateFormatStringRevDB
		fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDay
		
		' calcule du jour d'aujourd'hui
		i = CShort(VB6.Format(d.Value, "dd"))
		fpCalendar.ElementIndex = i
		
		fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDateCaption
		fpCalendar.ElementTextStyle = CalObjXLib.ElementTextStyleConstants.FpCStyleTextWrapped
		fpCalendar.ElementTextWrap = True
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		
		fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementWeekDayHead
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		fpCalendar.ElementBackColor = CAL_BACKCOLOR
		
		fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementMonthHead
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		fpCalendar.ElementBackColor = CAL_BACKCOLOR
		
		fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementMonth
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		fpCalendar.ElementBackColor = CAL_BACKCOLOR
	End Sub
	
	Private Sub mdiCalendarDayCode_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim Rep As GUI.GDeclaration.ETypeMessageBox
		Dim GMessageBox As New GUI.GMessageBox
		' Asks for confirmation only when there are unsaved changes the user is allowed to save.
		' Answering No cancels the close.
		If Modify And GGlobal.UI.Cashier.Allow("SGDDayCodeCalendarUpd") Then
			Rep = GUI.GDeclaration.ETypeMessageBox.ETMBCancel
			If GMessageBox.display(Rep) = MsgBoxResult.No Then
				e.Cancel = True
			End If
		End If
	End Sub
	
	Private Sub mdiCalendarDayCode_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		' If the user came from the list and no other form of this type is open, the calendar list
		' reopens filtered to day-code calendars.
		If GGlobal.UI.ReturnList AndAlso Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
			Me.Hide()
			frmCalendarList.CalendarType = GData.GDeclaration.ECalendarType.ECATDayCode
			Call GGlobal.ShowFormList(GetType(frmCalendarList))
		End If
	End Sub
	
	Private Sub LoadIcon()
		Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Date")
		picCalendar.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Date", 32, 32)
	End Sub
	
	Private Sub LoadMessage()
		' The title is message 0 of group 50 followed by the calendar code.
		Me.Text = GGlobal.MMessage.FindMessage(50, ELabel.ETitle) & " " & Calendar.Code.Value
		fpCalendar.LongMonthName(1) = GGlobal.MMessage.FindMessage(39, 0)
		fpCalendar.LongMonthName(2) = GGlobal.MMessage.FindMessage(39, 1)
		fpCalendar.LongMonthName(3) = GGlobal.MMessage.FindMessage(39, 2)
		fpCalendar.LongMonthName(4) = GGlobal.MMessage.FindMessage(39, 3)
		fpCalendar.LongMonthName(5) = GGlobal.MMessage.FindMessage(39, 4)
		fpCalendar.LongMonthName(6) = GGlobal.MMessage.FindMessage(39, 5)
		fpCalendar.LongMonthName(7) = GGlobal.MMessage.FindMessage(39, 6)
		fpCalendar.LongMonthName(8) = GGlobal.MMessage.FindMessage(39, 7)
		fpCalendar.LongMonthName(9) = GGlobal.MMessage.FindMessage(39, 8)
		fpCalendar.LongMonthName(10) = GGlobal.MMessage.FindMessage(39, 9)
		fpCalendar.LongMonthName(11) = GGlobal.MMessage.FindMessage(39, 10)
		fpCalendar.LongMonthName(12) = GGlobal.MMessage.FindMessage(39, 11)
		fpCalendar.LongDayName(1) = GGlobal.MMessage.FindMessage(39, 26)
		fpCalendar.LongDayName(2) = GGlobal.MMessage.FindMessage(39, 20)
		fpCalendar.LongDayName(3) = GGlobal.MMessage.FindMessage(39, 21)
		fpCalendar.LongDayName(4) = GGlobal.MMessage.FindMessage(39, 22)
		fpCalendar.LongDayName(5) = GGlobal.MMessage.FindMessage(39, 23)
		fpCalendar.LongDayName(6) = GGlobal.MMessage.FindMessage(39, 24)
		fpCalendar.LongDayName(7) = GGlobal.MMessage.FindMessage(39, 25)
		
		Me.cmdHelp.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
		Me.lblLabel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		Me.cmdCancel.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		Me.cmdOk.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		
		fraId.Text = GGlobal.MMessage.FindMessage(50, ELabel.ELFraId)
		lblCode.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		lblCompanyCode.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
	End Sub
	
	Private Sub UpdateContext()
		Dim bRes As Boolean
		bRes = GGlobal.UI.Cashier.Allow("SGDDayCodeCalendarUpd")
		' OK is enabled only when the user holds the update right, the label is not blank, and the
		' calendar belongs to the user's company.
		bRes = bRes And GU.IsFieldValid((Trim(mskLabel.Text) <> ""), lblLabel)
		If GGlobal.UI.Company.Code.Value <> Calendar.CompanyCode.Value Then bRes = False
		cmdOk.Enabled = bRes
	End Sub
	
	
	Private Sub fpCalendar1_Change(ByVal eventSender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_ChangeEvent) Handles fpCalendar.Change
        Dim strContainer As String
		
		' Repaints only when the month or year changed. Moving within a month keeps the painted
		' cells.
		If Not (eventArgs.oldMonth = eventArgs.newMonth) Or Not (eventArgs.oldYear = eventArgs.newYear) Then
			loadCalendar()
		End If
		
		'Read jour
		fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDay
		fpCalendar.ElementIndex = eventArgs.newDay
		strContainer = fpCalendar.ElementText
		
		' Mirrors the new day's cell text into the caption, as InitCalendarToday does.
		fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDateCaption
		fpCalendar.ElementTextStyle = CalObjXLib.ElementTextStyleConstants.FpCStyleTextWrapped
		fpCalendar.ElementTextWrap = True
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		
		fpCalendar.ElementText = strContainer
	End Sub
	
	Private Sub fpCalendar1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_DblClickEvent) Handles fpCalendar.DblClick
        Dim strContainer As String
        Dim DSCdays As New frmCalendarDayCodes
		
		' Users from another company, or without the update right, get no reaction to a
		' double-click.
		If GGlobal.UI.Company.Code.Value = Calendar.CompanyCode.Value Then
			If GGlobal.UI.Cashier.Allow("SGDDayCodeCalendarUpd") Then
				DSCdays.Y = eventArgs.currentYear
				DSCdays.d = eventArgs.currentDay
				DSCdays.M = eventArgs.currentMonth
				DSCdays.Cal = fpCalendar
				' The dialog gets the same Collection object, so entries it changes are already in
				' DayCodes when ShowDialog returns.
				DSCdays.CDays = DayCodes
				DSCdays.ShowDialog()
				
				' read jour
				fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDay
				' Reads the dialog's day after it closes, so the caption follows the day it ended
				' on.
				fpCalendar.ElementIndex = DSCdays.d
				strContainer = fpCalendar.ElementText
				
				' reinit
				fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDateCaption
				fpCalendar.ElementTextStyle = CalObjXLib.ElementTextStyleConstants.FpCStyleTextWrapped
				fpCalendar.ElementTextWrap = True
				fpCalendar.ElementForeColor = CELL_FORECOLOR
				
				fpCalendar.ElementText = strContainer
				
				' Set after any dialog run, whether or not anything was changed.
				Modify = True
			End If
		End If
	End Sub
	
	Private Sub fpCalendar_ViewChange(ByVal eventSender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_ViewChangeEvent) Handles fpCalendar.ViewChange
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' A view change can show another month, so every day cell is repainted from DayCodes.
		loadCalendar()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		Modify = True
		UpdateContext()
	End Sub
	
	Private Sub LoadPeriod()
		Dim Sql As String
		Dim RsGBD As GBasic.GMDBResultSet = Nothing
		Dim Nsize As Integer
		Dim i As Short
		Dim DayCode As GDayCode
		
		' Réscupère la position concernée
		Sql = "SELECT StartDate,EndDate, PeriodType_Code"
		Sql = Sql & " FROM Period"
		Sql = Sql & " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
		Sql = Sql & " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal
		Sql = Sql & " AND Calendar_Type=" & Calendar.CType
		Sql = Sql & " ORDER BY StartDate"
		GD.ExecuteQueryWithResult(Sql, RsGBD, Nsize)
		' With no rows, Nsize is 0 and the loop does not run.
		For i = 0 To Nsize - 1
			DayCode = New GDayCode
			DayCode.DateDay.Value = RsGBD.rdoColumns("StartDate").Value
			DayCode.DayCode.Value = Trim(RsGBD.rdoColumns("PeriodType_Code").Value)
			DayCodes.Add(DayCode, DayCode.DateDay.DateFormatStringDB)
			RsGBD.MoveNext()
		Next 
		RsGBD.Close()
	End Sub
	
	Private Sub loadCalendar()
		Dim GBSD As New GBasic.GBDate
        Dim intDay As Short
        Dim intMonth As Short
        Dim intYear As Short
		Dim GDayCodeSearch As GDayCode
		
		intMonth = fpCalendar.Month
		intYear = fpCalendar.Year
		
		' Always walks days 1 to 31. DateSerial rolls past month end, so day 31 in a 30-day month
		' becomes the 1st of the next month.
		For intDay = 1 To 31
			
			GBSD.Value = DateSerial(intYear, intMonth, intDay)
			GDayCodeSearch = FindDayCode(GBSD.DateFormatStringDB)
			fpCalendar.Element = CalObjXLib.ElementConstants.FpCElementDay
			fpCalendar.ElementIndex = intDay
			fpCalendar.ElementTextStyle = CalObjXLib.ElementTextStyleConstants.FpCStyleTextWrapped
			fpCalendar.ElementTextWrap = True
			' No entry and an empty code are painted the same way, as a blank black cell. A code
			' is shown in magenta after a line break, putting it on its own line in the wrapped
			' cell.
			If GDayCodeSearch IsNot Nothing Then
				If GDayCodeSearch.DayCode.Value = "" Then
					fpCalendar.ElementForeColor = System.Drawing.Color.Black
					fpCalendar.ElementText = ""
				Else
					fpCalendar.ElementForeColor = System.Drawing.Color.Magenta
					fpCalendar.ElementText = vbCrLf & GDayCodeSearch.DayCode.Value
				End If
			Else
				fpCalendar.ElementForeColor = System.Drawing.Color.Black
				fpCalendar.ElementText = ""
			End If
		Next intDay
	End Sub
	
	''' <summary>
	''' Collection.Item raises an error for a missing key. The handler turns that into Nothing,
	''' which loadCalendar treats as a day without a code.
	''' </summary>
	Private Function FindDayCode(ByRef k As String) As GDayCode
		On Error GoTo Err_Renamed
		FindDayCode = DayCodes.Item(k)
		Exit Function

Err_Renamed: 
		
		FindDayCode = Nothing
	End Function
End Class
