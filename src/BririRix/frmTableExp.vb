' Edits one export table definition held in TableExp. Load treats an empty code as a new record,
' fills the controls, and only then lets UpdateContext run. While creating, choosing an export
' type decides which lines, working dates and limits are offered, through loadGSelLine,
' loadGcmbWorkingDate and the worker's limit check. UpdateContext re-validates after edits and
' enables OK only when the required fields are valid and the user may update. cmdOK copies the
' controls back into TableExp and calls AddNew or Update, while the Modify flag set by the change
' handlers decides whether closing asks for confirmation.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmTableExp
    Inherits System.Windows.Forms.Form

#Region "Declarations of internal const and enum"
	''' <summary>
	''' Each value is passed as the second argument of FindMessage in message group 22 to fetch the
	''' matching caption in LoadMessage.
	''' </summary>
	Private Enum EfrmExport
		ETitle = 0
		EfraIdentification = 1
		ElblCode = 2
		ElblLabel = 3
		EcmdOK = 4
		EcmdCancel = 5
		ENew = 6
		ElblTypeExp = 7
		ElblLimit = 8
		ElblLine = 9
		ElblWorkingDate = 10
		ElblOffset = 11
		ElblDays = 12
		ElblStartSectionTag = 13
		ElblEndSectionTag = 14
		ElblHeadLineType = 15
	End Enum
