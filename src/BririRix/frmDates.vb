' Dialog for editing the start and end dates of the batch held in GGlobal.MBatch. On load it fills
' captions from message group 28, copies the batch dates into the two masked fields and sets
' canceled to True. Each edit of either field re-runs validation, and OK is enabled only when both
' fields hold dates and the start is not after the end. OK writes the dates back, stretching the
' end to its last second, then clears canceled. The period button can fill both fields from a
' period picker.
Option Strict Off
Option Explicit On
Friend Class frmDates
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The values 0 to 4 are used as message indexes within group 28, so reordering them changes
	''' which caption each control gets.
	''' </summary>
	Private Enum EfrmDates
		ETitle = 0
		EcmdOK
		EcmdCancel
		ElblStartDate
		ElblEndDate
		
	End Enum
	
	''' <summary>
	''' Set True on load and False only by OK, so closing any other way leaves it True.
	''' </summary>
	Public canceled As GBasic.GBBoolean
	
	Private Sub LoadMessage()
		Me.Text = GGlobal.MMessage.FindMessage(28, EfrmDates.ETitle)
		cmdOK.Text = GGlobal.MMessage.FindMessage(28, EfrmDates.EcmdOK)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(28, EfrmDates.EcmdCancel)

		lblStartDate.Text = GGlobal.MMessage.FindMessage(28, EfrmDates.ElblStartDate)
		lblEndDate.Text = GGlobal.MMessage.FindMessage(28, EfrmDates.ElblEndDate)
	End Sub
	
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		GGlobal.MBatch.StartDate.Value = CDate(mskStartDate.Text)
		GGlobal.MBatch.EndDate.Value = CDate(mskEndDate.Text)
		'the dateadd is used to force the user to export the last day dayend
		GGlobal.MBatch.EndDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, GGlobal.MBatch.EndDate.Value)
		GGlobal.MBatch.EndDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Second, -1, GGlobal.MBatch.EndDate.Value)
		
		canceled.Value = False
		Me.Close()
	End Sub
	
	
	Private Sub cmdPeriod_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPeriod.Click
		Dim startDate As New GBasic.GBDate
		Dim endDate As New GBasic.GBDate
		' This local hides the form's field, so cancelling the picker leaves the dialog's result
		' untouched.
		Dim canceled As New GBasic.GBBoolean
		
		UpgradeSupport.GUIGeskiGUIGlobal_definst.GUG.ShowPeriod(startDate, endDate, canceled)

		If canceled.Value = False Then
			mskStartDate.Text = startDate.DateFormatString
			mskEndDate.Text = endDate.DateFormatString
		End If
	End Sub
	
	
	Private Sub frmDates_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		LoadMessage()
		
		mskStartDate.Text = GGlobal.MBatch.StartDate.DateFormatString
		mskEndDate.Text = GGlobal.MBatch.EndDate.DateFormatString
		
		
		canceled.Value = True
	End Sub
	
	
	Private Sub frmDates_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		Me.canceled = Nothing
	End Sub
	
	
	Private Function IsPeriodValid() As Boolean
		Dim startDate As New GBasic.GBDate
		Dim endDate As New GBasic.GBDate
		
		Dim valid As Boolean
		
		valid = True
		
		valid = valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(mskStartDate.Text), lblStartDate)
		valid = valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(UpgradeSupport.GUIGUIGlobal_definst.GU.IsDateFieldValid(mskEndDate.Text), lblEndDate)
		
		If valid Then
			startDate.Value = CDate(mskStartDate.Text)
			endDate.Value = CDate(mskEndDate.Text)
			
			' Once both fields parse, both labels are marked again with the result of the order
			' check.
			valid = startDate.IsInfOrEgalTo(endDate)
			
			UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(valid, lblStartDate)
			UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(valid, lblEndDate)
		End If
		
		IsPeriodValid = valid
	End Function
	
	Private Sub mskStartDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskStartDate.Change
		UpdateContext()
	End Sub
	
	Private Sub mskEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskEndDate.Change
		UpdateContext()
	End Sub
	
	Private Sub UpdateContext()
		cmdOK.Enabled = IsPeriodValid
	End Sub
End Class
