' Lets the user edit a single date that must lie between a minimum and a maximum, and returns the
' result through the caller's own GBDate and GBBoolean objects. Init must run before the form is
' shown, because Load validates against the stored bounds. Every change to the text revalidates
' it. OK is enabled only for a parseable date inside the range. The choose button opens a day
' picker whose pick replaces the typed text.
Option Strict Off
Option Explicit On

Imports GBasic

Friend Class frmDate
	Inherits System.Windows.Forms.Form
    Private Enum EfrmDate
        ETitle
    End Enum
    Private dd As GBDate
    Private maxdd As GBDate
    Private mindd As GBDate
    Private mcanceled As GBBoolean

	Public Sub Init(ByRef d As GBDate, ByRef minDate As GBDate, ByRef maxDate As GBDate, ByRef canceled As GBBoolean, ByRef DateLabel As String, ByRef Title As String)
        ' The caller's objects are kept rather than copied, so the OK and Cancel handlers report
        ' results by setting their Value.
        dd = d
        maxdd = maxDate
        mindd = minDate
        mcanceled = canceled
        mskDate.Text = d.DateFormatString
        lblDate.Text = DateLabel
        Text = Title
        LoadMessage()
	End Sub
	Private Sub LoadMessage()
		cmdCancel.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdOK.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
		' IIf evaluates both branches, so the translation lookup always runs. An empty caller
		' label falls back to the default.
		lblDate.Text = IIf(lblDate.Text = "", GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUDate), lblDate.Text)
		Text = IIf(Text = "", GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmDate, 0), Text)
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        mcanceled.Value = True
		Me.Close()
	End Sub

	Private Sub cmdChooseDate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseDate.Click
        Dim canceled As New GBBoolean
        Dim d As New GBDate
        ' The picker works on a copy seeded from the stored date, not from the typed text.
        ' Cancelling the picker therefore leaves both untouched.
        d.Value = dd.Value
        GUII.ShowDay(mindd, maxdd, d, canceled)
        If Not canceled.Value Then
            mskDate.Text = d.DateFormatString
        End If
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        mcanceled.Value = False
        ' The text is only assigned here, and OK is enabled only after Updatecontext has accepted
        ' that text.
        dd.Value = (mskDate.Text)
		Me.Close()
	End Sub

	Private Sub frmDate_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Canceled starts true, so closing the window any way other than OK reports a cancel.
        mcanceled.Value = True
        Updatecontext()
	End Sub
	Private Sub Updatecontext()
		Dim t As GBDate
        t = New GBDate
        Dim ok As Boolean
		ok = GUII.IsDateFieldValid(mskDate.Text)
		' The bound checks run only after the text is known to be a date, since CDate would fail
		' otherwise.
		If ok Then
            t.Value = CDate(mskDate.Text)
            ok = ok And t.IsSupOrEgalTo(mindd)
            ok = ok And t.IsInfOrEgalTo(maxdd)
		End If
		cmdOK.Enabled = GUII.IsFieldValid(ok, lblDate)
	End Sub

    Private Sub mskDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate.Change
        Updatecontext()
    End Sub
End Class
