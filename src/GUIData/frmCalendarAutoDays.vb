''' <summary>
''' Fills a schedule control's time blocks from a date period and a time window for each weekday.
''' The caller sets Cal, CalendarCode, CalendarCompanyCode and m_CalendarType before showing the
''' form. Load fills the labels and the mask arrays, and for the CalendarList type it also fills the
''' period-type combo; after that, every edit reruns UpdateContext, which decides whether OK is
''' enabled. On OK the period is checked against the configured calendar bounds, the user may clear
''' existing blocks that overlap the period, and UpdateCalendar then adds blocks for the checked
''' weekdays, merging back-to-back whole days. CalCancel tells the caller whether the dialog was
''' cancelled before anything was applied.
''' </summary>
Friend Class frmCalendarAutoDays
	Inherits System.Windows.Forms.Form
	Implements GUIData.IfrmCalendarDays
	
	''' <summary>
	''' When this equals 6, cmdOk_Click and calcul tie blocks to the resource chosen in GComboPT;
	''' otherwise cmdOk_Click takes every block and calcul gives new blocks resource 0. When it
	''' equals CalendarList, the combo is shown and a selection is required.
	''' </summary>
	Public m_CalendarType As GData.GDeclaration.ECalendarType

	Private mvarCal As AxSCHEDOCXLib.AxSchedOCX
	Private mvarCalendarCode As New GBasic.GBString
	Private mvarCalendarCompanyCode As New GBasic.GBString
	Private mvarCalCancel As Boolean
	Dim MyForm As New GUI.GForm
	
	Dim q1 As String
	Dim q1t As String
	Dim e1 As String
	Dim e2 As String
	
	Dim frmLoaded As Boolean
	
	''' <summary>
	''' Slot 0 is never filled. Slots 1 to 7 match the chkDay indexes and the Monday-first Weekday
	''' numbers used in UpdateCalendar.
	''' </summary>
	Dim mskStartDayList(7) As GXMask.GMask
	Dim mskEndDayList(7) As GXMask.GMask
	
	''' <summary>
	''' The values match the second argument passed to FindMessage(49, n) in LoadMessage.
	''' </summary>
	Private Enum ELabel
		ETitle = 0
		ElblStartDay = 1
		ElblEndDay = 2
		ELOK = 4
		ELFraDate = 5
		ELQ1 = 6
		ELQ1t = 7
		ELE1 = 8
		ELE2 = 9
        ElblPeriod = 10
	End Enum
	
    Private Sub chkDay_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDay.CheckStateChanged
        Dim Index As Short = chkDay.GetIndex(eventSender)
        ' Change events can fire while Load is still setting up controls, before MakeMskLists has
        ' filled the arrays, so nothing runs until frmLoaded is set.
        If frmLoaded Then
            UpdateContext()
            If chkDay(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(mskStartDayList(Index))
                ' A newly checked day defaults to the whole day, 00:00 to 23:59.
                mskStartDayList(Index).Text = "00:00"
                mskEndDayList(Index).Text = "23:59"
            Else
                ' UpdateCalendar treats the NOHOURMIN placeholder like a blank field: the start
                ' becomes 0 s and the end becomes 23:59.
                mskStartDayList(Index).Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NOHOURMIN
                mskEndDayList(Index).Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NOHOURMIN
            End If
        End If
    End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim i, j As Short
		
		Dim BegDate As Date
		Dim EndDate As Date
		Dim ans As Short
		Dim newRes As Short
		
		Dim col As New Collection
		
		' CDate fails on text that is not a date, so this relies on UpdateContext enabling OK only
		' when the period fields are valid.
		BegDate = CDate(mskDateDeb.Text)
		EndDate = CDate(mskDateEnd.Text)
		
		' Comprise dans la periode du calendrier
		If DateDiff(Microsoft.VisualBasic.DateInterval.Second, BegDate, UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value) > 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Second, EndDate, UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value) < 0 Then
            GUI.GErrorMessage.DisplaySingleMessage(e1)
            Exit Sub
		End If
		
		'Test la validite des dates
		If DateDiff(Microsoft.VisualBasic.DateInterval.Second, EndDate, BegDate) > 0 Then
            GUI.GErrorMessage.DisplaySingleMessage(e2)
            Exit Sub
		End If
		
		' Yes clears overlapping blocks before adding new ones, No adds without clearing, and
		' Cancel leaves the calendar untouched.
		ans = GUI.GMessageBox.QuestionWithCancel(q1, q1t)
		CalCancel = False
		
		' Makes the end exclusive so the last day is covered completely; for example, 01/03 to
		' 05/03 becomes 01/03 00:00 up to 06/03 00:00.
		EndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, EndDate)
		
		If ans = System.Windows.Forms.DialogResult.Yes Then
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			' Only slots below the next empty one are scanned; when no slot is empty, TBMax bounds
			' the scan.
			If (mvarCal.TBNextEmpty = -1) Then
				i = mvarCal.TBMax
			Else
				i = mvarCal.TBNextEmpty
			End If
			
			For j = 0 To i - 1
				' For type 6, only blocks belonging to the selected resource are cleared.
				If m_CalendarType = 6 Then
					If mvarCal.get_TBResource(j) = mvarCal.ResourceNum(GComboPT.Text) Then
						col.Add(j)
					End If
				Else
					col.Add(j)
				End If
			Next 
			
			Dim k As Short
			' k counts the blocks deleted so far, and each stored index is lowered by k before it
			' is used.
			k = 0
			For i = 1 To col.Count
				If mvarCal.get_TBIsEmpty(CShort(col.Item(i) - k)) = 0 Then
					' Skips blocks that end at or before the period start or begin at or after the
					' exclusive period end, so only overlapping blocks are changed.
					If Not (DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(mvarCal.get_TBEnd(CShort(col.Item(i) - k))), BegDate) >= 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(mvarCal.get_TBBeg(CShort(col.Item(i) - k))), EndDate) <= 0) Then
						
						
						' The block begins inside the period.
						If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(mvarCal.get_TBBeg(CShort(col.Item(i) - k))), BegDate) <= 0 And DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(mvarCal.get_TBBeg(CShort(col.Item(i) - k))), EndDate) >= 0 Then
							
							' If the block runs past the period end, its start moves to the period
							' end; otherwise it lies wholly inside the period and is deleted.
							If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(mvarCal.get_TBEnd(CShort(col.Item(i) - k))), EndDate) < 0 Then
								mvarCal.set_TBBeg(CShort(col.Item(i) - k), CStr(EndDate))
							Else
								mvarCal.set_TBDelete(CShort(col.Item(i) - k), 1)
								mvarCal.TBMax = mvarCal.TBMax - 1
								k = k + 1
							End If
							
						ElseIf DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(mvarCal.get_TBBeg(CShort(col.Item(i) - k))), BegDate) > 0 And DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(mvarCal.get_TBEnd(CShort(col.Item(i) - k))), EndDate) >= 0 Then 
							mvarCal.set_TBEnd(CShort(col.Item(i) - k), CStr(BegDate))
						Else
							' The block spans the whole period, so it is split: a new block copies
							' its resource and end and starts at the period end, and the original
							' now ends at the period start.
							If mvarCal.TBNextEmpty = -1 Then
								mvarCal.TBMax = mvarCal.TBMax + 1
							End If
							newRes = mvarCal.TBNextEmpty
							mvarCal.set_TBResource(newRes, mvarCal.get_TBResource(CShort(col.Item(i) - k)))
							mvarCal.set_TBBeg(newRes, CStr(EndDate))
							mvarCal.set_TBEnd(newRes, mvarCal.get_TBEnd(CShort(col.Item(i) - k)))
							mvarCal.set_TBEnd(CShort(col.Item(i) - k), CStr(BegDate))
						End If
					End If
				End If
			Next 
		Else 
			If ans = System.Windows.Forms.DialogResult.No Then
				Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			Else
                ' CalCancel stays True, so the caller sees the dialog as cancelled.
                CalCancel = True
                Exit Sub
			End If
		End If
		
		
		' Runs for both Yes and No; only Yes clears overlapping blocks first.
		UpdateCalendar()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Close()
	End Sub
	
	Private Sub frmCalendarAutoDays_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Keeps UpdateContext inert while controls are filled during Load.
		frmLoaded = False
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		MyForm.Frm = Me
		MyForm.CenterScreen()
		
		mskDateDeb.Text = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.DateFormatString
		mskDateEnd.Text = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.DateFormatString

		LoadMessage()
        MakeMskLists()
		
		GComboPT.Visible = False
		If m_CalendarType = GData.GDeclaration.ECalendarType.CalendarList Then
			LoadCombo()
			GComboPT.Visible = True
			' For CalendarList, OK stays disabled until a period type is chosen in the combo.
			cmdOk.Enabled = False
		Else
			GComboPT.Visible = False
			cmdOk.Enabled = True
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		Me.MinimumSize = Me.Size
		' Defaults to cancelled, so closing the form any way other than a completed OK reports
		' cancellation.
		CalCancel = True
		
        frmLoaded = True
        UpdateContext()
	End Sub
	
    ''' <summary>
    ''' Gathers the seven designer masks of each kind into arrays so that they can be indexed by day
    ''' number.
    ''' </summary>
    Private Sub MakeMskLists()
        mskStartDayList(1) = _mskStartDay_1
        mskStartDayList(2) = _mskStartDay_2
        mskStartDayList(3) = _mskStartDay_3
        mskStartDayList(4) = _mskStartDay_4
        mskStartDayList(5) = _mskStartDay_5
        mskStartDayList(6) = _mskStartDay_6
        mskStartDayList(7) = _mskStartDay_7

        mskEndDayList(1) = _mskEndDay_1
        mskEndDayList(2) = _mskEndDay_2
        mskEndDayList(3) = _mskEndDay_3
        mskEndDayList(4) = _mskEndDay_4
        mskEndDayList(5) = _mskEndDay_5
        mskEndDayList(6) = _mskEndDay_6
        mskEndDayList(7) = _mskEndDay_7
    End Sub
	
	Private Sub frmCalendarAutoDays_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		MyForm = Nothing
		CalendarCode = Nothing
		
		' Errors from closing the combo's connection are ignored so they do not interrupt the
		' form's closing.
		On Error Resume Next
        GComboPT.GConnectClose()
	End Sub
	
	Private Sub GComboPT_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPT.Change
		UpdateContext()
	End Sub
	
	Private Sub mskDateDeb_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateDeb.Change
        UpdateContext()
	End Sub
	
	Private Sub mskDateEnd_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateEnd.Change
		UpdateContext()
	End Sub
	
	Private Sub UpdateCalendar()
		Dim i As Short
		Dim suite As Boolean
		Dim BegDate As Date
		Dim BegTime As Integer
		Dim EndTime As Integer
		Dim col As Short
		Dim j As Short
		Dim EndDate As Date
		Dim PerEndDate As Date
		Dim TBEndDate As Date
		Dim FoundCheckedDay As Boolean
		
		' first day checked at least
		
		i = 1
		' If no day is checked, nothing is added to the calendar.
		Do While i <= 7
			If chkDay(i).CheckState = System.Windows.Forms.CheckState.Checked Then
				FoundCheckedDay = True
				Exit Do
			End If
			i = i + 1
		Loop 
		If FoundCheckedDay Then
			
			PerEndDate = CDate(mskDateEnd.Text)
			' As in cmdOk_Click, one day is added so the period end is exclusive.
			PerEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, PerEndDate)
			
			BegDate = CDate(mskDateDeb.Text)
			If (Cal.ResNextEmpty = -1) Then
				j = Cal.ResMax
			Else
				j = Cal.ResNextEmpty
			End If
			
			suite = False
			EndDate = BegDate
			' Walks one day at a time from the period start up to, but not including, PerEndDate.
			Do While DateDiff(Microsoft.VisualBasic.DateInterval.Day, EndDate, PerEndDate) <> 0
				' With Monday first, Monday gives 1 and Sunday gives 7, matching the chkDay and
				' mask indexes.
				i = Weekday(EndDate, Microsoft.VisualBasic.FirstDayOfWeek.Monday)
				
				If chkDay(i).CheckState = System.Windows.Forms.CheckState.Checked Then
					' A blank start means midnight (0 s) and a blank end means 23:59 (86340 s), so
					' a checked day with blank fields covers the whole day.
					If mskStartDayList(i).Text = "" Or mskStartDayList(i).Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NOHOURMIN Then
						BegTime = 0
					Else
                        BegTime = DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate("00:00"), CDate(mskStartDayList(i).Text))
					End If
                    If mskEndDayList(i).Text = "" Or mskEndDayList(i).Text = UpgradeSupport.GUIGUIGlobal_definst.GU.NOHOURMIN Then
                        EndTime = DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate("00:00"), CDate("23:59"))
                    Else
                        EndTime = DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate("00:00"), CDate(mskEndDayList(i).Text))
                    End If
					calcul(suite, col, BegTime, EndTime, EndDate)
				Else
					' An unchecked day ends a run of open whole days; the open block is closed at
					' 23:59 of the previous day, which is 60 s before this midnight.
					If suite Then
						TBEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -60, EndDate)
						Cal.set_TBEnd(col, CStr(TBEndDate))
					End If
					suite = False
				End If
				EndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, EndDate)
				' next day
			Loop 
			' If the period ends while a block is still open, that block is closed at 23:59 of the
			' period's last day.
			If suite Then
				TBEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -60, EndDate)
				Cal.set_TBEnd(col, CStr(TBEndDate))
			End If
		End If
		
	End Sub
	
	
	''' <summary>
	''' Adds or extends a block for one day. suite means the block at ind is still open through
	''' midnight, and both suite and ind are returned updated for the next day. s1 and s2 are
	''' seconds after currdate's midnight.
	''' </summary>
	Private Sub calcul(ByRef suite As Boolean, ByRef ind As Short, ByRef s1 As Integer, ByRef s2 As Integer, ByRef currdate As Date)
        Dim d1 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Second, s1, currdate)
        Dim d2 As Date = DateAdd(Microsoft.VisualBasic.DateInterval.Second, s2, currdate)
		
        ' An end earlier than the start is replaced by 23:59 of the same day.
        If DateDiff(Microsoft.VisualBasic.DateInterval.Second, d2, d1) > 0 Then
            d2 = DateAdd(Microsoft.VisualBasic.DateInterval.Second, 86340, currdate)
        End If
		
		If suite Then
			' A day that starts at midnight continues the open block. If it also ends at 86340 the
			' block stays open; otherwise the block ends at today's end time.
			If s1 = 0 Then
				If s2 = 86340 Then
					suite = True
				Else
					suite = False
                    Cal.set_TBEnd(ind, CStr(d2))
				End If
			Else
                ' Today starts later than midnight, so the open block closes at 23:59 yesterday
                ' and a new block is started for today.
                Cal.set_TBEnd(ind, CStr(DateAdd(Microsoft.VisualBasic.DateInterval.Second, -60, currdate)))
				If Cal.TBNextEmpty = -1 Then
					Cal.TBMax = Cal.TBMax + 1
				End If
				ind = Cal.TBNextEmpty
				If m_CalendarType = 6 Then
					Cal.set_TBResource(ind, Cal.ResourceNum(GComboPT.Text))
				Else
					Cal.set_TBResource(ind, 0)
				End If
                Cal.set_TBBeg(ind, CStr(d1))
				' An end at exactly 23:59 leaves the new block's end unset and open, so the next
				' day or the caller sets it. For example, Mon and Tue at 00:00 to 23:59 with Wed
				' unchecked gives one block from Mon 00:00 to Tue 23:59.
				If s2 <> 86340 Then
                    Cal.set_TBEnd(ind, CStr(d2))
					suite = False
				Else
					suite = True
				End If
			End If
			
		Else
			If Cal.TBNextEmpty = -1 Then
				Cal.TBMax = Cal.TBMax + 1
			End If
			ind = Cal.TBNextEmpty
			If m_CalendarType = 6 Then
				Cal.set_TBResource(ind, Cal.ResourceNum(GComboPT.Text))
			Else
				Cal.set_TBResource(ind, 0)
			End If
            Cal.set_TBBeg(ind, CStr(d1))
			If s2 <> 86340 Then
                Cal.set_TBEnd(ind, CStr(d2))
				suite = False
			Else
				suite = True
			End If
		End If
		
	End Sub
	
	Private Sub LoadMessage()
		
        Me.Text = GGlobal.MMessage.FindMessage(49, 0)

        For i As Integer = 1 To 7
            chkDay(i).Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetDayLabel(CType(i, GUI.GDeclaration.EGUIDaylabel)) & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(57)
            lblStartDay(i).Text = GGlobal.MMessage.FindMessage(49, 1)
            lblEndDay(i).Text = GGlobal.MMessage.FindMessage(49, 2)
        Next i

		lblDeb.Text = GGlobal.MMessage.FindMessage(49, 1)
		lblEnd.Text = GGlobal.MMessage.FindMessage(49, 2)
        lblPeriod.Text = GGlobal.MMessage.FindMessage(49, 10)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(4)
        cmdOk.Text = GGlobal.MMessage.FindMessage(49, 4)
		fraDate.Text = GGlobal.MMessage.FindMessage(49, 5)
		
		' The confirmation question, its title and the two error texts are kept for cmdOk_Click.
		q1 = GGlobal.MMessage.FindMessage(49, 6)
		q1t = GGlobal.MMessage.FindMessage(49, 7)
		e1 = GGlobal.MMessage.FindMessage(49, 8)
		e2 = GGlobal.MMessage.FindMessage(49, 9)
	End Sub
	
	Private Sub LoadCombo()
		' Lists the period types for this company, calendar code and calendar type. The code is
		' trimmed because it is the bound value, and the displayed text joins the code and the
		' label.
		Dim SQL As String = "SELECT ltrim(rtrim(Code)) as PTCode,Code+' '+Label As CodeLabel "
		
		SQL = SQL & " FROM PeriodType"
		' The GBString's VBtoSQLEgal result is appended directly after the column name.
		SQL = SQL & " WHERE CompanyCode" & (CalendarCompanyCode.VBtoSQLEgal)
		SQL = SQL & " AND Calendar_Code" & (CalendarCode.VBtoSQLEgal)
		SQL = SQL & " AND Calendar_Type= " & CStr(m_CalendarType)
		SQL = SQL & " ORDER BY Code,Label"
		
		GComboPT.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		GComboPT.SQL = SQL
		
		GComboPT.BoundColumn = "PTCode"
		GComboPT.ListField = "CodeLabel"
	End Sub
	
	Private Sub UpdateContext()
        ' OK is enabled only when the period is valid, every checked day has valid times, and, for
        ' CalendarList, a period type is selected.
        If frmLoaded Then
            ' Vérifie les champs dates
            Dim Ok As Boolean = True
            Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsPeriodFieldValid(mskDateDeb.Text, mskDateEnd.Text, lblDeb, lblEnd)
            Dim index As Integer
            For index = 1 To 7
                ' Time masks are editable only for checked days.
                mskStartDayList(index).GEnabled = (chkDay(index).CheckState = CheckState.Checked)
                mskEndDayList(index).GEnabled = (chkDay(index).CheckState = CheckState.Checked)
                If chkDay(index).CheckState = CheckState.Checked Then
                    Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsTimePeriodFieldValid(mskStartDayList(index).Text, mskEndDayList(index).Text, lblStartDay(index), lblEndDay(index), "00:00")
                Else
                    ' Unchecked days are passed to IsFieldValid as valid, so their labels show no
                    ' error state.
                    UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, lblStartDay(index))
                    UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(True, lblEndDay(index))
                End If
            Next index
            ' The period-type selection is required only for the CalendarList type.
            Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not ((m_CalendarType = GData.GDeclaration.ECalendarType.CalendarList) And GComboPT.BoundText = ""), lblPeriod)
            cmdOk.Enabled = Ok
        End If
	End Sub

    ''' <summary>
    ''' mvarCal and Cal are the same field; cmdOk_Click uses the field and UpdateCalendar and calcul
    ''' use the property.
    ''' </summary>
    Public Property Cal() As AxSCHEDOCXLib.AxSchedOCX Implements GUIData.IfrmCalendarDays.Cal
        Get
            Return mvarCal
        End Get
        Set(ByVal Value As AxSCHEDOCXLib.AxSchedOCX)
            mvarCal = Value
        End Set
    End Property

    ''' <summary>
    ''' True from Load onward, and False only once the user answers Yes or No in cmdOk_Click.
    ''' </summary>
    Public Property CalCancel() As Boolean Implements GUIData.IfrmCalendarDays.CalCancel
        Get
            Return mvarCalCancel
        End Get
        Set(ByVal Value As Boolean)
            mvarCalCancel = Value
        End Set
    End Property

    Public Property CalendarCode() As GBasic.GBString Implements GUIData.IfrmCalendarDays.CalendarCode
        Get
            Return mvarCalendarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendarCode = Value
        End Set
    End Property

    Public Property CalendarCompanyCode() As GBasic.GBString Implements GUIData.IfrmCalendarDays.CalendarCompanyCode
        Get
            Return mvarCalendarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendarCompanyCode = Value
        End Set
    End Property

	Private Sub _mskEndDay_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mskEndDay_1.Change, _mskEndDay_2.Change, _mskEndDay_3.Change, _mskEndDay_4.Change, _mskEndDay_5.Change, _mskEndDay_6.Change, _mskEndDay_7.Change
		UpdateContext()
	End Sub
	
	Private Sub _mskStartDay_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _mskStartDay_1.Change, _mskStartDay_2.Change, _mskStartDay_3.Change, _mskStartDay_4.Change, _mskStartDay_5.Change, _mskStartDay_6.Change, _mskStartDay_7.Change
		UpdateContext()
	End Sub
End Class