#End Region

    ''' <summary>
    ''' The caller must set this before the form loads: Load reads its code, offset and header line
    ''' type, and OK writes the edited values back into it.
    ''' </summary>
    Public TableExp As GTableExp

	''' <summary>
	''' Filled by loadGcmbWorkingDate for the current export type and then selected by the type
	''' change handler.
	''' </summary>
	Private DefaultWorkingDate As GDeclaration.EWorkingDate

	''' <summary>
	''' True when TableExp arrived with an empty code, so OK inserts with AddNew instead of calling
	''' Update.
	''' </summary>
	Private GCreate As Boolean
	''' <summary>
	''' Set by the change handlers and cleared after Load and after a successful save; Closing asks
	''' for confirmation only while it is True.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Stays False during Load so UpdateContext ignores the events raised while the controls are
	''' filled.
	''' </summary>
	Private frmLoaded As Boolean
    ''' <summary>
    ''' Update right read at load; it gates OK, both selectors and the close confirmation.
    ''' </summary>
    Private AllowUpd As Boolean
    ''' <summary>
    ''' Passed to GetWorker for the selected export type; while it is Nothing, UpdateContext
    ''' disables the limit selector.
    ''' </summary>
    Private worker As GWTInterface

	'--------------------------------------------------------
	' Private Procedure
	'--------------------------------------------------------
	Private Sub LoadMessage()
		' The title shows the record code, or the 'new' text from the same message group when the
		' code is empty.
		Me.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ETitle) + " - " & IIf(TableExp.Code.Value = "", GGlobal.MMessage.FindMessage(22, EfrmExport.ENew), TableExp.Code.Value)
		Me.fraIdentification.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.EfraIdentification)
		Me.lblCode.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblCode)
		Me.lblLabel.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblLabel)
		Me.cmdOK.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.EcmdOK)
		Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.EcmdCancel)
		Me.lblTypeExp.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblTypeExp)
		Me.lblLimit.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblLimit)
		Me.lblLine.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblLine)
		Me.lblWorkingDate.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblWorkingDate)
		Me.lblOffset.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblOffset)
		Me.lblDays.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblDays)
		Me.lblStartSectionTag.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblStartSectionTag)
		Me.lblEndSectionTag.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblEndSectionTag)
		Me.lblHeadLineType.Text = GGlobal.MMessage.FindMessage(22, EfrmExport.ElblHeadLineType)
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Company and code are written only on creation, because the code box is hidden when editing.
	''' On success Modify is cleared before Close so Closing does not ask again. On failure the form
	''' stays open and the global error is shown.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim State As Boolean

		TableExp.Label.Value = txtLabel.Text

		TableExp.TypeExp = GcmbTypeExp.BoundText

		TableExp.Line_Code.Value = GSelLine.Code
		TableExp.Limit_Code.Value = GSelLimit.Code

		TableExp.WorkingDate = VB6.GetItemData(GcmbWorkingDate, GcmbWorkingDate.SelectedIndex)
		' Offset is stored as 0 whenever the selected working date item has data 0, because
		' UpdateContext disables the offset controls in that case and their text may be stale.
		TableExp.Offset = IIf(VB6.GetItemData(GcmbWorkingDate, GcmbWorkingDate.SelectedIndex) = 0, 0, GNumOffset.Text)

		TableExp.StartSectionTag.Value = txtStartSectionTag.Text
		TableExp.EndSectionTag.Value = txtEndSectionTag.Text
		TableExp.HeadLineType = GcmbHealLineType.BoundText

		If GCreate Then
			TableExp.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
			TableExp.Code.Value = mskCode.Text

			State = TableExp.AddNew(True)
		Else
			State = TableExp.Update(True)
		End If
		If State Then
			Modify = False
			Me.Close()
		Else
			GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
		End If
	End Sub

	''' <summary>
	''' The list dialog writes the chosen code into the shared GBString, and an empty value means
	''' nothing was picked, so the current limit is kept. The selector's query is reapplied before
	''' the code is set.
	''' </summary>
	Private Sub GSelLimit_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.ButtonClick
		Dim Code As GBasic.GBString
		Dim limitList As frmLimitList

		Code = New GBasic.GBString
		limitList = New frmLimitList
		limitList.CodeSelected = Code
		limitList.GSelect = True
		limitList.ShowDialog()
		' Ferme et charge le composant de saisie
		loadGSelLimit()
		If Code.Value <> "" Then
			GSelLimit.Code = Trim(Code.Value)
			Modify = True
		End If
	End Sub

	''' <summary>
	''' Rechecks validity and whether the offset controls are enabled for the new selection.
	''' </summary>
	Private Sub GcmbWorkingDate_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbWorkingDate.SelectedIndexChanged
		Modify = True
		UpdateContext()
	End Sub

	''' <summary>
	''' The dialog shows only lines of the selected export type. When a line is picked and the label
	''' is still empty, the label is copied from that line, found by company and code; a failed
	''' lookup leaves the label empty.
	''' </summary>
	Private Sub GSelLine_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.ButtonClick
		Dim Code As GBasic.GBString
		Dim lineList As frmLineList
		Dim Line As GLine
        Dim State As Boolean

        Line = New GLine
		Code = New GBasic.GBString
		lineList = New frmLineList
        Me.Cursor = Cursors.WaitCursor
		lineList.CodeSelected = Code
		lineList.TypeExpFilter = GcmbTypeExp.BoundText
		lineList.GSelect = True
		lineList.ShowDialog()
		loadGSelLine()
		If Code.Value <> "" Then
			GSelLine.Code = Trim(Code.Value)
			Modify = True
			If txtLabel.Text = "" Then
                State = Line.Find(GGlobal.GGEXPI.Company.Code, Code)
                If State Then
                    txtLabel.Text = Line.Label.Value
                End If
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

	Private Sub frmTableExp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		frmLoaded = False
		'Recopie les paramètres
		loadGcmbTypeExp()
		loadGcmbHeadLineType()
		' An empty code means a new record whose code is typed in mskCode and whose type can still
		' be chosen; otherwise the type is locked and the code is shown read-only.
		GCreate = (TableExp.Code.Value = "")
		AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")
		GNumOffset.Text = CStr(TableExp.Offset)
		GcmbHealLineType.BoundText = CStr(TableExp.HeadLineType)
		If GCreate Then
			lblCodeValue.Visible = False
		Else
			GcmbTypeExp.GEnabled = False
			mskCode.Visible = False
			' In edit mode the working date list is built from the stored type, so the stored
			' working date can be selected right after.
			LoadLists()
			SelectWorkingDateItem(TableExp.WorkingDate)
			txtStartSectionTag.Text = TableExp.StartSectionTag.Value
			txtEndSectionTag.Text = TableExp.EndSectionTag.Value
		End If
		' In create mode nothing above sets the type, so the worker is normally obtained later in
		' GcmbTypeExp_Change.
		If GcmbTypeExp.BoundText <> "" Then
            GetWorker(CType(GcmbTypeExp.BoundText, GDeclaration.EExportType), worker)
        End If
        'Charge les Message
        LoadMessage()

		frmLoaded = True
		UpdateContext()
		Me.MinimumSize = Me.Size
		' Reset last because filling the controls above raises the change handlers that set
		' Modify.
		Modify = False
	End Sub

	Private Sub loadGcmbTypeExp()
		GcmbTypeExp.DatabaseName = GGlobal.GGEXPI.MMessage.Source
		GcmbTypeExp.Language = GBasicGBGlobal_definst.GB.Language
		' Types returned by GetForbiddenTypeExpList are excluded from the choices.
		GcmbTypeExp.CodeLimit = "Code NOT IN (" + GGlobal.MTableExp.GetForbiddenTypeExpList(False) + ")"
		GcmbTypeExp.OrderBy = "Label ASC"
		GcmbTypeExp.Domain = "14"
	End Sub

    Private Sub loadGcmbHeadLineType()
        GcmbHealLineType.DatabaseName = GGlobal.GGEXPI.MMessage.Source
        GcmbHealLineType.Language = GBasicGBGlobal_definst.GB.Language
        GcmbHealLineType.Domain = "55"
    End Sub

	''' <summary>
	''' Rebuilds the working date choices for the current type, and each item carries its enum value
	''' as data. Every branch adds at least one item. With a single item the combo is disabled and
	''' greyed, and that item's data becomes the default; otherwise the branch's default string is
	''' converted to the enum. Example: type "2" gives two items, enables the combo and sets the
	''' default to 1.
	''' </summary>
	Private Sub loadGcmbWorkingDate()
		Dim [Default] As String
		Dim XMess As GBasic.GMessage

		XMess = New GBasic.GMessage
		' Clearing leaves no item selected, so the caller must select one or OK stays disabled.
		GcmbWorkingDate.Items.Clear()
        Select Case GcmbTypeExp.BoundText
            Case "1", "64", "256"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDAccountingDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDOperationDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDStartValidityDate)
                [Default] = "1"

            Case "2", "512", "8192"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDAccountingDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDOperationDate)
                [Default] = "1"

            Case "4"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInvoiceValidationDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInvoiceDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInsertDate)
                [Default] = "2"

            Case "8"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDNone)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInsertDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDUpdateDate)
                [Default] = "0"

            Case "16"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDNone)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInvoicePaymentDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInsertDate)
                [Default] = "3"

            Case "128"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDNone)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInsertDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDUpdateDate)
                [Default] = "0"

            Case "1024"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDNone)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInsertDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDUpdateDate)
                [Default] = "0"

            Case "4096"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDNone)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDInsertDate)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDEncashDate)
                [Default] = "0"

            Case "16384"
                AddWorkingDate(GDeclaration.EWorkingDate.EWDNone)
                AddWorkingDate(GDeclaration.EWorkingDate.EWDOperationDate)
                [Default] = "0"

            Case Else
                AddWorkingDate(GDeclaration.EWorkingDate.EWDNone)
                [Default] = "0"
        End Select
		GcmbWorkingDate.Enabled = (GcmbWorkingDate.Items.Count > 1)
		GcmbWorkingDate.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(GcmbWorkingDate.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))
		DefaultWorkingDate = IIf(GcmbWorkingDate.Items.Count = 1, VB6.GetItemData(GcmbWorkingDate, 0), [Default])
	End Sub

	Private Sub AddWorkingDate(ByRef WD As GDeclaration.EWorkingDate)
		' The visible text is message group 45 indexed by the enum value.
		GcmbWorkingDate.Items.Add(New VB6.ListBoxItem(GGlobal.MMessage.FindMessage(45, CShort(WD)), WD))
	End Sub

	''' <summary>
	''' Selects the first item whose data equals Item; with no match the selection is left
	''' unchanged.
	''' </summary>
	Private Sub SelectWorkingDateItem(ByRef Item As GDeclaration.EWorkingDate)
		Dim I As Short

		For I = 0 To GcmbWorkingDate.Items.Count - 1
			If VB6.GetItemData(GcmbWorkingDate, I) = Item Then
				GcmbWorkingDate.SelectedIndex = I
				Exit For
			End If
		Next I
	End Sub

	''' <summary>
	''' Used only when editing. The type is set first because loadGSelLine filters on it, and the
	''' selector codes are set after their queries are loaded.
	''' </summary>
	Private Sub LoadLists()
		lblCodeValue.Text = TableExp.Code.Value
		txtLabel.Text = TableExp.Label.Value

		GcmbTypeExp.BoundText = TableExp.TypeExp

		loadGcmbWorkingDate()
		loadGSelLimit()
		loadGSelLine()

		GSelLine.Code = TableExp.Line_Code.Value
		GSelLimit.Code = TableExp.Limit_Code.Value
	End Sub

	Private Sub UpdateContext()
		Dim State As Boolean

		' Does nothing until Load has finished, so validation runs on a fully filled form.
		If frmLoaded Then
            State = True
            'Contrôle de saisie
            State = State And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
            State = State And GUIGUIGlobal_definst.GU.IsFieldValid(txtLabel.Text <> "", lblLabel)
            State = State And GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And GcmbTypeExp.BoundText = ""), lblTypeExp)
            State = State And GUIGUIGlobal_definst.GU.IsFieldValid(GcmbWorkingDate.SelectedIndex <> -1, lblWorkingDate)
			cmdOK.Enabled = State And AllowUpd

            ' And and AndAlso share one precedence level and group left to right, so
            ' IsLimitAllowed runs only when a non-empty type and a worker are both present; the
            ' CType of an empty type is never reached.
            State = GcmbTypeExp.BoundText <> "" _
                    And Not worker Is Nothing _
                    AndAlso worker.IsLimitAllowed(CType(GcmbTypeExp.BoundText, GDeclaration.EExportType))
            ' The limit code is cleared whenever limits are not allowed for the type, so a value
            ' behind a disabled selector is not carried into the save.
            If Not State Then
                GSelLimit.Code = ""
            End If
            GSelLimit.Enabled = State And AllowUpd
            GSelLine.Enabled = AllowUpd And GcmbTypeExp.BoundText <> ""
			If GcmbWorkingDate.SelectedIndex <> -1 Then
				' The offset controls are enabled only when the selected working date has nonzero
				' data, matching cmdOK storing 0 in that case.
				updOffset.Enabled = VB6.GetItemData(GcmbWorkingDate, GcmbWorkingDate.SelectedIndex) <> 0
				GNumOffset.GEnabled = VB6.GetItemData(GcmbWorkingDate, GcmbWorkingDate.SelectedIndex) <> 0
                GNumOffset.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(GNumOffset.GEnabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))
            End If
        End If
    End Sub

	''' <summary>
	''' Reacts only while creating; in edit mode the combo is disabled and the value set by
	''' LoadLists is ignored here. The order matters: selectors and working dates are rebuilt for
	''' the new type and the default date is selected. The line is cleared because lines are
	''' filtered by type, and the worker is fetched before UpdateContext reads it.
	''' </summary>
	Private Sub GcmbTypeExp_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbTypeExp.Change
		If GCreate And (GcmbTypeExp.BoundText <> "") Then
			loadGSelLimit()
			loadGSelLine()
			loadGcmbWorkingDate()
			SelectWorkingDateItem(DefaultWorkingDate)
			GSelLine.Code = ""
            GetWorker(CType(GcmbTypeExp.BoundText, GDeclaration.EExportType), worker)
            UpdateContext()

			Modify = True
		End If
	End Sub

	Private Sub GcmbHealLineType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbHealLineType.Change
		Modify = True
	End Sub

	Private Sub GSelLine_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.Change
		Modify = True
	End Sub

	Private Sub GSelLimit_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.Change
		Modify = True
	End Sub

	''' <summary>
	''' Looks up the referenced limit by company and code and shows it; the cursor is restored
	''' before any error message appears.
	''' </summary>
	Private Sub GSelLimit_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLimit.DblClick
		Dim Limit As GLimit
		Dim ErrorOccurs As Boolean

		Limit = New GLimit
		If GSelLimit.Code <> "" Then
            Me.Cursor = Cursors.WaitCursor

            Limit.Code.Value = GSelLimit.Code
            ErrorOccurs = Not Limit.Find(GGlobal.GGEXPI.Company.Code, Limit.Code)
            If Not ErrorOccurs Then
                Limit.Show(Me)
            End If

            Me.Cursor = Cursors.Default
			If ErrorOccurs Then
				GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
			End If
		End If

	End Sub

	''' <summary>
	''' Same pattern as the limit double-click, applied to the selected line.
	''' </summary>
	Private Sub GSelLine_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelLine.DblClick
		Dim Line As GLine
		Dim ErrorOccurs As Boolean

		Line = New GLine
		If GSelLine.Code <> "" Then
            Me.Cursor = Cursors.WaitCursor

            Line.Code.Value = GSelLine.Code
            ErrorOccurs = Not Line.Find(GGlobal.GGEXPI.Company.Code, Line.Code)
            If Not ErrorOccurs Then
                Line.Show(Me)
            End If
            Me.Cursor = Cursors.Default
			If ErrorOccurs Then
				GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
			End If
		End If

	End Sub

	Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		UpdateContext()
		Modify = True
	End Sub

	Private Sub txtEndSectionTag_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEndSectionTag.TextChanged
		Modify = True
	End Sub

	Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
		UpdateContext()
		Modify = True
	End Sub

	Private Sub GNumOffset_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumOffset.Change
		Modify = True
	End Sub

	''' <summary>
	''' The query trims code and label and joins them for display, restricted to the current company
	''' by the condition text from VBtoSQLEgal.
	''' </summary>
	Private Sub loadGSelLimit()
		Dim Filter As String

		Filter = "SELECT ltrim(rtrim(Code)) as SCode, ltrim(rtrim(Code)) + ' ' + ltrim(rtrim(Label)) as SLabel"
		Filter = Filter & " FROM [Limit] WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
		GSelLimit.DSN = GGlobal.GGEXPI.DSN
		GSelLimit.SQL = Filter
		GSelLimit.CodeField = "SCode"
		GSelLimit.LabelField = "SLabel"
	End Sub

	Private Sub loadGSelLine()
		Dim Filter As String
		'Filtre sur le type d'export
		Filter = "SELECT ltrim(rtrim(Code)) as SCode, ltrim(rtrim(Code)) + ' ' + ltrim(rtrim(Label)) as SLabel"
		Filter = Filter & " FROM Line WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
		' Val turns the type text into a number, so only a number reaches the SQL, and an empty
		' type gives 0. Example: type "64" appends TypeExp=64.
		Filter = Filter & " AND TypeExp=" & Val(GcmbTypeExp.BoundText)
		GSelLine.DSN = GGlobal.GGEXPI.DSN
		GSelLine.SQL = Filter
		GSelLine.CodeField = "SCode"
		GSelLine.LabelField = "SLabel"
	End Sub

	Private Sub txtStartSectionTag_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartSectionTag.TextChanged
		Modify = True
	End Sub

	Private Sub updOffset_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles updOffset.Scroll
        ' A lower scroll value raises the offset by one and a higher one lowers it; for example,
        ' offset 3 becomes 4 when the value moves down.
        If e.NewValue < updOffset.Value Then
            GNumOffset.Text = CStr(CDbl(GNumOffset.Text) + 1)
        ElseIf e.NewValue > updOffset.Value Then
            GNumOffset.Text = CStr(CDbl(GNumOffset.Text) - 1)
        End If
    End Sub

    Private Sub frmTableExp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Asks only when something changed and the user could have saved it; answering No cancels
        ' the close and keeps the form open.
        If Modify And AllowUpd Then
            If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then e.Cancel = True : Exit Sub
        End If

        ' From here errors are ignored, so releasing TableExp and closing the four data-bound
        ' controls' connections does not interrupt the close.
        On Error Resume Next
        TableExp = Nothing
        GcmbTypeExp.GConnectClose()
        GcmbHealLineType.GConnectClose()
        GSelLimit.GConnectClose()
        GSelLine.GConnectClose()
    End Sub
End Class
