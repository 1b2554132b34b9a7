' Dialog that creates a new calendar of a caller-chosen type, either from scratch or as a copy of
' an existing calendar. The caller sets the public fields before the form loads. Load then looks
' up the source calendar when copying, builds the captions and enables OK only while code and
' label are both non-blank. OK fills a GCalendar from the inputs and saves it; in copy mode it
' also copies periods inside one transaction. On success it opens the editor form that matches the
' type and closes; on failure it shows the data layer error and stays open.
Option Strict Off
Option Explicit On
Imports GUI.GUIGlobal
Imports GData.GDGlobal
Imports GGlobal.GlobalGGlobal
Imports GBasic.GBasicGlobal

Friend Class frmNewCalendar
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Must be set before Load: when True, Load fetches the source calendar named by the three
	''' fields below, and OK copies its periods.
	''' </summary>
	Public Copy As Boolean
	''' <summary>
	''' Together with CalendarCompanyCode and CalendarType, this identifies the source calendar in
	''' copy mode; CalendarType is also the type given to the new calendar.
	''' </summary>
	Public CalendarCode As New GBasic.GBString
	Public CalendarCompanyCode As New GBasic.GBString
	Public CalendarType As GData.GDeclaration.ECalendarType
	
	Private MyForm As New GUI.GForm
	Private CopyCalendar As New GData.GCalendar
	Private Calendar As New GData.GCalendar
	Private OKPass As Boolean
	
	
	Private Enum ELabel
		ETitle = 0
		ETitleCopy = 1
		ELFraId = 2
		ELlblType = 6
		ELTitleDayCode = 8
		ELTitleAct = 9
		ELTitleSale = 10
		ELTitlePT = 11
		ELTitleShow = 12
	End Enum
	
	''' <summary>
	''' Picks ShowAction from UI.ReturnList so that whoever opened this dialog either reshows its
	''' list or closes it.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		If GGlobal.UI.ReturnList Then
			GGlobal.ShowAction = GGlobal.EShowAction.EShowList
		Else
			GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
		End If
		
		Me.Close()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Message As New GUI.GMessageBox
		Dim ErrorMessage As New GUI.GErrorMessage()
		Dim Rslt As Boolean = True
		
		
		OKPass = True
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' The company always comes from the current UI company, not from CalendarCompanyCode. The
		' code is trimmed, but the label is stored exactly as typed.
		Calendar.CompanyCode.Value = GGlobal.UI.Company.Code.Value
		Calendar.Code.Value = Trim(mskCode.Text)
		Calendar.Label.Value = mskLabel.Text
		Calendar.CType = CalendarType
		
		
		If Copy Then
			' Only default and list source calendars pass their period type on; for other types
			' the new calendar keeps its own PeriodType_Code.
			If CopyCalendar.CType = GData.GDeclaration.ECalendarType.CalendarDefault Or CopyCalendar.CType = GData.GDeclaration.ECalendarType.CalendarList Then ' Calendar Default => Same as the new one
				Calendar.PeriodType_Code.Value = CopyCalendar.PeriodType_Code.Value
			End If
			
			' CopyPeriods runs only if AddNew succeeded, and EndTransaction receives the combined
			' result, so the insert and the period copy finish as one unit.
			GDataGDGlobal_definst.GD.BeginTransaction()
			Rslt = Calendar.AddNew(False)
			If Rslt Then
				Rslt = Calendar.CopyPeriods(CopyCalendar, False)
			End If
			GDataGDGlobal_definst.GD.EndTransaction(Rslt)
			
		Else
			' Two possible cases
			' Auto - automatic calendars
			'   - Ticket price
			'   - Payment type price
			'   - Staff member wage
			'   - Timetable
			'   - Sale and rental period
			'   - Action
			' Semi-Automatic calendars
			'   - Day code (display)
			' Which will be created with a different management (Based on years)
			'
			If Calendar.CType = GData.GDeclaration.ECalendarType.ECATDayCode Or Calendar.CType = GData.GDeclaration.ECalendarType.CalendarDefault Or Calendar.CType = GData.GDeclaration.ECalendarType.ECATActivity Or Calendar.CType = GData.GDeclaration.ECalendarType.CalendarEventAllocation Or Calendar.CType = GData.GDeclaration.ECalendarType.CalendarList Then
				' Only these five types can be created from scratch; any other type shows the
				' not-implemented message and closes without saving anything.
				Rslt = Calendar.AddNew(True)
			Else
				Message.Display(GUI.GDeclaration.ETypeMessageBox.ETMBNoImplemented)
				Me.Cursor = System.Windows.Forms.Cursors.Default
				Me.Close()
				Exit Sub
			End If
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Rslt Then
			' The editor is chosen by type: default or list opens mdiCalendar, activity or event
			' allocation opens mdiCalendarAuto, and day code opens mdiCalendarDayCode. Each editor
			' receives code, company and type so it can load the saved calendar. A copied calendar
			' of any other type is already saved when the else branch shows its message.
			If Calendar.CType = GData.GDeclaration.ECalendarType.CalendarDefault Or Calendar.CType = GData.GDeclaration.ECalendarType.CalendarList Then
				Dim frmCalendar As New mdiCalendar
				frmCalendar.CalendarCode.Value = Calendar.Code.Value
				frmCalendar.CalendarCompanyCode.Value = Calendar.CompanyCode.Value
				frmCalendar.CalendarType = Calendar.CType
				frmCalendar.Show()
			ElseIf Calendar.CType = GData.GDeclaration.ECalendarType.ECATActivity Or Calendar.CType = GData.GDeclaration.ECalendarType.CalendarEventAllocation Then 
				Dim frmCalendar As New mdiCalendarAuto()
				frmCalendar.CalendarCode.Value = Calendar.Code.Value
				frmCalendar.CalendarCompanyCode.Value = Calendar.CompanyCode.Value
				frmCalendar.CalendarType = Calendar.CType
				frmCalendar.Show()
			ElseIf Calendar.CType = GData.GDeclaration.ECalendarType.ECATDayCode Then 
				Dim frmCalendar As New mdiCalendarDayCode()
				frmCalendar.CalendarCode.Value = Calendar.Code.Value
				frmCalendar.CalendarCompanyCode.Value = Calendar.CompanyCode.Value
				frmCalendar.CalendarType = Calendar.CType
				frmCalendar.Show()
			Else
				Message.Display(GUI.GDeclaration.ETypeMessageBox.ETMBNoImplemented)
			End If
			Me.Close()
		Else
			' The dialog stays open with its inputs intact, so the user can correct them and press
			' OK again.
			ErrorMessage.Display(GDataGDGlobal_definst.GD.Error)
			
		End If
		
	End Sub
	
	Private Sub frmNewCalendar_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		MyForm.Frm = Me
		MyForm.CenterScreen()
		
		' The lookup must come before LoadMessage, because the copy-mode title appends
		' CopyCalendar.Code.
		If Copy Then
			GDataGDGlobal_definst.GD.FindCalendar(CalendarCompanyCode, CalendarCode, CalendarType, CopyCalendar)
		End If
		
		LoadIcon()
		LoadMessage()
		UpdateContext()
		picCal.BackColor = System.Drawing.SystemColors.Control
		OKPass = False
		
	End Sub
	
	Private Sub LoadIcon()
		Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Date-New")
		picCal.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Date-New", 32, 32)
		
	End Sub
	
	''' <summary>
	''' The title starts with a message for the type, then gets a copy or new suffix. For example,
	''' copying a list calendar coded "X" gives message (36,12) &amp; message (36,1) &amp; " X". If
	''' the type matches none of the five checks, the suffix is appended to the existing Text.
	''' </summary>
	Private Sub LoadMessage()
		
		If CalendarType = GData.GDeclaration.ECalendarType.ECATDayCode Then
			Me.Text = GGlobal.MMessage.FindMessage(36, 8)
		End If
		
		If CalendarType = GData.GDeclaration.ECalendarType.ECATActivity Then
			Me.Text = GGlobal.MMessage.FindMessage(36, 9)
		End If
		
		If CalendarType = GData.GDeclaration.ECalendarType.CalendarEventAllocation Then
			Me.Text = GGlobal.MMessage.FindMessage(36, 10)
		End If
		
		If CalendarType = GData.GDeclaration.ECalendarType.CalendarDefault Then
			Me.Text = GGlobal.MMessage.FindMessage(36, 11)
		End If
		
		If CalendarType = GData.GDeclaration.ECalendarType.CalendarList Then
			Me.Text = GGlobal.MMessage.FindMessage(36, 12)
		End If
		
		If Copy Then
			Me.Text = Me.Text & GGlobal.MMessage.FindMessage(36, 1) & " " & CopyCalendar.Code.Value
		Else
			Me.Text = Me.Text & GGlobal.MMessage.FindMessage(36, 0)
		End If
		
		fraId.Text = GGlobal.MMessage.FindMessage(36, 2)
		
		lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
		cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
		lblType.Text = GGlobal.MMessage.FindMessage(36, 6)
		lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
		
	End Sub
	
	''' <summary>
	''' VB's And does not short-circuit, so IsFieldValid runs for both labels even when the code is
	''' already blank.
	''' </summary>
	Private Sub UpdateContext()
		Dim bOK As Boolean = True
		
		bOK = bOK And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
		bOK = bOK And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
		
		cmdOK.Enabled = bOK
		
	End Sub
	
	''' <summary>
	''' Re-checks both fields on every edit, so OK tracks the input as it changes.
	''' </summary>
	Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
		UpdateContext()
	End Sub
	
	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		UpdateContext()
	End Sub
End Class
