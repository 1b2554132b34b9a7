' Lets a user assign a period type to each weekday over a date range, then writes the result into
' a scheduler control supplied by the caller. On load, seven weekday combos are filled from the
' PeriodType table for the given company and calendar, and the two date fields are preset to the
' configured start and end dates. OK checks the range against the configured limits and asks
' whether existing slots should be cleared. If so, it trims, splits or deletes slots that overlap
' the range. UpdateCalendar then adds one slot for each run of consecutive days whose combo
' matches a resource name. CalCancel tells the caller whether the edit was abandoned.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports GUI

''' <summary>
''' Through IfrmCalendarDays a caller sets CalendarCode, CalendarCompanyCode and Cal before the form
''' loads, and reads CalCancel after it closes.
''' </summary>
Friend Class frmCalendarDays
    Inherits System.Windows.Forms.Form
    Implements IfrmCalendarDays

	'Define the calendar code for which we call the form
	Public Property CalendarCode() As GBasic.GBString Implements IfrmCalendarDays.CalendarCode
        Set(ByVal Value As GBasic.GBString)
			mvarCalendarCode = Value
		End Set
        Get
            Return (mvarCalendarCode)
        End Get
    End Property
    ''' <summary>
    ''' LoadCombo reads this during Load, so it must be assigned before the form loads. It is set to
    ''' Nothing when the form closes.
    ''' </summary>
    Private mvarCalendarCode As New GBasic.GBString
    Public Property CalendarCompanyCode() As GBasic.GBString Implements IfrmCalendarDays.CalendarCompanyCode
        Get
            Return mvarCalendarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCalendarCompanyCode = value
        End Set
    End Property
    ''' <summary>
    ''' Used only as a filter in the LoadCombo query.
    ''' </summary>
    Private mvarCalendarCompanyCode As New GBasic.GBString
    'Flag for Cancel button
    Public Property CalCancel() As Boolean Implements IfrmCalendarDays.CalCancel
        Get
            Return mvarCalCancel
        End Get
        Set(ByVal value As Boolean)
            mvarCalCancel = value
        End Set
    End Property
    ''' <summary>
    ''' Set True at load and on a Cancel answer. It becomes False only once OK passes both date
    ''' checks and the question is answered with something other than Cancel.
    ''' </summary>
    Private mvarCalCancel As Boolean
	'Keep the active calendar control
    Public Property Cal() As AxSCHEDOCXLib.AxSchedOCX Implements IfrmCalendarDays.Cal
        Get
            Return mvarCal
        End Get
        Set(ByVal value As AxSCHEDOCXLib.AxSchedOCX)
            mvarCal = value
        End Set
    End Property
    ''' <summary>
    ''' The scheduler control is edited in place: cmdOk_Click reshapes its slots and UpdateCalendar
    ''' adds new ones, so it must be assigned before OK is pressed.
    ''' </summary>
    Private mvarCal As AxSCHEDOCXLib.AxSchedOCX
    Private MyForm As New GUI.GForm

    ''' <summary>
    ''' Message indexes within message group 44, read by LoadMessage.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EDlbldeb = 1
        EDlblend = 2
        ELOK = 4
        ELFraDate = 5
        ELQ1 = 6
        ELQ1t = 7
        ELE1 = 8
        ELE2 = 9
    End Enum
    ''' <summary>
    ''' Prompt and error texts filled by LoadMessage and used by cmdOk_Click.
    ''' </summary>
    Dim q1 As String
    Dim q1t As String
    Dim e1 As String
    Dim e2 As String
    'Cancel button
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Closes without touching the scheduler, and CalCancel keeps the True set at load.
        Me.Close()
    End Sub
	'OK Button
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim MessageB As New GUI.GMessageBox
        Dim ErrorM As New GUI.GErrorMessage
        Dim ii As Short
        Dim n_i As Short
        Dim j As Short
        Dim t As Short
        Dim DateDeb As Date
        Dim DateEnd As Date

        'Save dates as date
        DateDeb = CDate(mskDateDeb.Text)
        DateEnd = CDate(mskDateEnd.Text)
        ' DateDiff(interval, a, b) is b minus a, so a positive first term means the configured
        ' StartDate is later than DateDeb. A negative second term means DateEnd is past the
        ' configured EndDate.
        If DateDiff(Microsoft.VisualBasic.DateInterval.Second, DateDeb, UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value) > 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Second, DateEnd, UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value) < 0 Then
            GErrorMessage.DisplaySingleMessage(e1)
            Exit Sub
        End If
        ' A start later than the end is refused. Equal dates pass and give a one-day range.
        If (DateDiff(Microsoft.VisualBasic.DateInterval.Second, DateEnd, DateDeb)) > 0 Then
            GErrorMessage.DisplaySingleMessage(e2)
            Exit Sub
        End If

        ' Yes clears overlapping slots before adding. Cancel leaves everything unchanged. Any
        ' other answer adds slots without clearing.
        t = CType(GMessageBox.QuestionWithCancel(q1, q1t), GBasic.GReturnAction)
        CalCancel = False

        'Adujust time limite as beginning of mvarNextDay
        DateEnd = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, DateEnd)
        'Search for non matching variables
        If t = GBasic.GReturnAction.VBYes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' When no slot is free, scan every slot below TBMax. Otherwise scan only up to the slot before
            ' the first free one.
            If Cal.TBNextEmpty = -1 Then
                ii = Cal.TBMax - 1
            Else
                ii = Cal.TBNextEmpty - 1
            End If

            For j = 0 To ii
                ' Only occupied slots (TBIsEmpty returns 0) are compared with the new range, whose
                ' DateEnd is now midnight after the last chosen day.
                If Cal.TBIsEmpty(j) = 0 Then
                    'Check that there is slot
                    If Not (DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBEnd(j)), DateDeb) >= 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBBeg(j)), DateEnd) <= 0) Then
                        ' Reached only for slots that overlap the range, meaning the slot neither
                        ' ends by DateDeb nor starts at or after DateEnd. This branch takes slots
                        ' that start inside the range. With DateDeb on day 1 and DateEnd on day
                        ' 11, a slot from day 5 to day 20 has its start moved to day 11. A slot
                        ' from day 5 to day 9, or one ending exactly on day 11, is deleted.
                        If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBBeg(j)), DateDeb) <= 0 And DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBBeg(j)), DateEnd) >= 0 Then
                            'Case: ==============================================================================================================================
                            '       !----------the new stuff---------------}
                            '       DateDeb           DateEnd
                            '   !------slot A-----------}
                            '-------================-----------------==========
                            If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBEnd(j)), DateEnd) < 0 Then
                                'Case: ==============================================================================================================================
                                '       !----------the new stuff---------------}
                                '       DateDeb                         DateEnd
                                '                   !------slot A-----------}
                                '-------=================-----------------==========
                                Cal.TBBeg(j) = CStr(DateEnd)
                            Else
                                'Case: ==============================================================================================================================
                                '       !----------the new stuff---------------}
                                '       DateDeb                         DateEnd
                                '                   !--slot A-}
                                '-------=================-----------------==========
                                Cal.TBDelete(j) = 1
                                ' Removing a slot changes the table, so the slot count and the
                                ' last slot scanned are lowered to match.
                                Cal.TBMax = (Cal.TBMax - 1)
                                ii = ii - 1
                                ' Setting j to -1 makes Next j continue at 0, so the table is
                                ' rescanned from its first slot after every deletion.
                                j = -1
                            End If
                        Else
                            ' The slot starts before DateDeb and ends inside the range, so its end
                            ' is cut back to DateDeb. For example, a slot from day -3 to day 5
                            ' becomes day -3 to day 1.
                            If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBBeg(j)), DateDeb) > 0 And DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBEnd(j)), DateEnd) >= 0 Then
                                'Case: ==============================================================================================================================
                                '       !----------the new stuff---------------------------}
                                '       DateDeb                                DateEnd
                                '           !-------................=======----------}
                                '-------=================....................=============
                                Cal.TBEnd(j) = CStr(DateDeb)
                            Else
                                ' The slot reaches past both ends of the range, so it is split.
                                ' The original keeps the part before DateDeb, and a copy on the
                                ' same resource takes the part from DateEnd to the old end.
                                If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBBeg(j)), DateDeb) > 0 And DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Cal.TBEnd(j)), DateEnd) < 0 Then
                                    'Case: ==============================================================================================================================
                                    '       !----------the new stuff---------------------------}
                                    '       DateDeb                    DateEnd
                                    '           !-------................----}
                                    '-------=================............-----------------------
                                    If Cal.TBNextEmpty = -1 Then
                                        ' When TBNextEmpty reports no free slot, TBMax is raised
                                        ' by one before the free index is read into n_i.
                                        Cal.TBMax = Cal.TBMax + 1
                                    End If
                                    n_i = Cal.TBNextEmpty
                                    Cal.TBResource(n_i) = Cal.TBResource(j)
                                    Cal.TBBeg(n_i) = CStr(DateEnd)
                                    Cal.TBEnd(n_i) = Cal.TBEnd(j)
                                    ' The original end is overwritten only after it has been
                                    ' copied to the new slot.
                                    Cal.TBEnd(j) = CStr(DateDeb)
                                End If
                            End If
                        End If
                    End If
                End If
            Next j
        ElseIf t = GBasic.GReturnAction.VBCancel Then 
            ' Exits before UpdateCalendar and Close, so the form stays open for another attempt.
            CalCancel = True
            Exit Sub
        Else
            'Update, no need to check
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        End If
        'Update total calendar
        UpdateCalendar()
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Close()
    End Sub

    Private Sub frmCalendarDays_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		MyForm.Frm = Me
		MyForm.CenterScreen()
		' LoadCombo builds its query from CalendarCode and CalendarCompanyCode, which is why both
		' must be set before Load.
		LoadCombo()
		'Set dates to actual value
		mskDateDeb.Text = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.DateFormatString()
		mskDateEnd.Text = UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.DateFormatString()
		LoadMessage()
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Stays True unless OK gets past validation, so closing the form any other way reports a
		' cancel.
		CalCancel = True
		' Taken after the layout is set up, so the form cannot shrink below its loaded size.
		Me.MinimumSize = Me.Size
		' Sets the OK button state for the preset dates.
		UpdateContext()
    End Sub

    'Load Periods type Combos
    Private Sub LoadCombo()
        Dim q As String
        'load Combos
        q = "SELECT ltrim(rtrim(Code)) as PTCode,Code+ ' ' + Label As CodeLabel"
        ' Code is trimmed into PTCode, the bound column. UpdateCalendar compares its value with
        ' resource names, so a trimmed code must equal a resource name for that weekday to produce
        ' slots. The user sees CodeLabel.
        q = q & " FROM PeriodType "
        q = q & " WHERE CompanyCode " & CalendarCompanyCode.VBtoSQLEgal
        q = q & " AND Calendar_Code " & CalendarCode.VBtoSQLEgal
        q = q & " AND Calendar_Type= " & 3
        q = q & " ORDER BY Code,Label"
        'Load Combobox Days
        GComboMonday.DSN=UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        ' All seven combos share one query and data source. Each differs only in the weekday it
        ' stands for in UpdateCalendar.
        GComboMonday.SQL=q
        GComboMonday.BoundColumn="PTCode"
        GComboMonday.ListField="CodeLabel"
        GComboTuesday.DSN=UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboTuesday.SQL=q
        GComboTuesday.BoundColumn="PTCode"
        GComboTuesday.ListField="CodeLabel"
        GComboWed.DSN=UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboWed.SQL=q
        GComboWed.BoundColumn="PTCode"
        GComboWed.ListField="CodeLabel"
        GCombothursday.DSN=UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GCombothursday.SQL=q
        GCombothursday.BoundColumn="PTCode"
        GCombothursday.ListField="CodeLabel"
        GComboFriday.DSN=UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboFriday.SQL=q
        GComboFriday.BoundColumn="PTCode"
        GComboFriday.ListField="CodeLabel"
        GComboSat.DSN=UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboSat.SQL=q
        GComboSat.BoundColumn="PTCode"
        GComboSat.ListField="CodeLabel"
        GComboSunday.DSN=UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboSunday.SQL=q
        GComboSunday.BoundColumn="PTCode"
        GComboSunday.ListField="CodeLabel"

    End Sub

    Private Sub frmCalendarDays_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Resume Next lets every combo try to close its connection even if an earlier close fails.
        On Error Resume Next
        'Close connections to tables
        GComboMonday.GConnectClose()
        GComboTuesday.GConnectClose()
        GComboWed.GConnectClose()
        GCombothursday.GConnectClose()
        GComboFriday.GConnectClose()
        GComboSat.GConnectClose()
        GComboSunday.GConnectClose()
        'For KO memory
        MyForm = Nothing
        CalendarCode = Nothing
    End Sub

    ''' <summary>
    ''' Works per resource: each day from DateBegin up to the day after the end date is visited. A
    ''' day whose weekday combo has the resource's name as its bound code opens or extends a run,
    ''' and a non-matching day closes it. Existing slots are not checked here, so without the Yes
    ''' branch in cmdOk_Click new slots can overlap old ones.
    ''' </summary>
    Private Sub UpdateCalendar()
        Dim TbMaxVar As Short
        Dim j As Short
        Dim DateFinStart As Date
        Dim DateBegin As Date
        Dim TheDate As Date

        Dim HasCreate As Boolean
        Dim i As Short
        Dim n_i As Short

        'retrieve dates as date
        DateFinStart = CDate(mskDateEnd.Text)
        'Adujust time limite as beginning of mvarNextDay
        DateFinStart = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, DateFinStart)
        DateBegin = CDate(mskDateDeb.Text)

        ' Resources are scanned up to the first free index, or all ResMax entries when none is
        ' free.
        If Cal.ResNextEmpty = -1 Then
            TbMaxVar = Cal.ResMax
        Else
            TbMaxVar = Cal.ResNextEmpty
        End If

        For j = 0 To TbMaxVar - 1
            If Not Cal.ResIsEmpty(j) Then
                ' HasCreate and i track one open run per resource, and i = -1 means no slot is
                ' open yet.
                HasCreate = False
                i = -1
                TheDate = DateBegin
                ' Stops when TheDate reaches DateFinStart, so each day of the chosen range is
                ' visited once.
                Do Until DateDiff(DateInterval.Day, TheDate, DateFinStart) = 0
                    ' Weekday counts Sunday as 1 by default, the same numbering FirstDayOfWeek
                    ' uses, so each term pairs a day with its own combo.
                    If (Microsoft.VisualBasic.DateAndTime.Weekday(TheDate) = FirstDayOfWeek.Monday And GComboMonday.BoundText = Cal.ResName(j)) Or (Microsoft.VisualBasic.DateAndTime.Weekday(TheDate) = FirstDayOfWeek.Tuesday And GComboTuesday.BoundText = Cal.ResName(j)) Or (Microsoft.VisualBasic.DateAndTime.Weekday(TheDate) = FirstDayOfWeek.Wednesday And GComboWed.BoundText = Cal.ResName(j)) Or (Microsoft.VisualBasic.DateAndTime.Weekday(TheDate) = FirstDayOfWeek.Thursday And GCombothursday.BoundText = Cal.ResName(j)) Or (Microsoft.VisualBasic.DateAndTime.Weekday(TheDate) = FirstDayOfWeek.Friday And GComboFriday.BoundText = Cal.ResName(j)) Or (Microsoft.VisualBasic.DateAndTime.Weekday(TheDate) = FirstDayOfWeek.Saturday And GComboSat.BoundText = Cal.ResName(j)) Or (Microsoft.VisualBasic.DateAndTime.Weekday(TheDate) = FirstDayOfWeek.Sunday And GComboSunday.BoundText = Cal.ResName(j)) Then
                        ' A slot is created only on the first matching day of a run. Later
                        ' matching days just extend it.
                        If Not HasCreate Then
                            If Cal.TBNextEmpty = -1 Then
                                Cal.TBMax = Cal.TBMax + 1
                            End If
                            i = Cal.TBNextEmpty()
                            Cal.TBResource(i) = j
                            Cal.TBBeg(i) = CStr(TheDate)
                            HasCreate = True
                        Else
                            HasCreate = True
                        End If
                        'there is a slot

                    Else
                        HasCreate = False
                        ' The first non-matching day closes the open run. Of the three writes to
                        ' TBEnd only the last one stays, ending the slot one second before this
                        ' day starts. With dates that carry no time, a run of Monday and Tuesday
                        ' closed by Wednesday ends at Tuesday 23:59:59.
                        If i <> -1 Then
                            Cal.TBEnd(i) = CStr(TheDate)
                            Cal.TBEnd(i) = CStr(DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, TheDate))
                            Cal.TBEnd(i) = CStr(DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, TheDate))
                            i = -1
                        End If
                    End If
                    TheDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, TheDate)
                Loop
                ' A run still open when the loop ends is closed at DateFinStart, midnight after
                ' the last chosen day, not one second earlier.
                If i <> -1 Then
                    Cal.TBEnd(i) = CStr(TheDate)
                End If
            End If
        Next j
    End Sub

    Private Sub LoadMessage()
		Dim myTranslator As GUI.GTranslator 
        ' Form texts come from message group 44, indexed by ELabel.
        Me.Text = GGlobal.MMessage.FindMessage(44, ELabel.ETitle)
		myTranslator = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator
		
		' Each day label is the translator's day name with its colon text appended.
		lblSunday.Text = myTranslator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIEDLSunday) & myTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColon) 
		lblMonday.Text = myTranslator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIEDLMonday) & myTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColon)
		lblTuesday.Text = myTranslator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIEDLTuesday) & myTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColon)
		lblWed.Text = myTranslator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIEDLWednesday) & myTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColon)
		lblthursday.Text = myTranslator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIEDLThursday) & myTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColon)
		lblFriday.Text = myTranslator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIEDLFriday) & myTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColon)
		lblSaturday.Text = myTranslator.GetDayLabel(GUI.GDeclaration.EGUIDaylabel.EGUIEDLSaturday) & myTranslator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColon)
		myTranslator = Nothing
        lblDeb.Text = GGlobal.MMessage.FindMessage(44, ELabel.EDlbldeb)
        lblEnd.Text = GGlobal.MMessage.FindMessage(44, ELabel.EDlblend)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GGlobal.MMessage.FindMessage(44, ELabel.ELOK)
        fraDate.Text = GGlobal.MMessage.FindMessage(44, ELabel.ELFraDate)
        ' Kept in fields because cmdOk_Click shows them only after the user presses OK.
        q1 = GGlobal.MMessage.FindMessage(44, ELabel.ELQ1)
        q1t = GGlobal.MMessage.FindMessage(44, ELabel.ELQ1t)
        e1 = GGlobal.MMessage.FindMessage(44, ELabel.ELE1)
        e2 = GGlobal.MMessage.FindMessage(44, ELabel.ELE2)

    End Sub

    Private Sub mskDateDeb_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateDeb.Change
        ' Every edit of either date field re-runs the validity check.
        UpdateContext()
    End Sub

    Private Sub mskDateEnd_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDateEnd.Change
        UpdateContext()
    End Sub

    Private Sub UpdateContext()
        Dim IsValid As Boolean
        ' The two labels are passed along with the texts. While this returns False, OK stays
        ' disabled, so the CDate calls in cmdOk_Click only see dates that passed this check.
        IsValid = UpgradeSupport.GUIGUIGlobal_definst.GU.IsPeriodFieldValid(mskDateDeb.Text, mskDateEnd.Text, lblDeb, lblEnd)

        cmdOK.Enabled = IsValid
    End Sub

End Class
