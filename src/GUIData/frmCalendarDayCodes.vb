Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmCalendarDayCodes
    Inherits System.Windows.Forms.Form

    Public Cal As AxCalObjXLib.AxfpCalendar
    Public d As Short
    Public Y As Short
    Public M As Short
    Public CDays As Collection

    Private MyForm As New GUI.GForm
    Private da As New GBasic.GBDate

	Private Enum EfrmCalendarDayCodes
		EcmdNext = 0
		ElblCodeAlreadyUsed = 1
	End Enum

    ''' <summary>
    ''' Only the current day's edit is dropped; days already stepped past with Next were written
    ''' into CDays and the calendar by UpdateCalendar, so those changes remain.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cal.Refresh()
        Me.Close()
    End Sub


    Private Sub UpdateCalendar()
        Dim CD As GDayCode = Nothing

        ' CDays is keyed by the date's DB string, so each day holds at most one GDayCode; the
        ' lookup gives Nothing for a day with no code yet.
        CD = CType(GBasicGBGlobal_definst.GB.FindColItem(CDays, da.DateFormatStringDB), GDayCode)
        ' d, M and Y are refreshed from da, so d below picks the calendar cell of the day being
        ' saved.
        d = CShort(VB6.Format(da.Value, "dd"))
        M = CShort(VB6.Format(da.Value, "mm"))
        Y = CShort(VB6.Format(da.Value, "yyyy"))

        If CD Is Nothing Then
            CD = New GDayCode
            CD.DateDay.Value = da.Value
            CD.DayCode.Value = mskCode.Text
            CDays.Add(CD, da.DateFormatStringDB)
        Else
            CD.DayCode.Value = Trim(mskCode.Text)
        End If
        ' A non-empty code is drawn in blue under a line break, so with "A" typed on the 5th, cell
        ' 5 shows a blank line and then "A"; an empty code clears the cell to black.
        With Cal
            .Element = CalObjXLib.ElementConstants.CalendarDateElement
            .ElementIndex = d
            .ElementTextStyle = CalObjXLib.ElementTextStyleConstants.smallElementText
            .ElementTextWrap = True
            If CD.DayCode.Value <> "" Then
                .ElementForeColor = Color.Blue
                .ElementText = vbCrLf & mskCode.Text
            Else
                .ElementForeColor = Color.Black
                .ElementText = ""
            End If
        End With
    End Sub

    ''' <summary>
    ''' Linear scan over CDays returning the first entry whose code matches exactly, or Nothing when
    ''' no day uses it.
    ''' </summary>
    Private Function FindDayCodeFromCode(ByRef Code As String) As GDayCode

        For Each c As GDayCode In CDays
            If c.DayCode.Value = Code Then
                Return c
            End If
        Next


        Return Nothing
    End Function


    ''' <summary>
    ''' The current day must be saved before da advances, because UpdateCalendar works on da; after
    ''' the step the new day's stored code, or an empty box, is loaded and the buttons are
    ''' rechecked.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        UpdateCalendar()
        da.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, da.Value)
        Cal.CurrentDate = da.DateFormatStringRevDB
        Me.Text = VB6.Format(da.Value, "dddd d mmmm yyyy")


        Dim d As GDayCode = Nothing

        d = CType(GBasicGBGlobal_definst.GB.FindColItem(CDays, da.DateFormatStringDB), GDayCode)
        If d Is Nothing Then
            mskCode.Text = ""
        Else
            mskCode.Text = d.DayCode.Value
        End If


        UpdateContext()

        GUIGUIGlobal_definst.GU.SetFocus(mskCode)
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        UpdateCalendar()
        Me.Close()
    End Sub


    Private Sub Command1_Click()
        Me.Close()
    End Sub

    Private Sub frmCalendarDayCodes_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        GUIGUIGlobal_definst.GU.SetFocus(mskCode)
    End Sub

    Private Sub frmCalendarDayCodes_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        ' Enter acts as Next only while Next is enabled, so an invalid code or the configured end
        ' date stops it.
        If KeyCode = System.Windows.Forms.Keys.Enter And cmdNext.Enabled Then
            GUIGUIGlobal_definst.GU.SetFocus(cmdNext)
            cmdNext_Click(cmdNext, New System.EventArgs())
        End If
    End Sub

    Private Sub frmCalendarDayCodes_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The date to edit comes from d, M and Y, so they must be set before the form loads.
        da.Value = DateSerial(CInt(Y), CInt(M), CInt(Me.d))

        MyForm.Frm = Me
        MyForm.CenterScreen()
        LoadMessage()
        Me.Text = VB6.Format(da.Value, "dddd d mmmm yyyy")

        Dim d As GDayCode = Nothing

        d = CType(GBasicGBGlobal_definst.GB.FindColItem(CDays, da.DateFormatStringDB), GDayCode)
        If d Is Nothing Then
            mskCode.Text = ""
        Else
            mskCode.Text = d.DayCode.Value
        End If

        UpdateContext()

        ' The form cannot be shrunk below its size at load.
        Me.MinimumSize = Me.Size

    End Sub

    Private Sub LoadMessage()
        '============================================================
        ' But     : Charge les messages d'erreur ou d'informations
        '============================================================
        cmdNext.Text = GGlobal.MMessage.FindMessage(51, 0) & " >"
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lblCodeAlreadyUsed.Text = GGlobal.MMessage.FindMessage(51, 1)
    End Sub

    Private Sub frmCalendarDayCodes_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        MyForm = Nothing
    End Sub

    ''' <summary>
    ''' CodeAlreadyUsed is True when the code is acceptable (empty, unused or owned by this day), so
    ''' the warning label shows only when it is False.
    ''' </summary>
    Private Sub UpdateContext()
        Dim CodeValid, CodeAlreadyUsed As Boolean
        CodeAlreadyUsed = (IsNewCode() Or Trim(mskCode.Text) = vbNullString)
        CodeValid = True

        '----------------------------------------------------------------
        'Error 1
        CodeValid = CodeValid And GUIGUIGlobal_definst.GU.IsFieldValid(CodeAlreadyUsed, Me.lblCodeAlreadyUsed)
        Me.lblCodeAlreadyUsed.Visible = Not CodeAlreadyUsed
        'End of Error 1
        '----------------------------------------------------------------

        cmdOK.Enabled = CodeValid

        ' Next is also disabled on the configured end date, compared as reversed DB date strings,
        ' so stepping cannot pass that date.
        cmdNext.Enabled = CodeValid And da.DateFormatStringRevDB <> GDataGDGlobal_definst.GD.GDConfig.EndDate.DateFormatStringRevDB()

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        UpdateContext()
    End Sub
    ''' <summary>
    ''' Returns True when no day holds the trimmed code or the day holding it is the one being
    ''' edited; with "X" stored on the 3rd, editing the 3rd gives True and editing the 4th gives
    ''' False.
    ''' </summary>
    Private Function IsNewCode() As Boolean
        Dim CodeAlreadyUsed As Boolean
        Dim InSameDayOwnerID As Boolean = True

        Dim FoundCode As GDayCode = FindDayCodeFromCode(Trim(mskCode.Text))
        If Not FoundCode Is Nothing Then
            InSameDayOwnerID = FoundCode.DateDay.IsEgalTo(da)
        End If
        CodeAlreadyUsed = InSameDayOwnerID
        IsNewCode = CodeAlreadyUsed
    End Function
End Class
