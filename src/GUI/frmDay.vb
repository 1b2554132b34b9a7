' Shows a calendar that lets the user pick a day between StartDate and EndDate. The caller must
' set all four public fields before showing the form, because Load reads the bounds and the
' handlers write into DayDate and Canceled. Load first styles and localizes the calendar and sets
' its range and starting day, then sets the title. Each calendar change stores the selected date
' in DayDate. A double-click clears Canceled and closes. The Cancel button closes without touching
' Canceled.
Option Strict Off
Option Explicit On

Imports GBasic
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmDay
	Inherits Form
	Public StartDate As GBDate
	Public EndDate As GBDate
    Public Canceled As GBBoolean
    Public DayDate As GBDate

    Private Enum ELabel
		ETitle
	End Enum
	Private CELL_FORECOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(252, 195, 0)
	Private CAL_BACKCOLOR As System.Drawing.Color = System.Drawing.Color.FromArgb(56, 63, 70)

	Private Sub InitFPCalendar()
		Dim foreColor As Integer
        Dim s As String
        Dim d As GBDate
        d = New GBDate

		' Each Element assignment selects the calendar part that the following ElementForeColor
		' and ElementBackColor lines apply to, so those lines must stay after their selector.
		fpCalendar.Element = CType(3, CalObjXLib.ElementConstants)
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		fpCalendar.ElementBackColor = CAL_BACKCOLOR

		fpCalendar.Element = CType(1, CalObjXLib.ElementConstants)
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		fpCalendar.ElementBackColor = CAL_BACKCOLOR

		fpCalendar.Element = CType(4, CalObjXLib.ElementConstants)
		fpCalendar.ElementForeColor = CELL_FORECOLOR
		fpCalendar.ElementBackColor = CAL_BACKCOLOR


        ' Month names are indexed 1 to 12, so January is 1.
        fpCalendar.set_LongMonthName(1, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLJanuary))
        fpCalendar.set_LongMonthName(2, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLFebruary))
        fpCalendar.set_LongMonthName(3, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLMarch))
        fpCalendar.set_LongMonthName(4, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLApril))
        fpCalendar.set_LongMonthName(5, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLMay))
        fpCalendar.set_LongMonthName(6, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLJune))
        fpCalendar.set_LongMonthName(7, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLJuly))
        fpCalendar.set_LongMonthName(8, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLAugust))
        fpCalendar.set_LongMonthName(9, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLSeptember))
        fpCalendar.set_LongMonthName(10, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLOctober))
        fpCalendar.set_LongMonthName(11, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLNovember))
        fpCalendar.set_LongMonthName(12, GUII.Translator.GetMonthLabel(GDeclaration.EGUIMonthLabel.EGUIMLDecember))

        ' Day names are indexed with 1 as Sunday and 2 to 7 as Monday to Saturday, which is why
        ' Sunday's line comes last.
        fpCalendar.set_LongDayName(2, GUII.Translator.GetDayLabel(GDeclaration.EGUIDaylabel.EGUIEDLMonday))
        fpCalendar.set_LongDayName(3, GUII.Translator.GetDayLabel(GDeclaration.EGUIDaylabel.EGUIEDLTuesday))
        fpCalendar.set_LongDayName(4, GUII.Translator.GetDayLabel(GDeclaration.EGUIDaylabel.EGUIEDLWednesday))
        fpCalendar.set_LongDayName(5, GUII.Translator.GetDayLabel(GDeclaration.EGUIDaylabel.EGUIEDLThursday))
        fpCalendar.set_LongDayName(6, GUII.Translator.GetDayLabel(GDeclaration.EGUIDaylabel.EGUIEDLFriday))
        fpCalendar.set_LongDayName(7, GUII.Translator.GetDayLabel(GDeclaration.EGUIDaylabel.EGUIEDLSaturday))
        fpCalendar.set_LongDayName(1, GUII.Translator.GetDayLabel(GDeclaration.EGUIDaylabel.EGUIEDLSunday))

        fpCalendar.DisplayFormat = CType(2, CalObjXLib.FormatConstants)

        fpCalendar.DateMax = EndDate.DateFormatStringRevDB
        fpCalendar.DateMin = StartDate.DateFormatStringRevDB

        ' The calendar opens on today only if today is in range, otherwise on StartDate. For
        ' example, with a range of 1 to 31 January and today being 15 February, it opens on 1
        ' January.
        d.Value = Now
        If d.IsSupOrEgalTo(StartDate) And d.IsInfOrEgalTo(EndDate) Then
            fpCalendar.CurrentDate = d.DateFormatStringRevDB
        Else
            fpCalendar.CurrentDate = StartDate.DateFormatStringRevDB
        End If

        ' Définit la couleur d'éléments du jour actif.
        fpCalendar.Element = CType(6, CalObjXLib.ElementConstants)
        ' The day of month comes from today, for example "07" becomes 7, even when the calendar
        ' opened on StartDate.
        Dim DayActive As Short = CShort(VB6.Format(Now, "dd"))

        fpCalendar.ElementIndex = DayActive

        ' Text and fore color are read from the selected day element, then written onto the
        ' element selected next, along with its text style and wrapping.
        s = fpCalendar.ElementText
        foreColor = System.Drawing.ColorTranslator.ToOle(fpCalendar.ElementForeColor)
        fpCalendar.Element = CType(8, CalObjXLib.ElementConstants)
        fpCalendar.ElementTextStyle = CType(4, CalObjXLib.ElementTextStyleConstants)
        fpCalendar.ElementTextWrap = True
        fpCalendar.ElementForeColor = System.Drawing.ColorTranslator.FromOle(foreColor)
        fpCalendar.ElementText = s
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub frmDay_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        InitFPCalendar()
        LoadMessage()
    End Sub

    Private Sub fpCalendar_Change(ByVal eventSender As System.Object, ByVal eventArgs As AxCalObjXLib._DfpCalendarEvents_ChangeEvent) Handles fpCalendar.Change
        ' DateSerial rebuilds the date from the year, month and day carried by the event.
        DayDate.Value = DateSerial(eventArgs.newYear, eventArgs.newMonth, eventArgs.newDay)
    End Sub

    Private Sub fpCalendar_DblClick(ByVal sender As System.Object, ByVal e As AxCalObjXLib._DfpCalendarEvents_DblClickEvent) Handles fpCalendar.DblClick
        ' This is the only place Canceled is cleared, so only a double-click counts as a confirmed
        ' choice.
        Canceled.Value = False
        Me.Close()
    End Sub

    Private Sub LoadMessage()
        Me.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmDay, 0)
    End Sub

    Private Sub cmdCancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Canceled is left as the caller set it, and only DialogResult signals the cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
