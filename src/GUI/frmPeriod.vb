' Shows a modal-style dialog where the user enters a start and end date, bounded below by a
' minimum and above by a maximum date. Init must run first: it stores the caller's date and cancel
' objects, fills both masked fields and applies the title and translations. Each edit of either
' field re-runs Updatecontext, which enables OK only while the period is valid and within bounds.
' OK writes the parsed dates and a false cancel flag into the stored objects before closing, while
' Cancel sets only the flag to true.
Option Strict Off
Option Explicit On 

#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports GBasic
Imports System.Windows.Forms
#End Region

Friend Class frmPeriod
#Region "Window Management"
	Dim dd1 As GBDate
	Dim dd2 As GBDate
	Dim maxdd As GBDate
	Dim mindd As GBDate
	Dim mcanceled As GBBoolean
	
	''' <summary>
	''' Init sets Me.Text to Title before LoadMessage runs, so a non-empty caller title overrides
	''' the translated default. An empty Title falls back to the default title.
	''' </summary>
	Public Sub Init(ByRef d1 As GBDate, ByRef d2 As GBDate, ByRef minDate As GBDate, ByRef maxDate As GBDate, ByRef canceled As GBBoolean, ByRef Title As String)
		dd1 = d1
		dd2 = d2
		maxdd = maxDate
		mindd = minDate
		mcanceled = canceled
		
		mskDate1.Text = d1.DateFormatString
		mskDate2.Text = d2.DateFormatString
		lblStatus.Visible = False
		Me.Text = Title
		LoadMessage()
	End Sub
	
#Region "Translation"
	''' <summary>
	''' The ordinal values 0 to 3 are used as message indices within the period dialog's domain, so
	''' reordering the members changes which text each control gets.
	''' </summary>
	Private Enum EfrmPeriod
		ETitle '= 0
		ElblDate1
		ElblDate2
		EPeriodOut
	End Enum
	
	Private Sub LoadMessage()
		' IIf evaluates both branches, so FindMessage is called even when a caller title is kept.
		Me.Text = VB.IIf(Me.Text = "", GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, CInt(EfrmPeriod.ETitle)), Me.Text)
		cmdOK.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
		lblDate1.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, CInt(EfrmPeriod.ElblDate1))
		lblDate2.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, CInt(EfrmPeriod.ElblDate2))
		lblStatus.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, CInt(EfrmPeriod.EPeriodOut))
	End Sub
#End Region
#End Region 
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		mcanceled.Value = True
		Me.Close()
	End Sub	
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		mcanceled.Value = False
		' CDate parses the masked text. OK is enabled only after Updatecontext has validated both
		' fields.
		dd1.Value = CDate(mskDate1.Text)
		dd2.Value = CDate(mskDate2.Text)
		Me.Close()
	End Sub
	
	
	''' <summary>
	''' The checks run in order: format and period via IsPeriodFieldValid, then start at or after
	''' mindd, then end at or before maxdd. A later check runs only if the earlier ones passed. A
	''' failed format check leaves lblStatus unchanged, while a failed bound check shows it.
	''' </summary>
	Private Sub Updatecontext()
		Dim tmpDate1 As GBDate
		Dim tmpDate2 As GBDate
        tmpDate1 = New GBDate
		tmpDate2 = New GBDate
		Dim bvalid As Boolean
		
		bvalid = GUII.IsPeriodFieldValid(mskDate1.Text, mskDate2.Text, lblDate1, lblDate2)
        If bvalid Then
			tmpDate1.Value = CDate(mskDate1.Text)

            bvalid = bvalid And GUII.IsFieldValid(tmpDate1.IsSupOrEgalTo(mindd), lblDate1)
			
			lblStatus.Visible = Not (bvalid)
		End If
		If bvalid Then
            tmpDate2.Value = CDate(mskDate2.Text)

            bvalid = bvalid And GUII.IsFieldValid(tmpDate2.IsInfOrEgalTo(maxdd), lblDate2)
			lblStatus.Visible = Not (bvalid)
		End If
		
		cmdOK.Enabled = bvalid
	End Sub

    Private Sub mskDate1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate1.Change
        Updatecontext()
    End Sub

    Private Sub mskDate2_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate2.Change
        Updatecontext()
    End Sub
End Class
