' Edits one batch record: its identification, an ordered list of exports, output paths, trace and
' date defaults, culture and encoding, and a browser for the archived run folders. The caller sets
' Batch before the form is shown, and Load copies it into the controls. Edits go back into Batch
' only through FillBatch, which runs from both OK and Run. OK saves the batch and rebuilds its
' export links in one database transaction. The Modify flag records unsaved edits so that closing
' can ask for confirmation, and formLoaded keeps the change handlers quiet while Load fills the
' controls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmBatch
	Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' Message identifiers in the form's message domain. LoadMessage and the Clear prompt pass them
    ''' to FindMessage to get the captions, options and prompt texts.
    ''' </summary>
    Private Enum EfrmBatch
        ETitle = 0
        EfraIdentification = 3
        ElblCode = 4
        ElblLabel = 5
        ElblMove = 6
        EcmdAdd = 7
        EcmdDelete = 8
        Etab0 = 9
        Etab1 = 10
        Etab3 = 11
        ECCode = 12
        ECLabel = 13
        EcmdOK = 14
        EcmdCancel = 15
        EcmdRun = 16
        Etab2 = 17
        ElblTraceLevel = 18
        EoptBatchPathFixed = 19
		EoptFileAppend = 20
		EoptFileReplace = 21
		EchkAllowAutomatic = 22
        ElblTraceLevel0 = 23
        ElblTraceLevel1 = 24
        ElblTraceLevel2 = 25
        ElblTraceLevel3 = 26
        ElblTraceLevel4 = 27
        ElblArchivePath = 28
        ElblHistory = 29
        ElblFiles = 30
        EcmdView = 31
        ENew = 32
        ElblEncodingMode = 33
        EcmdClear = 34
        EClearTitle = 35
        EClearMsg1 = 36
        EClearMsg2 = 37
        EoptBatchPathLine = 38
        ElblAppendFile = 39
        ElblDefaultStartDate = 40
        ElblDefaultEndDate = 41
        EfraDefaultRunnigDates = 42
        ElblShellCmd = 43
        ElblCulture = 44
        ElblBatchPath = 45
        ElblBatchPathLine = 46
    End Enum

	''' <summary>
	''' The record being edited. It must be set before Load runs, because an empty Code makes the
	''' form open in create mode.
	''' </summary>
	Public Batch As GBatch
	''' <summary>
	''' Grid data with one row per linked export and NBCOL columns (CCODE, CLABEL). Row order is the
	''' run order saved by cmdOK_Click.
	''' </summary>
	Private XTab As New GUI.GXArray
	''' <summary>
	''' Number of rows in XTab. It is kept by hand in step with every Redim, Insert and Delete on
	''' the array.
	''' </summary>
	Private nbList As Short
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 1
    Private Const NBCOL As Short = 2
    Dim oldTraceLevel As Byte
	Private GCreate As Boolean
	''' <summary>
	''' Set by the change handlers and cleared at the end of Load and after a successful save.
	''' frmBatch_Closing reads it to decide whether to ask before closing.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' True once a row has been added or deleted since load. While set, UpdateContext keeps Run
	''' disabled.
	''' </summary>
	Private modifyExports As Boolean
	Private BatchFileMessage As String
	Private TraceFileMessage As String
	Private SummaryFileMessage As String
    ''' <summary>
    ''' Full paths of the files in the selected archive folder, 1-based and kept parallel to
    ''' FileTypes and to the lstFiles entries.
    ''' </summary>
    Private Files As GBasic.GCollectionString
    Private FileTypes As GBasic.GCollectionInteger
    ''' <summary>
    ''' Result of the "SEUpdate" permission check. When false, OK, the list buttons and most inputs
    ''' stay disabled.
    ''' </summary>
    Private AllowUpd As Boolean
	Private formLoaded As Boolean
	
    Private Sub LoadMessage()
        ' The window title gets the batch code, or the message for a new batch when the code is
        ' empty.
        Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ETitle) & " - " & VB.IIf(Batch.Code.Value = "", GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ENew), Batch.Code.Value)
        BatchFileMessage = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDFileType, GDeclaration.EFileType.EFTBatch)
        TraceFileMessage = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDFileType, GDeclaration.EFileType.EFTTrace)
        SummaryFileMessage = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDFileType, GDeclaration.EFileType.EFTSummary)
        fraIdentification.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EfraIdentification)
        lblCode.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblCode)
        lblLabel.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblLabel)
        lblMove.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblMove)
        cmdAdd.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EcmdAdd)
        cmdDelete.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EcmdDelete)
        TabPage0.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.Etab0)
        TabPage1.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.Etab1)
        TabPage2.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.Etab2)
        TabPage3.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.Etab3)
        List.Columns(CCODE).Caption = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ECCode)
        List.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ECLabel)
        cmdOK.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EcmdOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EcmdCancel)
        cmdRun.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EcmdRun)
        lblTraceLevel.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblTraceLevel)
        lblAppendFile.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblAppendFile)
        lblBatchPath.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblBatchPath)
        fraDefaultRunnigDates.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EfraDefaultRunnigDates)
        lblDefaultStartDate.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblDefaultStartDate)
        lblDefaultEndDate.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblDefaultEndDate)
        lblCulture.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblCulture)
        lblEncodingMode.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblEncodingMode)
        ' The two path options are added in a fixed order. Index 0 means a fixed folder and index
        ' 1 means a path taken from a line, and Load, FillBatch and UpdateContext all depend on
        ' that order.
        cmbBatchPath.Items.Add(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EoptBatchPathFixed)))
        cmbBatchPath.Items.Add(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EoptBatchPathLine)))
        ' Index 0 means append and index 1 means replace. FillBatch maps index 0 to AppendFile =
        ' True.
        cmbAppenFile.Items.Add(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EoptFileAppend)))
        cmbAppenFile.Items.Add(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EoptFileReplace)))
        chkAllowAutomatic.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EchkAllowAutomatic)
        lblShellCmd.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblShellCmd)
		lblArchivePath.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblArchivePath)
		lblHistory.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblHistory)
		lblFiles.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblFiles)
		cmdView.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EcmdView)
        cmdClear.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EcmdClear)
        lblBatchPathLine.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.ElblBatchPathLine)
        lblBatchLine.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDObjectNames, GDeclaration.EObjectName.EONLine) & " :"
	End Sub

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        Dim rep As MsgBoxResult
        Dim old As String

        ' The default button is No, so pressing Enter does not clear the history.
        rep = MsgBox(GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EClearMsg1) & vbCrLf & GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EClearMsg2), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmBatch, EfrmBatch.EClearTitle))
        If rep = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' ClearHistory works on Batch.ArchivePath. The text box value is swapped in for the
            ' call, so the folder on screen is cleared even if it has not been saved yet.
            ' Restoring the value afterwards keeps the unsaved path out of Batch.
            old = Batch.ArchivePath.Value
            Batch.ArchivePath.Value = txtArchivePath.Text
            GGlobal.MBatch.ClearHistory(Batch)
            Batch.ArchivePath.Value = old
            ' Reload the history list, which clears both lists, then recompute the button states
            ' from the now-empty folder.
            LoadlstHistory()
            UpdateContext()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub cmdExploreArchive_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExploreArchive.Click
        Dim chemin As String

        chemin = GUI.GGUI.ShowFolders("", Nothing)
        If chemin <> "" Then
            ' The trailing backslash is dropped because later code adds "\" itself. For example,
            ' "C:\Logs\" is stored as "C:\Logs", so the result is "C:\Logs\code-…" with a single
            ' separator.
            If VB.Right(chemin, 1) = "\" Then
                chemin = VB.Left(chemin, Len(chemin) - 1)
            End If
            txtArchivePath.Text = chemin
            Modify = True
            UpdateContext()
            ' The chosen folder is saved as the default that Load reads when a new batch is
            ' created.
            GGlobal.Config.WriteString("DefaultArchivePath", "Path", chemin)
        End If
    End Sub


    Private Sub cmdExploreBatchPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExploreBatchPath.Click
        Dim chemin As String

        chemin = GUI.GGUI.ShowFolders("", Nothing)
        If chemin <> "" Then
            If VB.Right(chemin, 1) = "\" Then
                chemin = VB.Left(chemin, Len(chemin) - 1)
            End If
            ' Modify and UpdateContext are not called here because txtBatchPath_TextChanged runs
            ' on this assignment and does both.
            txtBatchPath.Text = chemin
        End If
    End Sub

    Private Sub cmdView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdView.Click
        Dim fExp As New GFileExp

        ' SelectedIndex is 0-based and the collections are 1-based. The list entry at index 0 maps
        ' to Files.Item(1) and FileTypes.Item(1), because LoadHistoryFiles adds to all three in
        ' the same order.
        fExp.Init(Files.Item(lstFiles.SelectedIndex + 1), FileTypes.Item(lstFiles.SelectedIndex + 1), Batch.EncodingMode, GDeclaration.ETraceLevel.ETLNone)

        ' DateToDir turns the displayed history entry back into the folder suffix, which gives the
        ' archive title for the viewer.
        fExp.Show(MBatch.GetArchiveTitle(Batch, MBatch.DateToDir(VB6.GetItemString(lstHistory, lstHistory.SelectedIndex))))
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim Export As New GBasic.GBString
		Dim i As Short
		Dim BeginTransOK As Boolean
		
		' Every step below runs only while BeginTransOK is still true, so the first failure skips
		' the rest, and the final result goes to EndTransaction.
		BeginTransOK = MDB.BeginTransaction
		
		If BeginTransOK Then
			FillBatch()
			If GCreate Then
                ' The code and company are only set when creating. An existing batch keeps its
                ' code because mskCode is hidden in that mode.
                Batch.Code.Value = mskCode.Text
                Batch.CompanyCode.Value = GGEXPI.Company.Code.Value
				BeginTransOK = Batch.AddNew(False)
			Else
				BeginTransOK = Batch.Update(False)
			End If
		End If
		
		If BeginTransOK Then
			' The links are rebuilt from scratch: all existing export links are removed, then each
			' grid row is linked again. This makes reordering and deletion take effect.
			BeginTransOK = GGlobal.MBatch.UnlinkAllExportFromBatch(Batch, False)
		End If
		
		If BeginTransOK Then
			' Positions are 1-based in grid order. With three rows, the exports are linked at
			' positions 1, 2 and 3. When nbList is 0, the loop runs from 0 to -1 and adds nothing.
			For i = 0 To CShort(nbList - 1)
				Export.Value = XTab.Value(i, CCODE)
				BeginTransOK = GGlobal.MBatch.LinkExportToBatch(Batch, Export, CShort(i + 1), False)
				If Not BeginTransOK Then
                    Exit For
                End If
			Next 
		End If
		
		MDB.EndTransaction(BeginTransOK)
		
		If BeginTransOK Then
			' Modify is cleared before Close, so frmBatch_Closing does not ask for confirmation
			' after a successful save.
			Modify = False
			Me.Close()
		Else
            ' On failure the form stays open with the user's edits, and the error held in
            ' GGEXPI.Error is shown.
            GUI.GErrorMessage.Display(GGEXPI.Error, True, "")
		End If
	End Sub

    ''' <summary>
    ''' Copies the controls into Batch without touching the database. cmdOK_Click saves afterwards,
    ''' while cmdRun_Click runs the batch with these values directly.
    ''' </summary>
    Private Sub FillBatch()
		
        Batch.Label.Value = txtLabel.Text
        ' The fixed folder and the line code rule each other out. The option not selected in
        ' cmbBatchPath is stored as an empty string.
        Batch.BatchPath.Value = VB.IIf(cmbBatchPath.SelectedIndex = 0, txtBatchPath.Text, "")
        Batch.BatchPathLine.Value = VB.IIf(cmbBatchPath.SelectedIndex = 1, GSelPathLine.Code, "")
        Batch.AllowAutomatic.Value = Me.chkAllowAutomatic.CheckState = System.Windows.Forms.CheckState.Checked
        Batch.TraceLevel = CType(GcmbTraceLevel.BoundText, GDeclaration.ETraceLevel)
        Batch.ArchivePath.Value = txtArchivePath.Text
        Batch.AppendFile.Value = (cmbAppenFile.SelectedIndex = 0)
        Batch.DefaultStartDate = CType(GcmbDefaultStartDate.BoundText, GDeclaration.EDefaultRunningDate)
        Batch.DefaultEndDate = CType(GcmbDefaultEndDate.BoundText, GDeclaration.EDefaultRunningDate)
        ' When an offset box is hidden for the chosen date rule, 0 is stored instead of whatever
        ' value the hidden box still holds.
        Batch.DefaultStartDateOffset = CType(IIf(DefaultStartDateOffsetVisible(), updDefaultStartDateOffset.Value, 0), Integer)
        Batch.DefaultEndDateOffset = CType(IIf(DefaultEndDateOffsetVisible(), updDefaultEndDateOffset.Value, 0), Integer)
        Batch.ShellCmd.Value = txtShellCmd.Text
        ' The combo text is one of the enum names added by LoadCmbEncodingMode, so Parse gets it
        ' back as a value.
        Batch.EncodingMode = CType([Enum].Parse(GetType(GDeclaration.EEncodingMode), cmbEncodingMode.Text), GDeclaration.EEncodingMode)
        If cmbCulture.Text <> "" Then
            ' The combo holds CultureInfo objects. With Option Strict Off, the .name call is
            ' resolved at run time to the culture name.
            Batch.CultureName.Value = cmbCulture.SelectedItem.name
        Else
            Batch.CultureName.Value = ""
        End If
    End Sub

    Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRun.Click
        Dim OK As Boolean

        ' The batch runs with the current edits even if they are not saved. UpdateContext allows
        ' Run only for an existing batch whose export list has not changed.
        FillBatch()
        OK = MBatch.RunNotAutomatic(Batch)

        If OK Then
            LoadlstHistory()
        End If
    End Sub

    Private Sub GSelPathLine_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelPathLine.DblClick
        Dim BApp As New GLine
        Dim Code As New GBasic.GBString
        Dim OK As Boolean

        ' Opens the selected line's own form. Nothing happens when no line is selected or the line
        ' is not found.
        If GSelPathLine.Code <> "" Then
            Code.Value = GSelPathLine.Code
            OK = BApp.Find(GGEXPI.Company.Code, Code)
            If OK Then
                BApp.Show(Me)
            End If
        End If
    End Sub

    Private Sub lstFiles_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFiles.DoubleClick
        ' The double-click only opens the viewer when View is enabled, so it does nothing when
        ' there is no history.
        If cmdView.Enabled Then
            cmdView_Click(cmdView, New System.EventArgs())
        End If
    End Sub

    Private Sub lstHistory_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHistory.DoubleClick
        lstFiles_DoubleClick(lstFiles, New System.EventArgs())
    End Sub

    Private Sub lstHistory_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHistory.SelectedIndexChanged
        ' Each new selection rebuilds the file list from the matching archive folder.
        LoadHistoryFiles()
    End Sub

    Private Sub GcmbDefaultStartDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbDefaultStartDate.Change
        UpdateContext()
        Modify = True
    End Sub

    Private Sub GcmbDefaultEndDate_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbDefaultEndDate.Change
        UpdateContext()
        Modify = True
    End Sub

    Private Sub GSelPathLine_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelPathLine.Change
        Modify = True
    End Sub

    Private Sub chkAllowAutomatic_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAllowAutomatic.CheckStateChanged
        Modify = True
    End Sub

    Private Sub txtArchivePath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtArchivePath.TextChanged
        ' Typing a new archive path reloads the history for an existing batch after load. A new
        ' batch has no code yet to match folder names against.
        If Not GCreate And Me.formLoaded Then
            Me.Cursor = Cursors.WaitCursor
            LoadlstHistory()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub txtBatchPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBatchPath.TextChanged
        UpdateContext()
        Modify = True
        ' The full path is shown as a tooltip only when it is longer than 40 characters. Otherwise
        ' the tooltip is cleared.
        ToolTip1.SetToolTip(txtBatchPath, CStr(VB.IIf(Len(txtBatchPath.Text) > 40, txtBatchPath.Text, "")))
    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        UpdateContext()
        Modify = True
    End Sub

    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        UpdateContext()
        Modify = True
    End Sub

    Private Sub txtShellCmd_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtShellCmd.TextChanged
        Modify = True
    End Sub

    Private Sub GcmbTraceLevel_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GcmbTraceLevel.Change
        Modify = True
    End Sub

	Private Sub frmBatch_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim pPath As String
		
		pPath = ""

        ' Kept false while the controls are filled, so UpdateContext and the archive-path handler
        ' return early. Setting control values fires their change handlers.
        formLoaded = False

        ' The database-bound combos and the line selector get their sources before the BoundText
        ' and Code values are assigned below.
        LoadGcmbDefaultRunningDates()
        LoadGSelPathLine()
        LoadMessage()
        LoadCmbCulture()
        LoadCmbEncodingMode()

		oldTraceLevel = 0
		modifyExports = False
		nbList = 0
		
		' Create mode is chosen by an empty batch code.
		GCreate = Batch.Code.Value = ""
        Me.AllowUpd = GGEXPI.Cashier.Allow("SEUpdate")
        ' With nbList = 0, the upper row bound is -1, which leaves an empty array with two
        ' columns.
        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        GcmbDefaultStartDate.BoundText = CType(Batch.DefaultStartDate, String)
        GcmbDefaultEndDate.BoundText = CType(Batch.DefaultEndDate, String)
        ' AppendFile True maps to index 0 (append) and False maps to index 1 (replace), matching
        ' the order in LoadMessage.
        cmbAppenFile.SelectedIndex = CInt(IIf(Batch.AppendFile.Value, 0, 1))
        ' A batch with a path-line code opens on the line option (index 1). Otherwise it opens on
        ' the fixed folder (index 0).
        cmbBatchPath.SelectedIndex = CInt(IIf(Batch.BatchPathLine.Value = "", 0, 1))
        GcmbTraceLevel.BoundText = CType(Batch.TraceLevel, String)
        updDefaultStartDateOffset.Value = Batch.DefaultStartDateOffset
        updDefaultEndDateOffset.Value = Batch.DefaultEndDateOffset
		If GCreate Then
            lblCodeValue.Visible = False
            ' A new batch starts with the archive folder saved last time, or the local path plus
            ' "\log\Export" if none is saved.
            GGlobal.Config.ReadString("DefaultArchivePath", "Path", GBasicGBGlobal_definst.GB.GLocalPath & "\log\Export", pPath, False)
            txtArchivePath.Text = pPath
        Else
            ' The grid is filled only for an existing batch, because a new one has no linked
            ' exports yet.
            LoadGrid()
            mskCode.Visible = False
            chkAllowAutomatic.CheckState = CInt(IIf(Batch.AllowAutomatic.Value, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked))
            GSelPathLine.Code = Batch.BatchPathLine.Value
            lblCodeValue.Text = Batch.Code.Value
            txtLabel.Text = Batch.Label.Value
            txtBatchPath.Text = Batch.BatchPath.Value
            txtArchivePath.Text = Batch.ArchivePath.Value
            txtShellCmd.Text = Batch.ShellCmd.Value
            If Batch.CultureName.Value <> "" Then
                ' The saved culture is found in the list by building a CultureInfo from its name
                ' and using IndexOf.
                cmbCulture.SelectedIndex = cmbCulture.Items.IndexOf(New System.Globalization.CultureInfo(Batch.CultureName.Value))
            End If
        End If
        cmbEncodingMode.Text = Batch.EncodingMode.ToString()
        InitGrid()

        formLoaded = True
        UpdateContext()
        ' The size after layout becomes the minimum size, so the window can grow but not shrink
        ' below it.
        Me.MinimumSize = Me.Size
		' Cleared last, because the assignments above fire change handlers that set Modify.
		Modify = False
    End Sub
	
    ''' <summary>
    ''' Recomputes which controls are enabled and visible from the current inputs and permissions.
    ''' Change handlers call it, and it does nothing until Load has finished.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Valid As Boolean

		Valid = True

		If Not formLoaded Then
			Exit Sub
		End If
		
        With GUIGUIGlobal_definst.GU
            ' The code is required only in create mode. The label and archive path are always
            ' required, and each check goes through IsFieldValid with its own label.
            Valid = Valid And .IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
            Valid = Valid And .IsFieldValid(Not (txtLabel.Text = ""), lblLabel)
            Valid = Valid And .IsFieldValid(Not (txtArchivePath.Text = ""), lblArchivePath)
        End With

		cmdOK.Enabled = Valid And AllowUpd
		' Run needs an existing batch with a label and archive path, at least one export, and no
		' unsaved change to the export list.
		cmdRun.Enabled = (Not GCreate Or mskCode.Text <> "") And txtLabel.Text <> "" And txtArchivePath.Text <> "" And Not GCreate And nbList > 0 And Not modifyExports
		cmdDelete.Enabled = nbList > 0 And AllowUpd
        cmdClear.Enabled = lstHistory.Items.Count > 0 And AllowUpd
        cmdView.Enabled = lstHistory.Items.Count > 0
		' The up and down buttons are updated only when the grid has a current row. Up needs a row
		' above it and Down needs a row below it, which keeps Permut within range.
		If Not IsDbNull(List.Bookmark) Then
            cmdUp.Enabled = List.Bookmark > 0 And AllowUpd
            cmdDown.Enabled = List.Bookmark < (nbList - 1) And AllowUpd
        End If
        updDefaultStartDateOffset.Visible = DefaultStartDateOffsetVisible()
        lblDefaultStartDateOffset.Visible = DefaultStartDateOffsetVisible()
        ' When the offset box is shown, the date combo shrinks so that the combo, offset label,
        ' offset box and a 10-pixel gap fit the width of txtShellCmd. For example, widths of 300,
        ' 60 and 40 leave 300 − 60 − 40 − 10 = 190 for the combo.
        GcmbDefaultStartDate.Width = CType(IIf(DefaultStartDateOffsetVisible(), (txtShellCmd.Width - updDefaultStartDateOffset.Width - lblDefaultStartDateOffset.Width - 10), txtShellCmd.Width), Integer)
        updDefaultEndDateOffset.Visible = DefaultEndDateOffsetVisible()
        lblDefaultEndDateOffset.Visible = DefaultEndDateOffsetVisible()
        GcmbDefaultEndDate.Width = CType(IIf(DefaultEndDateOffsetVisible(), (txtShellCmd.Width - updDefaultEndDateOffset.Width - lblDefaultEndDateOffset.Width - 10), txtShellCmd.Width), Integer)
        cmdAdd.Enabled = AllowUpd
        txtLabel.Enabled = AllowUpd
        GcmbTraceLevel.Enabled = AllowUpd
        cmdExploreArchive.Enabled = AllowUpd
        chkAllowAutomatic.Enabled = AllowUpd
        cmbAppenFile.Enabled = AllowUpd
        txtBatchPath.Enabled = AllowUpd
        ' Only the controls for the selected path option are shown: the folder box and browse
        ' button for index 0, the line selector and its label for index 1.
        txtBatchPath.Visible = cmbBatchPath.SelectedIndex = 0
        cmdExploreBatchPath.Enabled = AllowUpd
        cmdExploreBatchPath.Visible = cmbBatchPath.SelectedIndex = 0
        lblBatchPathLine.Visible = cmbBatchPath.SelectedIndex = 0
        GSelPathLine.Enabled = AllowUpd
        GSelPathLine.Visible = cmbBatchPath.SelectedIndex = 1
        lblBatchLine.Visible = cmbBatchPath.SelectedIndex = 1
        cmbCulture.Enabled = AllowUpd
        cmbEncodingMode.Enabled = AllowUpd
    End Sub

    ''' <summary>
    ''' The start offset applies to the three rules that take an offset, one of them based on the
    ''' end date.
    ''' </summary>
    Private Function DefaultStartDateOffsetVisible() As Boolean
        Select Case GcmbDefaultStartDate.BoundText()
            Case GDeclaration.EDefaultRunningDate.EDRDEndDateMinusOffset, GDeclaration.EDefaultRunningDate.EDRDTodayPlusOffset, GDeclaration.EDefaultRunningDate.EDRDTodayMinusOffset
                Return True
        End Select
        Return False
    End Function

    Private Function DefaultEndDateOffsetVisible() As Boolean
        Select Case GcmbDefaultEndDate.BoundText()
            ' EDRDEndDateMinusOffset is missing here because the end-date combo excludes that
            ' code (see LoadGcmbDefaultRunningDates).
            Case GDeclaration.EDefaultRunningDate.EDRDTodayPlusOffset, GDeclaration.EDefaultRunningDate.EDRDTodayMinusOffset
                Return True
        End Select
        Return False
    End Function

	''' <summary>
	''' Adds one row per linked export, in the order FindFirstExport and FindNextExport return them,
	''' growing XTab by one row before each fill.
	''' </summary>
	Private Sub LoadGrid()
		
		Dim Export As New GExport
		Dim OK As Boolean
		
		OK = Batch.FindFirstExport(Export)
		While OK
			XTab.Redim(0, nbList, 0, NBCOL - 1)
			FillRow(nbList, Export)
			nbList = CShort(nbList + 1)
			OK = Batch.FindNextExport(Export)
		End While
		
	End Sub
	
    ''' <summary>
    ''' Writes an export's code and label into grid row i. The ByRef arguments are not changed here.
    ''' </summary>
    Private Sub FillRow(ByRef i As Short, ByRef Export As GExport)
        XTab.Value(i, CCODE) = Export.Code.Value
        XTab.Value(i, CLABEL) = Export.Label.Value
    End Sub

	Private Sub InitGrid()
        XTab.BindToGrid(List)
        ' Column index CCODE + 1 is the label column, and it is fixed so it cannot be resized.
        List.Splits(0).DisplayColumns(CCODE + 1).AllowSizing = False
	End Sub

	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		Dim Export As New GExport
        Dim Code As New GBasic.GBString
        Dim frmElt As New frmExportList
		Dim OK As Boolean
		
		' The list dialog writes the chosen code into this shared object. The code is still empty
		' if the dialog is closed without a choice.
		frmElt.CodeSelected = Code
		frmElt.GSelect = True
		frmElt.ShowDialog()
		If Code.Value <> "" Then
			OK = Export.Find(GGEXPI.Company.Code, Code)
			If OK Then
				' An empty batch label takes the label of the first export added.
				If txtLabel.Text = "" Then
					txtLabel.Text = Export.Label.Value
				End If
                nbList = CShort(nbList + 1)
                ' The first row goes into the empty array through Redim. Later rows commit pending
                ' grid edits with List.Update, then insert a row at the new last index.
                If nbList <> 1 Then
                    List.Update()
                    XTab.Insert(CCODE + 1, nbList - 1)
                Else
                    XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                End If
                FillRow(nbList - 1, Export)
                ' The new row becomes the current row so the up and down buttons reflect its
                ' position.
                List.Bookmark = nbList - 1
                List.Refresh()
				UpdateContext()
				Modify = True
				modifyExports = True
			End If
		End If
	End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim Num As Integer

        ' Any error, such as having no current row, jumps to the end and leaves the counts and
        ' flags as they are, with no message.
        On Error GoTo RowError
        Num = List.Bookmark
        nbList = CShort(nbList - 1)
        ' Pending grid edits are committed only if rows remain after the deletion.
        If nbList Then
            List.Update()
        End If
        XTab.Delete(CCODE + 1, Num)
        If nbList > 0 Then
            ' The row before the deleted one becomes current, or row 0 when the first row was
            ' deleted. Deleting row 2 of 4 makes row 1 current.
            If Num > 0 Then
                List.Bookmark = Num - 1
            Else
                List.Bookmark = 0
            End If
        End If
        List.Refresh()
        UpdateContext()
        Modify = True
        modifyExports = True
        Exit Sub
RowError:
    End Sub

    Private Sub List_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles List.RowColChange
		UpdateContext()
    End Sub

	Private Sub List_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.DoubleClick
		
		Dim Export As New GExport
		Dim Code As New GBasic.GBString
		Dim OK As Boolean
		
		If nbList > 0 Then
			Me.Cursor = Cursors.WaitCursor
			' Opens the export for the current row, then rewrites that row so edits made in the
			' export form show up in the grid.
			Code.Value = XTab.Value(List.Bookmark, CCODE)
			OK = Export.Find(GGEXPI.Company.Code, Code)
			If OK Then
				Export.Show(Me)
                FillRow(CShort(List.Bookmark), Export)
			End If
			Me.Cursor = Cursors.Default
			If Not OK Then
                GUI.GErrorMessage.Display(GGEXPI.Error, True, "")
			End If
		End If
	End Sub

    Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
        Dim i As Short
        Dim iplus1 As Short
        i = CShort(List.Bookmark)
        iplus1 = CShort(i + 1)
        ' Swaps the current row with the one below it and moves the current row with it.
        ' UpdateContext allows this only when a row exists below.
        Permut(i, iplus1)
        List.Bookmark = i + 1
        List.Refresh()
        ' Only Modify is set, because reordering does not change the set of exports. OK still
        ' saves the new order through the rebuilt positions.
        Modify = True
    End Sub

    Private Sub cmdUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUp.Click
        Dim i As Short
        Dim iminus1 As Short

        i = CShort(List.Bookmark)
        iminus1 = CShort(i - 1)
        ' Swaps the current row with the one above it and moves the current row with it.
        ' UpdateContext allows this only when a row exists above.
        Permut(iminus1, i)
        List.Bookmark = i - 1
        List.Refresh()
        Modify = True
    End Sub

    ''' <summary>
    ''' Swaps both columns of two grid rows through a temporary string.
    ''' </summary>
    Private Sub Permut(ByRef lineA As Short, ByRef lineB As Short)
        Dim s As String

        s = XTab.Value(lineA, CCODE)
        XTab.Value(lineA, CCODE) = XTab.Value(lineB, CCODE)
        XTab.Value(lineB, CCODE) = s
        s = XTab.Value(lineA, CLABEL)
        XTab.Value(lineA, CLABEL) = XTab.Value(lineB, CLABEL)
        XTab.Value(lineB, CLABEL) = s
    End Sub

    Private Sub LoadGcmbDefaultRunningDates()
        GcmbDefaultStartDate.DatabaseName = GGEXPI.MMessage.Source
        GcmbDefaultStartDate.Language = GBasicGBGlobal_definst.GB.Language
        GcmbDefaultStartDate.Domain = CStr(GDeclaration.EGGEXPDomain.EGGEXPDDefaultRunningDates)

        ' The end-date combo shows every running-date rule except the one with that code, through
        ' a SQL condition on the Code column.
        GcmbDefaultEndDate.CodeLimit = "Code NOT IN (" & CStr(GDeclaration.EDefaultRunningDate.EDRDEndDateMinusOffset) & ")"
        GcmbDefaultEndDate.DatabaseName = GGEXPI.MMessage.Source
        GcmbDefaultEndDate.Language = GBasicGBGlobal_definst.GB.Language
        GcmbDefaultEndDate.Domain = CStr(GDeclaration.EGGEXPDomain.EGGEXPDDefaultRunningDates)

        GcmbTraceLevel.DatabaseName = GGEXPI.MMessage.Source
        GcmbTraceLevel.Language = GBasicGBGlobal_definst.GB.Language
        GcmbTraceLevel.Domain = CStr(GDeclaration.EGGEXPDomain.EGGEXPDTraceLevel)
    End Sub

    ''' <summary>
    ''' Clears both lists, then lists the archive subfolders named "&lt;code&gt;-" plus exactly 14
    ''' digits. For code B1, the folder "B1-12345678901234" adds "12345678901234", while "B1-old" is
    ''' skipped by the regex.
    ''' </summary>
    Private Sub LoadlstHistory()
        lstFiles.Items.Clear()
        lstHistory.Items.Clear()
        Dim Directories As New List(Of String)

        If System.IO.Directory.Exists(txtArchivePath.Text) Then
            For Each str As String In System.IO.Directory.GetDirectories(txtArchivePath.Text, Batch.Code.Value & "-*")
                Dim di As New System.IO.DirectoryInfo(str)
                Dim re As New System.Text.RegularExpressions.Regex("^" & Batch.Code.Value & "-([0-9]{14})$")
                If re.IsMatch(di.Name) Then
                    Directories.Add(di.Name.Substring(Batch.Code.Value.Length + 1))
                End If
            Next
            ' The names are fixed-width digits, so text order matches numeric order. Sorting then
            ' reversing puts the newest run at the top of the list.
            Directories.Sort(StringComparer.Ordinal)
            Directories.Reverse()
            For Each d As String In Directories
                ' DirToDate turns each digit suffix into display text, and LoadHistoryFiles and
                ' cmdView reverse it with DateToDir.
                lstHistory.Items.Add(MBatch.DirToDate(d, Space(3)))
            Next
            If lstHistory.Items.Count > 0 Then
                ' Selecting the first entry fires SelectedIndexChanged, which loads that folder's
                ' files.
                lstHistory.SetSelected(0, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the parallel file lists for the selected run folder. Batch.txt, Trace.txt and
    ''' Summary.txt are checked in that order, and only those that exist are added. If only Trace
    ''' and Summary exist, list index 0 is Trace and Files.Item(1) is its path.
    ''' </summary>
    Private Sub LoadHistoryFiles()
        Dim ArchiveTitle As String
        lstFiles.Items.Clear()
        ' New collections are created on each call, so stale paths from the previous folder cannot
        ' line up with the new list entries.
        Files = New GBasic.GCollectionString
        FileTypes = New GBasic.GCollectionInteger

        ArchiveTitle = MBatch.DateToDir(VB6.GetItemString(Me.lstHistory, Me.lstHistory.SelectedIndex))

        If Dir(txtArchivePath.Text & "\" & Batch.Code.Value & "-" & ArchiveTitle & "\Batch.txt", FileAttribute.Normal) <> "" Then
            FileTypes.Add(GDeclaration.EFileType.EFTBatch, Nothing, Nothing, Nothing)
            Files.Add(txtArchivePath.Text & "\" & Batch.Code.Value & "-" & ArchiveTitle & "\Batch.txt", Nothing, Nothing, Nothing)
            lstFiles.Items.Add(BatchFileMessage)
        End If

        If Dir(txtArchivePath.Text & "\" & Batch.Code.Value & "-" & ArchiveTitle & "\Trace.txt", FileAttribute.Normal) <> "" Then
            FileTypes.Add(GDeclaration.EFileType.EFTTrace, Nothing, Nothing, Nothing)
            Files.Add(txtArchivePath.Text & "\" & Batch.Code.Value & "-" & ArchiveTitle & "\Trace.txt", Nothing, Nothing, Nothing)
            lstFiles.Items.Add(TraceFileMessage)
        End If

        If Dir(txtArchivePath.Text & "\" & Batch.Code.Value & "-" & ArchiveTitle & "\Summary.txt", FileAttribute.Normal) <> "" Then
            FileTypes.Add(GDeclaration.EFileType.EFTSummary, Nothing, Nothing, Nothing)
            Files.Add(txtArchivePath.Text & "\" & Batch.Code.Value & "-" & ArchiveTitle & "\Summary.txt", Nothing, Nothing, Nothing)
            lstFiles.Items.Add(SummaryFileMessage)
        End If

        If lstFiles.Items.Count > 0 Then
            lstFiles.SetSelected(0, True)
        End If

        cmdView.Enabled = lstFiles.Items.Count > 0
        cmdClear.Enabled = lstFiles.Items.Count > 0 And AllowUpd

    End Sub

    Private Sub SSTab_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab.SelectedIndexChanged
        ' The Static flag keeps its value between calls, so the history loads automatically only
        ' on the first visit to the history tab. Later reloads come from Clear, Run or a change to
        ' the archive path.
        Static enteredAlreadySSTab_SelectedIndexChanged As Boolean = False

        If Not enteredAlreadySSTab_SelectedIndexChanged Then
            If SSTab.SelectedTab Is Me.TabPage3 Then
                LoadlstHistory()
                enteredAlreadySSTab_SelectedIndexChanged = True
            End If
        End If
    End Sub

    Private Sub GSelPathLine_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelPathLine.ButtonClick
        Dim code As New GBasic.GBString
        Dim frmLng As New frmLineList

        frmLng.CodeSelected = code
        frmLng.TypeExpFilter = GDeclaration.EExportType.EETFilePath
        frmLng.GSelect = True
        frmLng.ShowDialog()
        ' The line selector's source is reset after the dialog, before the chosen code is
        ' assigned.
        LoadGSelPathLine()

        If code.Value <> "" Then
            ' The chosen code is trimmed to match the trimmed SCode values returned by the
            ' selector's query.
            GSelPathLine.Code = VB.Trim(code.Value)
            Modify = True
        End If
    End Sub

    Private Sub LoadGSelPathLine()
        Dim SQL As String

        ' Lists the current company's lines of the file-path export type, with the trimmed code as
        ' the key and "code label" as the display text.
        SQL = "SELECT " & "ltrim(rtrim(Code)) as SCode, " & "ltrim(rtrim(Code)) + ' ' + ltrim(rtrim(Label)) as SLabel"
        SQL = SQL & " FROM Line WHERE CompanyCode" & GGEXPI.Company.Code.VBtoSQLEgal
        SQL = SQL & " AND TypeExp=" & CStr(GDeclaration.EExportType.EETFilePath)

        GSelPathLine.DSN = GGEXPI.DSN
        GSelPathLine.SQL = SQL
        GSelPathLine.CodeField = "SCode"
        GSelPathLine.LabelField = "SLabel"
    End Sub


    Private Sub frmBatch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim rep As MsgBoxResult

        ' The prompt appears only when there are unsaved edits the user is allowed to save.
        ' Answering No cancels the close and keeps the form open.
        If Me.Modify And Me.AllowUpd Then
            rep = GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)
            If rep = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Closes the connections held by the four database-bound controls opened during Load.
        GSelPathLine.GConnectClose()
        GcmbDefaultStartDate.GConnectClose()
        GcmbDefaultEndDate.GConnectClose()
        GcmbTraceLevel.GConnectClose()
        cmbCulture.Dispose()

    End Sub

    Private Sub CmbCulture_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCulture.SelectedIndexChanged
        Modify = True
    End Sub
    Private Sub LoadCmbCulture()
        Dim items As System.Globalization.CultureInfo()

        ' Each installed Win32 culture is added as a CultureInfo object, which FillBatch and Load
        ' rely on when reading SelectedItem and calling IndexOf.
        items = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.InstalledWin32Cultures)
        For Each lItem As System.Globalization.CultureInfo In items
            cmbCulture.Items.Add(lItem)
        Next

    End Sub

    Private Sub LoadCmbEncodingMode()
        Me.cmbEncodingMode.Items.Clear()
        ' The combo items are the enum's names, in the order GetNames returns them, so FillBatch
        ' can parse the text back to a value.
        For Each lItem As String In [Enum].GetNames(GetType(GDeclaration.EEncodingMode))
            Me.cmbEncodingMode.Items.Add(lItem)
        Next

    End Sub

    Private Sub cmbBatchPath_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBatchPath.SelectedIndexChanged
        Me.Modify = True
        Me.UpdateContext()
    End Sub

    Private Sub cmbAppenFile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAppenFile.SelectedIndexChanged
        Me.Modify = True
        Me.UpdateContext()
    End Sub

    ''' <summary>
    ''' A single handler covers both offset boxes, since either change only marks the batch as
    ''' modified.
    ''' </summary>
    Private Sub updDefaultStartDateOffset_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles updDefaultStartDateOffset.ValueChanged, updDefaultEndDateOffset.ValueChanged
        Me.Modify = True
    End Sub

    Private Sub cmdEncodingMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEncodingMode.SelectedIndexChanged
        Me.Modify = True
    End Sub

End Class
