' Edits one calendar in an MDI child window: its label, its default period type, its period types
' and the dated periods of each type. Load finds the calendar from the public code fields and
' shows its period types in a grid, a combo and the scheduler, where each type is a resource row
' and each stored period a time block. Block edits pass through ControlTB, which merges blocks of
' one type, and Ajustement, which drops empty or zero-length blocks. OK rewrites every period in
' one transaction. The shared Modify flag decides whether OK saves and whether closing asks first.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class mdiCalendar
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by the caller before the form loads; with CalendarCompanyCode and CalendarType it
    ''' selects the calendar in Load and filters the period-type grid query in LoadListPeriodType.
    ''' </summary>
    Public CalendarCode As New GBasic.GBString
    Public CalendarCompanyCode As New GBasic.GBString
    Public PeriodCodeDer As New GBasic.GBString
    ''' <summary>
    ''' Used only by the FindCalendar lookup and the grid query; everything else reads
    ''' Calendar.CType once the calendar is found.
    ''' </summary>
    Public CalendarType As GData.GDeclaration.ECalendarType
    ''' <summary>
    ''' Filled by FindCalendar in Load; holds the code, company, type, label and default period type
    ''' that the other methods read and that cmdOk_Click writes back.
    ''' </summary>
    Dim Calendar As New GData.GCalendar

    ''' <summary>
    ''' Key under which this form is registered in the main form's MDIs collection; set in
    ''' Form_Initialize_Renamed and used again in Closing to unregister it.
    ''' </summary>
    Dim MDIKey As String
    ''' <summary>
    ''' Number of period types shown as scheduler resource rows; set by loadCalendar, raised by
    ''' CmdNew_Click, lowered by CmdDelete_Click, and copied into ResMax each time it changes.
    ''' </summary>
    Dim NbrPT As Integer
    ''' <summary>
    ''' Bar style for the next resource row; it counts down from 7 to 0 and wraps back to 7, so rows
    ''' 0 to 8 get 7, 6, 5, 4, 3, 2, 1, 0 and 7.
    ''' </summary>
    Dim NB As Short

    Dim PeriodOverlapTitle As String
    Dim PeriodNoOverlap As String
    Dim PeriodOverlapPeriod As String

    ''' <summary>
    ''' Code and label of each resource row in load order, sized NbrPT + 1 by loadCalendar.
    ''' </summary>
    Dim PeriodCodes() As String
    Dim PeriodLabels() As String
    Dim TabNbr As Short
    ''' <summary>
    ''' True when there are unsaved edits; set by every editing handler, cleared at the end of Load
    ''' and after a successful save.
    ''' </summary>
    Dim Modify As Boolean
    ''' <summary>
    ''' Index set by a right-click just before its context menu opens: a time block for the single
    ''' delete, a resource row for delete-all, so it refers to the right-click that opened the menu.
    ''' </summary>
    Dim ToDelete As Short
    Dim sDeleteAll As String
    ''' <summary>
    ''' Grid helper bound to TDBGrid1 in LoadListPeriodType; TL is the same grid, and the button
    ''' handlers read the selected period-type code from it.
    ''' </summary>
    Dim MyList As New GUI.GTDBGrid
    Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Grid column indexes for the period-type code and label.
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    ''' <summary>
    ''' Right to edit this type of calendar, read in Load from the cashier's permission for the
    ''' type; it stays False when the calendar is not found or its type has no check there.
    ''' </summary>
    Private AllowUpd As Boolean
    ''' <summary>
    ''' Help page name chosen in Load from the calendar type.
    ''' </summary>
    Private ms_helpFileTile As String
    ''' <summary>
    ''' Resource row being dragged in the scheduler, kept from TBPullDown until TBPullDownEnd.
    ''' </summary>
    Private mi_TBPullDownRes As Short
    ''' <summary>
    ''' Last period type picked in the combo; LoadCombo falls back to it when the calendar has no
    ''' default period type.
    ''' </summary>
    Private _defaultPeriodChosen As String
    ''' <summary>
    ''' False while Load runs, so that the change events raised while filling controls skip
    ''' UpdateContext and UpdateContextPT.
    ''' </summary>
    Private frmLoaded As Boolean
    ''' <summary>
    ''' True when the user may edit: admins always, others only when the calendar has no external
    ''' reference and belongs to their company.
    ''' </summary>
    Private IsOwner As Boolean
    Private Structure mt_TimeBlock
        Dim begDate As Date
        Dim endDate As Date
    End Structure
#Region "Labels"
    ''' <summary>
    ''' Message numbers in catalog 37 of GGlobal.MMessage, used by LoadMessage and by the context
    ''' menus.
    ''' </summary>
    Private Enum ELabel
        ETitlePriceCalendar = 0
        ECalColPeriodType = 1
        ECalColPeriod = 2
        ECalColNumPeriod = 3
        ECalColStartPeriod = 4
        ECalColEndPeriod = 5
        ECalColDurPeriod = 6
        ECalLegend = 7
        EPeriodOverlapTitle = 8
        EPeriodNoOverlap = 9
        EPeriodOverlapPeriod = 10
        ELTabCar = 12
        ELlblPricePT = 13
        ELTabDat = 14
        ELTabDay = 15
        ELOverlap = 16
        ElColptCode = 17
        ElColptLabel = 18
        ELlblDefaultPeriod = 21
        ELlblView = 22
        ELlblType = 26
        ELFraId = 29
        ELlblCode = 30
        EViewDay = 31
        EViewWeek = 32
        EViewMonth = 33
        EViewSaison = 34
        ELDayWeek = 35
        ELmnuDelete = 36
        ELmnuDeleteAll = 37
        ELfracontrol = 38
        ELcmdHOle = 39
        ETitleShowCalendar = 40 'Performance Calendar
        ELblShowPT = 41 ' Performance
        EViewHour = 42 ' Time View
    End Enum
#End Region
    Private Declare Function GetTickCount Lib "kernel32" () As Integer
    ''' <summary>
    ''' Closing raises mdiCalendar_Closing, which asks before discarding unsaved edits.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the day-of-week dialog on this form's own scheduler control, so the dialog works on
    ''' the blocks shown here; performance calendars get the automatic variant and are given the
    ''' calendar type.
    ''' </summary>
    Private Sub cmdDayWeek_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDayWeek.Click
        Dim calendarDaysForm As IfrmCalendarDays

        If Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow Then
            calendarDaysForm = New frmCalendarAutoDays
            CType(calendarDaysForm, frmCalendarAutoDays).m_CalendarType = Calendar.CType
        Else
            calendarDaysForm = New frmCalendarDays
        End If
        calendarDaysForm.CalendarCode.Value = Calendar.Code.Value
        calendarDaysForm.CalendarCompanyCode.Value = Calendar.CompanyCode.Value
        calendarDaysForm.Cal = schCalendar
        CType(calendarDaysForm, System.Windows.Forms.Form).ShowDialog()
        ' The dialog is modal, so the wait cursor only covers the refresh that follows it.
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.WaitCursor
        ' Any dialog that was not cancelled counts as an edit; nothing reaches the database until
        ' OK.
        If Not calendarDaysForm.CalCancel Then
            Me.Refresh()
            Modify = True
        End If
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ' ms_helpFileTile is chosen in Load from the calendar type.
        GGlobal.MHelp.DisplayTopic(Me.Handle.ToInt32, ms_helpFileTile)
    End Sub

    ''' <summary>
    ''' Hole runs Ajustement, so this command can also delete empty or zero-length blocks.
    ''' </summary>
    Private Sub cmdHole_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.WaitCursor
        Hole()
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Saves only when Modify is set; otherwise B stays True and the form just closes.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim B As Boolean
        Dim DtDB, DtFN As New GBasic.GBDate
        Dim PeriodTypeCode As New GBasic.GBString
        Dim PeriodTypeDer As GData.GPeriodType
        Dim i As Integer
        Dim Cpt As Short
        Dim NbrTB As Short
        Dim MyGUIErrorMessage As New GUI.GErrorMessage
        Dim MyPeriodType As New GData.GPeriodType
        B = True
        If Modify Then
            GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.WaitCursor
            ' Performance calendars are only cleaned by Ajustement; other types must also pass
            ' Overlap, which runs Ajustement itself and shows the clashing pair when it fails.
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow Then
                Ajustement()
            Else
                ' On a clash the save stops before any transaction starts and Modify stays True,
                ' so the user can change the blocks and press OK again.
                If Not Overlap() Then
                    GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.Default
                    Exit Sub
                End If
            End If
            ' Everything up to EndTransaction is one transaction, ended with B, so a failure in
            ' any step decides the outcome of the whole save.
            UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()

            Calendar.Label.Value = mskLabel.Text
            Calendar.PeriodType_Code.Value = GComboPT.BoundText
            ' A default period type that FindPeriodType no longer finds for this calendar is
            ' cleared rather than saved.
            If Calendar.PeriodType_Code.Value <> "" Then
                If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindPeriodType(Calendar.CompanyCode, Calendar.Code, Calendar.CType, Calendar.PeriodType_Code, MyPeriodType) Then
                    Calendar.PeriodType_Code.Value = ""
                End If
            End If
            ' The save replaces rather than compares: after the calendar row, every stored period
            ' of each resource row's type is deleted, then every block is added back.
            B = Calendar.Update(False)
            If B Then
                ' With ResNextEmpty at -1 all ResMax rows are counted; otherwise the first empty
                ' row bounds the loop. The block loop below uses the same rule with TBNextEmpty
                ' and TBMax.
                If schCalendar.ResNextEmpty = -1 Then
                    NbrTB = schCalendar.ResMax
                Else
                    NbrTB = schCalendar.ResNextEmpty
                End If
                For i = 0 To NbrTB - 1
                    PeriodTypeCode.Value = schCalendar.ResName(i)
                    PeriodTypeDer = New GData.GPeriodType
                    B = UpgradeSupport.GDataGDGlobal_definst.GD.FindPeriodType(Calendar.CompanyCode, Calendar.Code, Calendar.CType, PeriodTypeCode, PeriodTypeDer)
                    ' A type that is not found leaves B False, which ends the loop and fails the
                    ' save.
                    If B Then
                        B = PeriodTypeDer.DeleteAllPeriod(False)
                    End If
                    PeriodTypeDer = Nothing
                    If Not B Then Exit For
                Next i
            End If
            If B Then
                If schCalendar.TBNextEmpty = -1 Then
                    NbrTB = schCalendar.TBMax
                Else
                    NbrTB = schCalendar.TBNextEmpty
                End If
                For i = 0 To NbrTB - 1
                    ' Each non-empty block becomes one Period row of the type named on its
                    ' resource row.
                    If schCalendar.TBIsEmpty(i) = False Then
                        Dim PeriodDer As New GData.GPeriod
                        PeriodTypeCode.Value = schCalendar.ResName(schCalendar.TBResource(i))
                        ' The stored end is one second before the block's end: a block from 1 Jan
                        ' 00:00 to 1 Feb 00:00 is saved as 1 Jan 00:00:00 to 31 Jan 23:59:59, the
                        ' reverse of the shift in loadCalendar.
                        DtDB.Value = CDate(schCalendar.TBBeg(i))
                        ' note : le calendrier ne gère pas les secondes, il faut donc corriger StartDate et EndDate
                        DtFN.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, CDate(schCalendar.TBEnd(i)))
                        PeriodDer.CompanyCode.Value = Calendar.CompanyCode.Value
                        PeriodDer.Calendar_Code.Value = Calendar.Code.Value
                        PeriodDer.PeriodType_Code.Value = PeriodTypeCode.Value
                        PeriodDer.Calendar_Type = Calendar.CType
                        PeriodDer.EndDate.Value = DtFN.Value
                        PeriodDer.StartDate.Value = DtDB.Value
                        B = PeriodDer.AddNew(False)
                    End If
                    ' Only AddNew changes B inside this loop, so empty slots pass on the previous
                    ' result.
                    If Not B Then Exit For
                Next i
            End If
            UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(B)
            GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.Default
        End If
        ' On failure the form stays open with Modify still set, and the data layer's last error is
        ' shown.
        If B Then
            Modify = False
            Close()
        Else
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when no two blocks of the timeline share a moment. Touching blocks are accepted
    ''' rather than reported; Ajustement may still change the timeline. On failure it shows the
    ''' clashing pair itself and returns False.
    ''' </summary>
    Private Function Overlap() As Boolean
        Dim NbrTB As Short
        Dim i As Integer
        Dim j As Short
        Dim OverlapFound As Boolean
        OverlapFound = True
        ' Empty and zero-length blocks are deleted before any pair is compared.
        Ajustement()
        If schCalendar.TBNextEmpty = -1 Then
            NbrTB = schCalendar.TBMax
        Else
            NbrTB = schCalendar.TBNextEmpty
        End If
        For i = 0 To NbrTB - 1
            If schCalendar.TBIsEmpty(i) = False Then
                For j = 0 To NbrTB - 1
                    If (i <> j) Then
                        If (schCalendar.TBIsEmpty(j) = False) Then
                            ' Each pair is tested both ways: j starts at or before i's start and
                            ' ends at or after it, or j starts at or before i's end and ends at or
                            ' after it; And binds tighter than Or here. No resource is checked, so
                            ' blocks of different period types are compared too. Example: i from 1
                            ' Jan to 10 Jan and j from 5 Jan to 20 Jan match the second test and
                            ' are reported.
                            If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(i)), CDate(schCalendar.TBEnd(j))) >= 0 And
                            DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(i)), CDate(schCalendar.TBBeg(j))) <= 0 Or
                            DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(i)), CDate(schCalendar.TBBeg(j))) <= 0 And
                            DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(i)), CDate(schCalendar.TBEnd(j))) >= 0 Then
                                ' Blocks that only touch, with i ending exactly where a later j
                                ' begins, are not an overlap and are left as they are; the save
                                ' already stores each end one second earlier.
                                If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(i)), CDate(schCalendar.TBBeg(j))) = 0 And
                                    DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(i)), CDate(schCalendar.TBBeg(j))) > 0 Then
                                ElseIf DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(j)), CDate(schCalendar.TBBeg(i)), FirstDayOfWeek.Sunday) = 0 And
                                DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(j)), CDate(schCalendar.TBBeg(i)), FirstDayOfWeek.Sunday) > 0 Then
                                Else
                                    ' Shows both blocks with their period type and dates, then
                                    ' stops at the first clash found.
                                    MsgBox(PeriodOverlapPeriod & " " & schCalendar.ResName(schCalendar.TBResource(i)) & " " & schCalendar.TBBeg(i) & " - " &
                                            schCalendar.TBEnd(i) & vbCrLf & PeriodOverlapPeriod & " " & schCalendar.ResName(schCalendar.TBResource(j)) & " " &
                                            schCalendar.TBBeg(j) & " - " & schCalendar.TBEnd(j), MsgBoxStyle.Exclamation, PeriodOverlapTitle)
                                    Overlap = False
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    If OverlapFound = False Then Exit For
                Next j
            End If
            If OverlapFound = False Then Exit For
        Next i
        If OverlapFound = False Then Overlap()
        Overlap = True
    End Function
    Private Function Hole() As Boolean
        Dim DATE_FIN_BASE As New GBasic.GBDate
        Dim NbrTB As Short, i As Integer, Cpt, j As Short
        Dim DATE_DEB_BASE, DATE_DEB_ITERATION,
            DATE_FIN_ITERATION As New GBasic.GBDate
        ' Ajustement runs first, so empty and zero-length blocks are deleted before any gap is
        ' looked for.
        Ajustement()
        If schCalendar.TBNextEmpty = -1 Then
            NbrTB = schCalendar.TBMax
        Else
            NbrTB = schCalendar.TBNextEmpty
        End If
        For i = 0 To NbrTB - 1
            If schCalendar.TBIsEmpty(i) = False Then
                DATE_DEB_BASE.Value = CDate(schCalendar.TBBeg(i))
                DATE_DEB_BASE.Value = CDate(schCalendar.TBEnd(i))
                ' The moment one second after block i's end is what the other blocks' starts are
                ' compared with.
                DATE_DEB_BASE.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, 1, DATE_DEB_BASE.Value)
                For j = 0 To NbrTB - 1
                    If (i <> j) Then
                        If schCalendar.TBIsEmpty(j) = False Then
                            DATE_DEB_ITERATION.Value = CDate(schCalendar.TBBeg(j))
                            DATE_FIN_ITERATION.Value = CDate(schCalendar.TBEnd(j))
                            ' A block starting at or after that moment, with a start not after its
                            ' end, ends the inner search for block i.
                            If (DATE_DEB_BASE.IsInfOrEgalTo(DATE_DEB_ITERATION)) Then
                                If (DATE_DEB_ITERATION.IsInfOrEgalTo(DATE_FIN_ITERATION)) Then
                                    Exit For
                                End If
                            End If
                        End If
                        If j = NbrTB Then
                            MsgBox("trou")
                            Hole = False 'il y a un trou donc --> return
                            Exit Function
                        End If
                    End If
                Next j
            End If
        Next i
        Hole = True
    End Function

    ''' <summary>
    ''' Deletes every slot that is empty, lacks a begin or end, or does not end after it begins,
    ''' lowering TBMax by one for each. After any deletion the scan starts again from slot 0 with a
    ''' fresh slot count; the loop ends when a full pass deletes nothing or no slots are counted.
    ''' </summary>
    Private Sub Ajustement()
        Dim NbrTB As Integer, i As Short
        Dim DtD As Date, DtF As Date
        Dim Cont As Boolean
        Cont = False
        Do
            If schCalendar.TBNextEmpty = -1 Then
                NbrTB = schCalendar.TBMax
            Else
                NbrTB = schCalendar.TBNextEmpty
            End If
            If NbrTB > 0 Then
                For i = 0 To NbrTB - 1
                    If Not schCalendar.TBIsEmpty(i) Then
                        If schCalendar.TBBeg(i) = "" Or schCalendar.TBEnd(i) = "" Then
                            schCalendar.TBDelete(i) = 1
                            schCalendar.TBMax = schCalendar.TBMax - 1
                            Cont = False
                            Exit For
                        End If
                        ' Example: a block from 10:00 to 10:00 gives a difference of 0 seconds and
                        ' is deleted, as is one whose end comes before its begin.
                        If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(i)), CDate(schCalendar.TBEnd(i)), FirstDayOfWeek.Sunday) <= 0 Then
                            schCalendar.TBDelete(i) = 1
                            schCalendar.TBMax = schCalendar.TBMax - 1
                            Cont = False
                            Exit For
                        End If
                    Else
                        schCalendar.TBDelete(i) = 1
                        schCalendar.TBMax = schCalendar.TBMax - 1
                        Cont = False
                        Exit For
                    End If
                    ' Cont becomes True only after a slot passes, so a pass that reaches the end
                    ' without Exit For stops the Do loop.
                    Cont = True
                Next i
            Else
                Exit Do
            End If
        Loop Until Cont
    End Sub
    ''' <summary>
    ''' Merges block pi_TBNumber with the first other block of the same period type that touches or
    ''' overlaps it, deletes one of the two and returns False. It returns True when no such block
    ''' exists or when either date of this block is not a date. Each call merges at most one pair,
    ''' so callers repeat it until it returns True.
    ''' </summary>
    Private Function ControlTB(ByRef pi_TBNumber As Short) As Boolean
        Dim NombreTB As Integer, csTB As Short, ColTB As New Collection
        If Not (IsDate(schCalendar.TBEnd(pi_TBNumber))) Or Not (IsDate(schCalendar.TBBeg(pi_TBNumber))) Then
            ControlTB = True
            Exit Function
        End If
        If schCalendar.TBNextEmpty = -1 Then
            NombreTB = schCalendar.TBMax
        Else
            NombreTB = schCalendar.TBNextEmpty
        End If
        For csTB = 0 To NombreTB - 1
            ' Only blocks on the same resource row whose dates are both valid become candidates;
            ' the Collection is read from index 1.
            If ((csTB <> pi_TBNumber) And schCalendar.TBResource(csTB) = schCalendar.TBResource(pi_TBNumber)) Then
                If (IsDate(schCalendar.TBEnd(csTB))) And (IsDate(schCalendar.TBBeg(csTB))) Then
                    ColTB.Add(csTB)
                End If
            End If
        Next
        For csTB = 1 To ColTB.Count
            ' The other block covers this block's start: it begins at or before it and ends at or
            ' after it. This block takes over the other's start and the other is deleted; this
            ' block's end is extended to the other's end when that is later.
            If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(pi_TBNumber)), CDate(schCalendar.TBEnd(ColTB(csTB))), FirstDayOfWeek.Sunday) >= 0 And
                DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(pi_TBNumber)), CDate(schCalendar.TBBeg(ColTB(csTB))), FirstDayOfWeek.Sunday) <= 0 Then
                ' Example: this block from 5 Jan to 10 Jan and another from 1 Jan to 7 Jan give 1
                ' Jan to 10 Jan, and the other is deleted. A block ending exactly at this start
                ' also matches, so touching blocks of one type are merged.
                schCalendar.TBBeg(pi_TBNumber) = schCalendar.TBBeg(ColTB(csTB))
                If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(pi_TBNumber)), CDate(schCalendar.TBEnd(ColTB(csTB))), FirstDayOfWeek.Sunday) > 0 Then
                    schCalendar.TBEnd(pi_TBNumber) = schCalendar.TBEnd(ColTB(csTB))
                End If
                schCalendar.TBDelete(ColTB(csTB)) = 1
                schCalendar.TBMax = schCalendar.TBMax - 1
                ControlTB = False
                Exit Function
            End If
            ' The other block covers this block's end, so this end moves to the other's end and
            ' the other is deleted. Example: this from 1 Jan to 10 Jan and the other from 8 Jan to
            ' 15 Jan give 1 Jan to 15 Jan; an other block starting exactly at this end is merged
            ' too.
            If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(pi_TBNumber)), CDate(schCalendar.TBBeg(ColTB(csTB))), FirstDayOfWeek.Sunday) <= 0 And
            DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(pi_TBNumber)), CDate(schCalendar.TBEnd(ColTB(csTB))), FirstDayOfWeek.Sunday) >= 0 Then
                schCalendar.TBEnd(pi_TBNumber) = schCalendar.TBEnd(ColTB(csTB))
                schCalendar.TBDelete(ColTB(csTB)) = 1
                schCalendar.TBMax = schCalendar.TBMax - 1
                ControlTB = False
                Exit Function
            End If
            ' The other block lies inside this one, beginning no earlier and ending no later, so
            ' it is deleted and this block is left unchanged.
            If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(pi_TBNumber)), CDate(schCalendar.TBBeg(ColTB(csTB))), FirstDayOfWeek.Sunday) >= 0 And
            DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(pi_TBNumber)), CDate(schCalendar.TBEnd(ColTB(csTB))), FirstDayOfWeek.Sunday) <= 0 Then
                schCalendar.TBDelete(ColTB(csTB)) = 1
                schCalendar.TBMax = schCalendar.TBMax - 1
                ControlTB = False
                Exit Function
            End If
            If DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBBeg(pi_TBNumber)), CDate(schCalendar.TBBeg(ColTB(csTB))), FirstDayOfWeek.Sunday) >= 0 And
            DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(schCalendar.TBEnd(pi_TBNumber)), CDate(schCalendar.TBEnd(ColTB(csTB))), FirstDayOfWeek.Sunday) <= 0 Then
                schCalendar.TBDelete(pi_TBNumber) = 1
                schCalendar.TBMax = schCalendar.TBMax - 1
                ControlTB = False
                Exit Function
            End If
        Next
        ControlTB = True
    End Function
    ''' <summary>
    ''' Overlap runs Ajustement first, so this check can change the timeline.
    ''' </summary>
    Private Sub cmdOverlap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOverlap.Click
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.WaitCursor
        ' Only success is reported here; a clash has already been shown by Overlap.
        If Overlap() Then
            MsgBox(PeriodNoOverlap, MsgBoxStyle.Information, PeriodOverlapTitle)
        End If
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Switches the scheduler's first time scale between the view entries filled in LoadMessage,
    ''' with index 3 present only for performance calendars, while keeping the date the view starts
    ''' at.
    ''' </summary>
    Private Sub comboCalendar_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboCalendar.SelectedIndexChanged
        Dim pi_DateTimeViewDepart As String
        ' The view start is saved before the scale changes and written back after, so switching
        ' views keeps the same place in time.
        pi_DateTimeViewDepart = schCalendar.TSDateTimeView(0)
        ' Redraw is off while the settings change, so the control repaints once at the end.
        schCalendar.Redraw = False
        If comboCalendar.SelectedIndex = 1 Then
            schCalendar.DisplayMode = 0
            schCalendar.TSMajor(0) = 2
            schCalendar.TSMajorFormat(0) = 0
            schCalendar.TSMajorFontOrient(0) = 0
            schCalendar.TSMinor(0) = 4
            schCalendar.TSMinorFormat(0) = 0
            schCalendar.TSMajorPercent(0) = 40
            schCalendar.TSMinorFontSizePercent(0) = 60
        End If
        If comboCalendar.SelectedIndex = 0 Then
            schCalendar.DisplayMode = 0
            schCalendar.TSMajor(0) = 0
            schCalendar.TSMajorFormat(0) = 0
            schCalendar.TSMajorFontOrient(0) = 0
            schCalendar.TSMinor(0) = 2
            schCalendar.TSMinorFormat(0) = 0
            schCalendar.TSMajorPercent(0) = 40
            schCalendar.TSMinorFontSizePercent(0) = 60
        End If
        If comboCalendar.SelectedIndex = 2 Then
            schCalendar.DisplayMode = 0
            schCalendar.TSMajor(0) = 2
            schCalendar.TSMajorFormat(0) = 0
            schCalendar.TSMajorFontOrient(0) = 0
            schCalendar.TSMinor(0) = 4
            schCalendar.TSMinorFormat(0) = 14
            schCalendar.TSMajorPercent(0) = 0
            schCalendar.TSMinorFontSizePercent(0) = 15
        End If
        If comboCalendar.SelectedIndex = 3 Then
            schCalendar.DisplayMode = 0
            schCalendar.TSMajor(0) = 4
            schCalendar.TSMajorFormat(0) = 14
            schCalendar.TSMajorFontOrient(0) = 0
            schCalendar.TSMinor(0) = 5
            schCalendar.TSMinorFormat(0) = 7
            schCalendar.TSMajorPercent(0) = 45
            schCalendar.TSMinorFontSizePercent(0) = 8
        End If
        schCalendar.TSDateTimeView(0) = pi_DateTimeViewDepart
        ' Both thumb windows are reset after every switch.
        schCalendar.TSThumbWindow(0) = 0
        schCalendar.TSThumbWindow(1) = 0
        schCalendar.Redraw = True

    End Sub
    Private Sub mdiCalendar_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short
        Dim Shift As Short
        KeyCode = eventArgs.KeyCode

        ' KeyData keeps the modifier keys above the low 16 bits, so dividing by &H10000 leaves
        ' Shift as 1, Ctrl as 2 and Alt as 4, and 0 means none. Only a plain Delete on the first
        ' tab acts.
        Shift = eventArgs.KeyData \ &H10000
        If Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
            If SSTab1.SelectedIndex = 0 Then
                If cmdDelete.Enabled Then
                    KeyCode = 0
                    cmdDelete.PerformClick()
                End If
            End If
        End If
    End Sub

    Private Sub mdiCalendar_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Every error in this handler is skipped; each time the form is activated the grid is
        ' refreshed and the grid buttons are checked again.
        On Error Resume Next
        mskLabel.Focus()
        MyList.Refresh()
        UpdateContextPT()
    End Sub
    ''' <summary>
    ''' Registers the form under the current counter and advances the counter. Str puts a leading
    ''' space before a positive number, which Trim removes, so a counter of 5 gives the key "5".
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        MDIKey = VB.Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    End Sub
    Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' MdiParent is set before the form is registered, so it opens as a child of the main
        ' window.
        MdiParent = GGlobal.mdiMainForm
        GGlobal.mdiMainForm.Show()
        Call Form_Initialize_Renamed()
    End Sub
    Private Sub mdiCalendar_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Found As Boolean
        ' frmLoaded stays False until near the end, so the change events raised while filling
        ' controls skip the button updates.
        frmLoaded = False
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.WaitCursor
        GGlobal.mdiMainForm.CenterMDI(Me)
        lblCodeValue.BackColor = System.Drawing.SystemColors.Control
        mskType.GEnabled = False
        ' If the calendar is not found, the grid, the combo and AllowUpd are left unset, so the
        ' form shows read-only.
        Found = UpgradeSupport.GDataGDGlobal_definst.GD.FindCalendar(CalendarCompanyCode, CalendarCode, CalendarType, Calendar)
        ' Only a calendar with no ExternalRef can be edited by a non-admin; see the IsOwner rule
        ' just below.
        IsOwner = String.IsNullOrEmpty(Calendar.ExternalRef.Value)
        If GGlobal.UI.Cashier.IsAdmin Then
            IsOwner = True
        Else
            IsOwner = IsOwner And (GGlobal.UI.Company.Code.Value = Calendar.CompanyCode.Value)
        End If
        ' Each calendar type has its own update right and its own type name from catalog 34.
        If Found Then
            lblCodeValue.Text = Calendar.Code.Value
            mskLabel.Text = Calendar.Label.Value
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATActivity Then
                AllowUpd = GGlobal.UI.Cashier.Allow("SGDActivityCalendarUpd")
                mskType.Text = GGlobal.MMessage.FindMessage(34, 2)
            End If
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice Then
                AllowUpd = GGlobal.UI.Cashier.Allow("SGDPriceCalendarUpd")
                mskType.Text = GGlobal.MMessage.FindMessage(34, 3)
            End If
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATSale Then
                AllowUpd = GGlobal.UI.Cashier.Allow("SGDSaleCalendarUpd")
                mskType.Text = GGlobal.MMessage.FindMessage(34, 4)
            End If
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATWeather Then
                AllowUpd = GGlobal.UI.Cashier.Allow("SGDWeatherCalendarUpd")
                mskType.Text = GGlobal.MMessage.FindMessage(34, 1)
            End If
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATDayCode Then
                AllowUpd = GGlobal.UI.Cashier.Allow("SGDDayCodeCalendarUpd")
                mskType.Text = GGlobal.MMessage.FindMessage(34, 5)
            End If
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow Then
                AllowUpd = GGlobal.UI.Cashier.Allow("SGDShowCalendarUpd")
                mskType.Text = GGlobal.MMessage.FindMessage(34, 6)
            End If
            ' LoadListPeriodType sets TL, whose column captions LoadMessage writes.
            LoadListPeriodType()
            LoadCombo()
        End If
        LoadIcon()
        ' LoadMessage reads IsOwner and AllowUpd for the title and fills comboCalendar's items, so
        ' it has to come after both are set and before SelectedIndex is set.
        LoadMessage()
        ' Both time scales span the configured start and end dates.
        schCalendar.TSDateTimeBeg(0) = CStr(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value)
        schCalendar.TSDateTimeEnd(0) = CStr(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value)
        schCalendar.TSDateTimeBeg(1) = CStr(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.StartDate.Value)
        schCalendar.TSDateTimeEnd(1) = CStr(UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.EndDate.Value)
        loadCalendar()
        ' Setting the index raises comboCalendar_SelectedIndexChanged, which applies view 0; the
        ' lines that follow repeat part of that setup.
        comboCalendar.SelectedIndex = 0

        picCalendar.BackColor = System.Drawing.SystemColors.Control
        schCalendar.DisplayMode = 0
        schCalendar.TSMajor(0) = 0
        schCalendar.TSMajorFormat(0) = 0
        schCalendar.TSMajorFontOrient(0) = 0
        schCalendar.TSMinor(0) = 2
        schCalendar.TSMinorFormat(0) = 0
        ' The day-of-week dialog needs the update right only for price and performance calendars;
        ' further down it is disabled for every non-owner.
        If (Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice Or Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow) And Not AllowUpd Then
            cmdDayWeek.Enabled = False
        Else
            cmdDayWeek.Enabled = True
        End If
        ' Performance calendars have no default period type and no overlap button, matching
        ' cmdOk_Click, which only runs Ajustement for them.
        If Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow Then
            lblDefaultPeriod.Visible = False
            GComboPT.Visible = False
            cmdOverlap.Visible = False
            ms_helpFileTile = "GUIData_PerformanceCalendar.htm"
            cmdHelp.Enabled = True
        Else
            lblDefaultPeriod.Visible = True
            GComboPT.Visible = True
            cmdOverlap.Visible = True
            ms_helpFileTile = "GUIData_PriceCalendar.htm"
            cmdHelp.Enabled = True
        End If
        ' A non-owner gets a read-only form that also shows the owning company.
        If Not IsOwner Then
            mskLabel.GEnabled = False
            cmdDayWeek.Enabled = False
            cmdDelete.Enabled = False
            cmdNew.Enabled = False
            cmdOverlap.Enabled = False
            GComboPT.GEnabled = False
            PanelCalendar.Enabled = False
            lblCompanyCode.Visible = True
            lblCompanyCodeValue.Visible = True
            lblCompanyCodeValue.Text = Calendar.CompanyCode.Value

        Else
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False
        End If
        ' Filling the controls raises the label and combo change events, which set Modify; it is
        ' cleared here so a freshly loaded form has no pending edits.
        Modify = False
        frmLoaded = True
        Me.WindowState = FormWindowState.Maximized
        UpdateContext()
        GGlobal.mdiMainForm.Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub mdiCalendar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim MyGUIMessageBox As New GUI.GMessageBox
        Dim Typ As GData.GDeclaration.ECalendarType
        ' Only a user with the update right is asked about unsaved edits; answering No keeps the
        ' form open.
        If Modify And AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        Typ = Calendar.CType
        ' Errors from closing the combo's connection are skipped.
        On Error Resume Next

        GComboPT.GConnectClose()
        On Error GoTo 0
        ' Removes the key added in Form_Initialize_Renamed.
        If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
        ' When another form of this type is still open the list is not shown; otherwise the
        ' calendar list opens filtered to this calendar's type, read into Typ before the error
        ' handling changed.
        If GGlobal.UI.ReturnList Then
            If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()

                GUIData.frmCalendarList.CalendarType = Typ
                GGlobal.ShowFormList(GetType(GUIData.frmCalendarList))
            End If
        End If
    End Sub

    Private Sub LoadIcon()
        Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.Date")
        picCalendar.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.Date", 32, 32)
    End Sub

    ''' <summary>
    ''' Sets every caption from the message catalogs: 37 for this form's texts, indexed by ELabel,
    ''' and 39 for month, time-unit and weekday names. The title gets a read-only suffix when the
    ''' user is not an owner or lacks the update right.
    ''' </summary>
    Private Sub LoadMessage()
        If Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice Then
            Me.Text = GGlobal.MMessage.FindMessage(37, ELabel.ETitlePriceCalendar) & " " & Calendar.Code.Value
        ElseIf Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow Then
            Me.Text = GGlobal.MMessage.FindMessage(37, ELabel.ETitleShowCalendar) & " " & Calendar.Code.Value
        End If
        If Not IsOwner Or Not AllowUpd Then
            Me.Text &= " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If
        If Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice Then
            frmPT.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELlblPricePT) 'Filtre des caracteristiques
        ElseIf Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow Then
            frmPT.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELblShowPT) 'Filtre des caracteristiques
        End If
        schCalendar.ResColLabel(1) = GGlobal.MMessage.FindMessage(37, ELabel.ECalColPeriodType) 'CC period type
        schCalendar.ResColLabel(2) = GGlobal.MMessage.FindMessage(37, ELabel.ECalColPeriod) 'CC Period
        schCalendar.TBColLabel(0) = GGlobal.MMessage.FindMessage(37, ELabel.ECalColNumPeriod) 'CC ID period
        schCalendar.TBColLabel(1) = GGlobal.MMessage.FindMessage(37, ELabel.ECalColStartPeriod) 'CC Start period
        schCalendar.TBColLabel(2) = GGlobal.MMessage.FindMessage(37, ELabel.ECalColEndPeriod) 'CC End period
        schCalendar.TBColLabel(3) = GGlobal.MMessage.FindMessage(37, ELabel.ECalColDurPeriod)

        schCalendar.MonthNameStrings(0, 0) = GGlobal.MMessage.FindMessage(39, 0)
        schCalendar.MonthNameStrings(1, 0) = GGlobal.MMessage.FindMessage(39, 1)
        schCalendar.MonthNameStrings(2, 0) = GGlobal.MMessage.FindMessage(39, 2)
        schCalendar.MonthNameStrings(3, 0) = GGlobal.MMessage.FindMessage(39, 3)
        schCalendar.MonthNameStrings(4, 0) = GGlobal.MMessage.FindMessage(39, 4)
        schCalendar.MonthNameStrings(5, 0) = GGlobal.MMessage.FindMessage(39, 5)
        schCalendar.MonthNameStrings(6, 0) = GGlobal.MMessage.FindMessage(39, 6)
        schCalendar.MonthNameStrings(7, 0) = GGlobal.MMessage.FindMessage(39, 7)
        schCalendar.MonthNameStrings(8, 0) = GGlobal.MMessage.FindMessage(39, 8)
        schCalendar.MonthNameStrings(9, 0) = GGlobal.MMessage.FindMessage(39, 9)
        schCalendar.MonthNameStrings(10, 0) = GGlobal.MMessage.FindMessage(39, 10)
        schCalendar.MonthNameStrings(11, 0) = GGlobal.MMessage.FindMessage(39, 11)
        schCalendar.TimeUnitStrings(0) = GGlobal.MMessage.FindMessage(39, 12)
        schCalendar.TimeUnitStrings(1) = GGlobal.MMessage.FindMessage(39, 13)
        schCalendar.TimeUnitStrings(2) = GGlobal.MMessage.FindMessage(39, 14)
        schCalendar.TimeUnitStrings(3) = GGlobal.MMessage.FindMessage(39, 15)
        schCalendar.TimeUnitStrings(4) = GGlobal.MMessage.FindMessage(39, 16)
        schCalendar.TimeUnitStrings(5) = GGlobal.MMessage.FindMessage(39, 17)
        schCalendar.TimeUnitStrings(6) = GGlobal.MMessage.FindMessage(39, 18)
        schCalendar.TimeUnitStrings(7) = GGlobal.MMessage.FindMessage(39, 19)
        schCalendar.LegendTitle = GGlobal.MMessage.FindMessage(37, ELabel.ECalLegend) ' Legende
        ' Weekday slot 0 is Sunday and takes message 26; slots 1 to 6 take messages 20 to 25.
        schCalendar.WeekDayStrings(0, 0) = GGlobal.MMessage.FindMessage(39, 26) 'Dimanche
        schCalendar.WeekDayStrings(1, 0) = GGlobal.MMessage.FindMessage(39, 20) 'Lundi
        schCalendar.WeekDayStrings(2, 0) = GGlobal.MMessage.FindMessage(39, 21) 'Mardi
        schCalendar.WeekDayStrings(3, 0) = GGlobal.MMessage.FindMessage(39, 22) 'Mercredi
        schCalendar.WeekDayStrings(4, 0) = GGlobal.MMessage.FindMessage(39, 23) 'Jeudi
        schCalendar.WeekDayStrings(5, 0) = GGlobal.MMessage.FindMessage(39, 24) 'Vendredi
        schCalendar.WeekDayStrings(6, 0) = GGlobal.MMessage.FindMessage(39, 25) 'Samedi

        PeriodOverlapTitle = GGlobal.MMessage.FindMessage(37, ELabel.EPeriodOverlapTitle)
        PeriodNoOverlap = GGlobal.MMessage.FindMessage(37, ELabel.EPeriodNoOverlap)
        PeriodOverlapPeriod = GGlobal.MMessage.FindMessage(37, ELabel.EPeriodOverlapPeriod)

        cmdHelp.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
        SSTab1.TabPages(0).Text = GGlobal.MMessage.FindMessage(37, ELabel.ELTabCar) 'Caracteristique
        SSTab1.TabPages(1).Text = GGlobal.MMessage.FindMessage(37, ELabel.ELTabDat)
        cmdOverlap.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELOverlap) 'Controle des chevauchements
        cmdHole.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELcmdHOle)
        fraControl.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELfracontrol)
        lblDefaultPeriod.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELlblDefaultPeriod) 'CC Default Period
        lblView.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELlblView) 'View
        lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        lblType.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELlblType)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOk.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        fraId.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELFraId)
        lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)

        Dim Msg As String
        ' Items are inserted in the order of the view indexes handled in
        ' comboCalendar_SelectedIndexChanged; the fourth one exists only for performance
        ' calendars.
        Msg = GGlobal.MMessage.FindMessage(37, ELabel.EViewSaison) 'Saison1 Libelle
        comboCalendar.Items.Insert(0, Msg)
        Msg = GGlobal.MMessage.FindMessage(37, ELabel.EViewMonth) 'Mois
        comboCalendar.Items.Insert(1, Msg)
        Msg = GGlobal.MMessage.FindMessage(37, ELabel.EViewDay)
        comboCalendar.Items.Insert(2, Msg)
        If Calendar.CType = GData.GDeclaration.ECalendarType.ECATShow Then
            Msg = GGlobal.MMessage.FindMessage(37, ELabel.EViewHour) 'Heure
            comboCalendar.Items.Insert(3, Msg)
        End If
        cmdDayWeek.Text = GGlobal.MMessage.FindMessage(37, ELabel.ELDayWeek)
        sDeleteAll = GGlobal.MMessage.FindMessage(37, ELabel.ELmnuDeleteAll)
        TL.Columns(CCODE).Caption = GGlobal.MMessage.FindMessage(37, ELabel.ElColptCode) 'Type de periode code
        TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(37, ELabel.ElColptLabel) 'Type de periode label

        cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
    End Sub
    ''' <summary>
    ''' Binds TDBGrid1 to the period types of the calendar named by the public code fields, ordered
    ''' by code, and keeps the grid in TL for the button handlers.
    ''' </summary>
    Private Sub LoadListPeriodType()
        Dim req As String

        req = "SELECT Code, Label"
        req &= " FROM PeriodType"
        req &= " WHERE CompanyCode" & CalendarCompanyCode.VBtoSQLEgal
        req &= " AND Calendar_Code" & CalendarCode.VBtoSQLEgal
        req &= " AND Calendar_Type=" & CalendarType
        req &= " ORDER BY Code"

        MyList.List = TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = False
        MyList.Req = req
        MyList.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN, 2, 0.3)
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"
    End Sub

    ''' <summary>
    ''' OK is enabled only for an owner with the update right and a label that is not blank; nothing
    ''' happens before Load finishes.
    ''' </summary>
    Private Sub UpdateContext()
        Dim OK As Boolean

        If frmLoaded Then
            OK = AllowUpd And IsOwner
            OK = OK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(VB.Trim(mskLabel.Text) <> "", lblLabel)
            cmdOk.Enabled = OK
        End If
    End Sub
    ''' <summary>
    ''' Any pick counts as an edit and is remembered for the fallback in LoadCombo.
    ''' </summary>
    Private Sub GComboPT_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPT.Change
        Modify = True
        _defaultPeriodChosen = GComboPT.BoundText
        UpdateContext()
    End Sub
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub
    ''' <summary>
    ''' Builds the scheduler contents: one resource row per period type, ordered by code then label,
    ''' and one time block per stored period, ordered by start date within its type. Blocks share
    ''' one numbering across all types, with Cpt holding the next free slot.
    ''' </summary>
    Private Sub loadCalendar()
        Dim req, req1 As String
        Dim rd, rd1 As GBasic.GMDBResultSet
        rd = Nothing : rd1 = Nothing
        Dim i, j As Integer
        Dim Cpt As Short
        req = " SELECT ltrim(rtrim(Code)) as PTCode, Label"
        req &= " FROM PeriodType "
        req &= " WHERE CompanyCode " & Calendar.CompanyCode.VBtoSQLEgal
        req &= " AND Calendar_Code " & Calendar.Code.VBtoSQLEgal
        req &= " AND Calendar_Type= " & Calendar.CType
        req &= " ORDER BY Code,Label"
        UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(req, rd, NbrPT)

        schCalendar.ResMax = NbrPT
        ' Starts with 1000 block slots, and TBMax is raised when a type's periods would pass it:
        ' 990 blocks so far plus 20 more gives 1010.
        schCalendar.TBMax = 1000
        ReDim PeriodCodes(NbrPT)
        ReDim PeriodLabels(NbrPT)
        TabNbr = NbrPT
        NB = 7
        Dim NombreTB As Integer
        For i = 0 To NbrPT - 1
            PeriodCodes(i) = rd.rdoColumns("PTCode").Value
            PeriodLabels(i) = rd.rdoColumns("Label").Value
            schCalendar.ResName(i) = rd.rdoColumns("PTCode").Value
            schCalendar.ResBarDefault(i) = NB
            If NB = 0 Then
                NB = 7
            Else
                NB = NB - 1
            End If
            req1 = "SELECT StartDate,EndDate"
            req1 &= " FROM Period"
            req1 &= " WHERE CompanyCode" & Calendar.CompanyCode.VBtoSQLEgal
            req1 &= " AND Calendar_Code" & Calendar.Code.VBtoSQLEgal
            req1 &= " AND Calendar_Type=" & Calendar.CType
            ' Quotes in the code are doubled so the value stays inside the SQL string literal.
            req1 = req1 & " AND PeriodType_Code='" & Replace(CStr(rd.rdoColumns("PTCode").Value), "'", "''") & "'"
            req1 &= " ORDER BY StartDate"
            UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(req1, rd1, NombreTB)
            ' note : le calendrier ne gère pas les secondes, il faut donc corriger StartDate et EndDate
            If Cpt + NombreTB > schCalendar.TBMax Then schCalendar.TBMax = Cpt + NombreTB
            For j = Cpt To Cpt + NombreTB - 1
                schCalendar.TBResource(j) = i
                schCalendar.TBBeg(j) = rd1.rdoColumns("StartDate").Value
                ' The stored end is the last second of the period, so one second is added for the
                ' scheduler: 31 Jan 23:59:59 shows as 1 Feb 00:00:00, and cmdOk_Click takes the
                ' second off again.
                schCalendar.TBEnd(j) = CStr(DateAdd(Microsoft.VisualBasic.DateInterval.Second, 1, CDate(rd1.rdoColumns("EndDate").Value)))
                rd1.MoveNext()
            Next j
            ' After the loop j is one past the last slot filled, which is where the next type's
            ' blocks start.
            Cpt = j
            rd.MoveNext()
            rd1.Close()
        Next
        rd.Close()
        schCalendar.ResSort = 0
    End Sub

    ''' <summary>
    ''' Fills the default-period combo with this calendar's period types, bound by trimmed code and
    ''' shown as code and label.
    ''' </summary>
    Private Sub LoadCombo()
        Dim req As String

        req = "SELECT ltrim(rtrim(Code)) as PTCode,Code+' '+Label As CodeLabel "
        req &= " FROM PeriodType "
        req &= " WHERE CompanyCode " & Calendar.CompanyCode.VBtoSQLEgal
        req &= " AND Calendar_Code " & Calendar.Code.VBtoSQLEgal
        req &= " AND Calendar_Type= " & Calendar.CType
        req &= " ORDER BY Code,Label"
        GComboPT.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        GComboPT.SQL = req
        GComboPT.BoundColumn = "PTCode"
        GComboPT.ListField = "CodeLabel"
        ' Selects the calendar's stored default, or else the last pick; a code missing from the
        ' list leaves SelectedIndex at -1 and the selection is cleared.
        If Calendar.PeriodType_Code.Value <> "" Then
            GComboPT.BoundText = Calendar.PeriodType_Code.Value
        Else
            GComboPT.BoundText = _defaultPeriodChosen
        End If
        If GComboPT.SelectedIndex = -1 Then
            GComboPT.BoundText = String.Empty
        End If
    End Sub

    Private Sub schCalendar_BarMidRightSingleClick(ByVal eventSender As System.Object, ByVal eventArgs As AxSCHEDOCXLib._DSchedOCXEvents_BarMidRightSingleClickEvent) Handles schCalendar.BarMidRightSingleClick
        Dim tmpCtxMenu As System.Windows.Forms.ContextMenu
        ' The bar's block index is kept in ToDelete for Delete, called from the menu.
        ToDelete = eventArgs.timeBlock
        tmpCtxMenu = New System.Windows.Forms.ContextMenu((New System.Windows.Forms.MenuItem() {New System.Windows.Forms.MenuItem(GGlobal.MMessage.FindMessage(37, ELabel.ELmnuDelete), AddressOf mnuDelete_Click)}))
        tmpCtxMenu.Show(Me, Me.PointToClient(MousePosition))
    End Sub

    Private Sub mnuDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Delete()
    End Sub

    Private Sub schCalendar_CellRightSingleClick(ByVal eventSender As System.Object, ByVal eventArgs As AxSCHEDOCXLib._DSchedOCXEvents_CellRightSingleClickEvent) Handles schCalendar.CellRightSingleClick
        Dim tmpCtxMenu As System.Windows.Forms.ContextMenu
        ' Only column 1 offers delete-all, with the row's period type in the menu text; ToDelete
        ' then holds a resource row, not a block.
        If eventArgs.col = 1 Then
            ToDelete = eventArgs.row
            tmpCtxMenu = New System.Windows.Forms.ContextMenu((New System.Windows.Forms.MenuItem() {New System.Windows.Forms.MenuItem(sDeleteAll & " " & schCalendar.ResName(ToDelete), AddressOf mnuDeleteAll_Click)}))
            tmpCtxMenu.Show(Me, Me.PointToClient(MousePosition))
        End If
    End Sub
    Private Sub mnuDeleteAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        DeleteAll()
    End Sub
    Private Sub schCalendar_TBChanged(ByVal eventSender As System.Object, ByVal eventArgs As AxSCHEDOCXLib._DSchedOCXEvents_TBChangedEvent) Handles schCalendar.TBChanged
        Dim B As Boolean
        Do
            ' ControlTB merges at most one pair per call, so it runs until the changed block
            ' touches nothing else of its type.
            B = ControlTB(eventArgs.timeBlock)
        Loop Until B
        Modify = True
    End Sub
    Private Sub schCalendar_TBPullDown(ByVal eventSender As System.Object, ByVal eventArgs As AxSCHEDOCXLib._DSchedOCXEvents_TBPullDownEvent) Handles schCalendar.TBPullDown
        ' Redraw stays off until TBPullDownEnd turns it back on.
        schCalendar.Redraw = False
        mi_TBPullDownRes = eventArgs.resource
    End Sub
    Private Sub schCalendar_TBPullDownEnd(ByVal eventSender As System.Object, ByVal eventArgs As AxSCHEDOCXLib._DSchedOCXEvents_TBPullDownEndEvent) Handles schCalendar.TBPullDownEnd
        Dim i As Short
        Dim NombreTB As Integer
        Dim B As Boolean
        ' Only when blocks changed is each block on the dragged row checked; after a merge i is
        ' set to -1, so the scan restarts at slot 0 with the merged blocks.
        If eventArgs.tBChanged = 1 Then
            Modify = True
            If schCalendar.TBNextEmpty = -1 Then
                NombreTB = schCalendar.TBMax
            Else
                NombreTB = schCalendar.TBNextEmpty
            End If
            ' The slot count is read once, before any merge deletes blocks.
            For i = 0 To NombreTB - 1
                If schCalendar.TBResource(i) = mi_TBPullDownRes Then
                    B = ControlTB(i)
                    If B = False Then
                        i = -1
                    End If
                End If
            Next i
        End If
        schCalendar.Redraw = True
    End Sub
    Private Sub SSTab1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.Enter
        On Error Resume Next
        ' Moves focus to the first control of the tab just entered; focus errors are skipped.
        If SSTab1.SelectedIndex = 0 Then
            mskLabel.Focus()
        End If
        If SSTab1.SelectedIndex = 1 Then
            comboCalendar.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the block from the last bar right-click after confirmation; only the scheduler
    ''' changes, and the database is written on OK.
    ''' </summary>
    Private Sub Delete()
        Dim MyGUIMessageBox As New GUI.GMessageBox
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            schCalendar.TBDelete(ToDelete) = 1
            schCalendar.TBMax = schCalendar.TBMax - 1
            Modify = True
        End If
    End Sub
    ''' <summary>
    ''' Deletes every block on resource row ToDelete after one confirmation; after each deletion i
    ''' is set to -1 so the scan restarts at slot 0, while the slot count stays the one read before
    ''' the loop.
    ''' </summary>
    Private Sub DeleteAll()
        Dim MyGUIMessageBox As New GUI.GMessageBox
        Dim i As Short
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Dim DataNumber As Short
            If schCalendar.TBNextEmpty = -1 Then
                DataNumber = schCalendar.TBMax
            Else
                DataNumber = schCalendar.TBNextEmpty
            End If
            For i = 0 To DataNumber - 1
                If schCalendar.TBIsEmpty(i) = False Then
                    If schCalendar.TBResource(i) = ToDelete Then
                        schCalendar.TBDelete(i) = 1
                        schCalendar.TBMax = schCalendar.TBMax - 1
                        i = -1
                    End If
                End If
            Next i
            Modify = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the block edits, this calls Delete on the selected period type straight away rather
    ''' than at OK, then removes the type from the grid, the scheduler and the combo.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim PeriodTypeDer As New GData.GPeriodType
        Dim B As Boolean
        Dim PeriodTypeCode As New GBasic.GBString
        Dim MyGUIMessageBox As New GUI.GMessageBox
        Dim MyErrorMessage As New GUI.GErrorMessage
        Dim i As Short
        B = True
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            PeriodTypeCode.Value = TL.Columns(CCODE).Text
            B = UpgradeSupport.GDataGDGlobal_definst.GD.FindPeriodType(Calendar.CompanyCode, Calendar.Code, Calendar.CType, PeriodTypeCode, PeriodTypeDer)
            If B Then B = PeriodTypeDer.Delete(True)
            If Not B Then
                GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            Else
                ' il faut rafraichir la liste (mais pas la form, sinon on allume la barre
                ' au milieu de l'affichage du tbcalendar!)
                MyList.Refresh()

                ' Resource rows whose name equals the deleted code are marked deleted, then the
                ' row count drops by one.
                For i = 0 To NbrPT - 1
                    If schCalendar.ResName(i) = PeriodTypeDer.Code.Value Then
                        schCalendar.ResDelete(i) = 1
                    End If
                Next i
                NbrPT = NbrPT - 1
                schCalendar.ResMax = NbrPT

                GComboPT.BeginLoad()
                LoadCombo()
                GComboPT.EndLoad()
            End If
            ' Button states are checked again whether or not the delete worked.
            UpdateContextPT()
        End If
    End Sub

    ''' <summary>
    ''' Opens the period-type dialog in create mode; afterwards the grid and combo are reloaded and
    ''' Modify is set even when the dialog added nothing.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim frmPeriodType As New frmPeriodType

        frmPeriodType.Calendar = Calendar
        frmPeriodType.Create = True
        PeriodCodeDer = frmPeriodType.PeriodTypeCode
        frmPeriodType.ShowDialog()
        Me.Refresh()

        MyList.Refresh()
        Modify = True
        GComboPT.BeginLoad()
        LoadCombo()
        GComboPT.EndLoad()

        ' PeriodCodeDer is read after the dialog closes; a non-empty code is taken as a new type
        ' and inserted as resource row 0 with the next bar style from NB.
        If PeriodCodeDer.Value <> "" Then
            NbrPT = NbrPT + 1
            schCalendar.ResMax = NbrPT
            schCalendar.ResInsert(0) = 1
            schCalendar.ResName(0) = PeriodCodeDer.Value
            schCalendar.ResBarDefault(0) = NB
            If NB = 0 Then
                NB = 7
            Else
                NB = NB - 1
            End If
        End If
        UpdateContextPT()
    End Sub
    ''' <summary>
    ''' With no update right or no ownership, Open, Delete and New are disabled. Otherwise, with
    ''' rows shown and the user's company owning the calendar, Open and Delete are enabled; for
    ''' another company Delete is disabled, and with no rows both are. Nothing happens before Load
    ''' finishes.
    ''' </summary>
    Private Sub UpdateContextPT()
        If frmLoaded Then

            If Not AllowUpd Or Not IsOwner Then
                cmdOpen.Enabled = False
                cmdDelete.Enabled = False
                cmdNew.Enabled = False
            Else
                If TL.VisibleRows > 0 Then
                    If GGlobal.UI.Company.Code.Value = Calendar.CompanyCode.Value Then
                        cmdOpen.Enabled = True
                        cmdDelete.Enabled = True
                    Else
                        cmdDelete.Enabled = False
                    End If
                Else
                    cmdDelete.Enabled = False
                    cmdOpen.Enabled = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the selected period type for editing under the calendar's company; the combo is
    ''' reloaded only when the user's company owns the calendar.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim frmPeriodType As New frmPeriodType
        frmPeriodType.PeriodTypeCode.Value = TL.Columns(CCODE).Text
        frmPeriodType.PeriodTypeCompanyCode.Value = Calendar.CompanyCode.Value
        frmPeriodType.Calendar = Calendar
        frmPeriodType.Create = False
        frmPeriodType.ShowDialog()
        Me.Refresh()
        MyList.Refresh()
        If GGlobal.UI.Company.Code.Value = Calendar.CompanyCode.Value Then
            GComboPT.BeginLoad()
            LoadCombo()
            GComboPT.EndLoad()
        End If
        UpdateContextPT()
    End Sub
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        UpdateContextPT()
    End Sub
    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' A double-click acts as Open only while Open is enabled.
        If cmdOpen.Enabled Then
            cmdOpen.PerformClick()
        End If
    End Sub
End Class
