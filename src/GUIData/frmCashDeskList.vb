''' <summary>
''' Lists the current company's cash desks in a grid, filtered by the code and type combos, and lets
''' the user open, create, delete or print them. Load wires the grid, captions and combos, and the
''' first Activated fills the grid. The List button, Clear and header clicks rebuild the SQL through
''' MakeReq and refresh, with CountReq supplying the count when the grid reports -1. UpdateContext
''' re-derives which buttons are enabled after every selection or data change. The current bookmark
''' is saved on Deactivate and Closing and restored by RefreshList, and closing is refused when no
''' central cash desk exists unless the form is handing over to an edit window.
''' </summary>
Friend Class frmCashDeskList
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Message indexes for this form's domain, passed to FindMessage; ELFrame restarts the count at
	''' 9, so ELCashDesk is 10 and EWarnNoCentral is 11.
	''' </summary>
	Private Enum ELabel
		EColCode = 0
		EColLabel
		ETitle
		EStatus
		EColType
		ElblType
		ELFrame = 9
		ELCashDesk
		EWarnNoCentral
	End Enum
    ''' <summary>
    ''' Message indexes used only by cmdPrint; EPGRCode restarts the count at 3, so the values run
    ''' from 3 up to AutoShift at 17.
    ''' </summary>
    Private Enum ECashDeskList
        ERTitle = 0
        EREdit
        EPGRCode = 3
        EPGRLabel
        EPGRSaleCashDesk
        EPGRTransmission
        EPGRDG
        EPGRDC
        EPGRYes
        EPGRNo
        EPGRKey
        EPGRDeskType
        SiteProfile
        NetworkPath
        FTP
        AutoDG
        AutoShift
    End Enum
	
	'Form
	Private MyForm As New GUI.GForm
	'Grid
	Private MyList As New GUI.GTDBGrid
	''' <summary>
	''' Set to the grid control in Load; UpdateContext checks formLoaded before touching it.
	''' </summary>
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Private StatusMessage As String
	
	''' <summary>
	''' Grid column indexes; they must match the DataField assignments in Load and the ColIndex
	''' values compared in TDBGrid1_HeadClick.
	''' </summary>
	Private Const CCODE As Short = 0
	Private Const CLABEL As Short = 1
	Private Const CTYPE_Renamed As Short = 2
	
	''' <summary>
	''' Shared, so the sort column and direction outlive this form and a reopened list keeps the
	''' last sort.
	''' </summary>
	Private Shared colOrder As Short = CCODE
	Private Shared descOrder As Boolean = False
	
	''' <summary>
	''' Read from the cashier's permission in Load; it gates both New and Delete.
	''' </summary>
	Private AllowUpd As Boolean
	''' <summary>
	''' Written by MakeReq as a side effect and read by cmdPrint, so the report sort follows the
	''' last query built.
	''' </summary>
	Private ReportSort As String
	Private formLoaded As Boolean = False
	''' <summary>
	''' Set just before closing to open an edit window so Closing skips the central cash desk check;
	''' cleared at the end of the first Activated.
	''' </summary>
	Private NewOrOpen As Boolean
	
	Private Sub UpdateContext()
		If formLoaded Then
			' Only the current row is checked against open edit windows; CmdDelete repeats that
			' check for every selected row.
			cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns(CCODE).Text) Is Nothing
			cmdNew.Enabled = AllowUpd
			' Open needs zero or one selected bookmark, so selecting two rows disables it even
			' though a current row exists.
			cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
			cmdPrint.Enabled = TL.VisibleRows > 0
		End If
	End Sub
	
	''' <summary>
	''' Blanks both filters and reuses the List handler so the query, count and status text are
	''' rebuilt together.
	''' </summary>
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		gcmbCode.BoundText = ""
		gcmbType.BoundText = ""
		cmdList_Click(cmdList, New System.EventArgs())
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Deletes every selected cash desk that is not open in an edit window, stopping at the first
	''' failed lookup or delete, then shows the error, refreshes the grid and reloads the combos.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyCashDesk As New GData.GCashDesk
		Dim Ok As Boolean
		Dim fullStr As New GBasic.GBString
		'Item in the grid
		Dim WithinList As Object
		
		Ok = True
		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			'loading with disable the cursor
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
			'Delete All rows selected
			For Each WithinList In MyList.SelBookmarks
				' Column 0 is the code column, read through each selected bookmark rather than the
				' current row.
				fullStr.Value = CStr(TL.Columns(0).CellText(WithinList))
				If IsOpen(fullStr.Value) Is Nothing Then
					'Reading of CashDesk and locking
					Ok = GDataGDGlobal_definst.GD.FindCashDesk(ui.Company.Code, fullStr, MyCashDesk)
					If Ok Then
						' A desk with an external reference is not deleted; its error shows code
						' and label, but Ok stays True so the loop moves on to the next row.
						If String.IsNullOrEmpty(MyCashDesk.ExternalRef.Value) Then
							Ok = MyCashDesk.Delete(True)
						Else
							GDataGDGlobal_definst.GD.Error.InitWithString(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDeleteImpossible), GBasic.GDeclaration.EErrorLevel.ELError, "", "", MyCashDesk.Code.Value & " " & MyCashDesk.Label.Value)
							GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error)
						End If
					End If
					'Leave the eventual Loop
					If Not Ok Then
						Exit For
					End If
				End If
			Next WithinList
			
			If Not Ok Then
				GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error)
			End If
			
			' Stores the current bookmark so RefreshList can return to that position after the
			' reload.
			GGlobal.ChangeCurRows(CStr(EUIDataDomain.EUIDDCashdeskList), CStr(TL.Bookmark))
			
			RefreshList()
			UpdateContext()
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		' Runs whether or not the user confirmed, resetting the combo SQL so deleted codes drop
		' out of the list.
		LoadCombos()
	End Sub
	
	Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
		' The query is rebuilt from the current combo text and sort state before the refresh.
		MyList.Req = MakeReq()
		MyList.Refresh()
		' A row count of -1 means the grid did not supply one, so a separate count query fills it
		' in for the status bar and UpdateContext.
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GStatusBar.EStatusPanelNumber.ECount, CStr(MyList.RowCount) & " " & StatusMessage)
		UpdateContext()
		TDBGrid1.Focus()
	End Sub
	
	''' <summary>
	''' NewOrOpen is set before Close so that Closing lets the list close without the central check.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim MyCashDeskForm As New mdiCashDesk
		MyCashDeskForm.Create = True
		NewOrOpen = True
		MyCashDeskForm.Show()
		Me.Close()
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim SelectedForm As System.Windows.Forms.Form
		' If an edit window already shows the current code, it is restored and focused instead of
		' opening a second one.
		SelectedForm = IsOpen(TL.Columns(CCODE).Text)
		NewOrOpen = True
		If Not SelectedForm Is Nothing Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			SelectedForm.WindowState = System.Windows.Forms.FormWindowState.Normal
			SelectedForm.Focus()
			Me.Close()
		Else
			Dim MyCashDeskForm As New mdiCashDesk
			' The edit window receives the current row's code, with Create False so it loads that
			' existing desk.
			MyCashDeskForm.CashDeskCode.Value = TL.Columns(CCODE).Text
			MyCashDeskForm.Create = False
			Me.Cursor = System.Windows.Forms.Cursors.Default
			MyCashDeskForm.Show()
			Me.Close()
		End If
	End Sub
	
	''' <summary>
	''' Builds the report's title, header formulas, sort, parameters, file and connections in that
	''' order, then sets Action last once everything is configured.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim LocalReportFile As String = Nothing
        Dim MyReport As New GUI.GReportDoc
        Me.Cursor = Cursors.WaitCursor

        Dim Titles As String = GGlobal.MMessage.FindMessage(114, ECashDeskList.ERTitle)
        ' The selection-criteria text is appended when either combo has an item selected.
        If (gcmbCode.SelectedIndex <> -1) OrElse (gcmbType.SelectedIndex <> -1) Then
            Titles &= " " & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSelectionCriteria)))
        End If

        MyReport.WindowTitle = Titles
        MyReport.ReportTitle = Titles

        ' Each formula is a quoted literal; its text passes through VBtoCR before being placed
        ' between single quotes.
        MyReport.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EREdit)) & " " & CStr(Now()) & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        MyReport.Formulas(1) = "FHRCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRCode)) & "'"
        MyReport.Formulas(2) = "FHRLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRLabel)) & "'"
        MyReport.Formulas(3) = "FRHSaleCashDesk='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRSaleCashDesk)) & "'"
            MyReport.Formulas(4) = "FRHTransmission='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRTransmission)) & "'"
        MyReport.Formulas(5) = "FRHDG='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRDG)) & "'"
        MyReport.Formulas(6) = "FRHDC='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRDC)) & "'"
        MyReport.Formulas(7) = "FYes='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRYes)) & "'"
            MyReport.Formulas(8) = "FNo='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRNo)) & "'"

            ' Slots 9 to 15 do not follow the enum order; each formula is matched by its name, and
            ' the index is only its slot.
            MyReport.Formulas(9) = "FHRFTP='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.FTP)) & "'"
            MyReport.Formulas(10) = "FHRKey='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRKey)) & "'"
            MyReport.Formulas(11) = "FHRDeskType='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.EPGRDeskType)) & "'"
            MyReport.Formulas(12) = "FNetworkPath='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.NetworkPath)) & "'"
            MyReport.Formulas(13) = "FSiteProfile='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.SiteProfile)) & "'"
            MyReport.Formulas(14) = "FHRAutoDG='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.AutoDG)) & "'"
            MyReport.Formulas(15) = "FHRAutoShift='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(114, ECashDeskList.AutoShift)) & "'"


        ' Taken from the last MakeReq; for example, a descending label sort gives
        ' "-{CashDesk.Label}".
        MyReport.SortFields(0) = ReportSort

        'Parameters
        MyReport.ParameterFields(0) = "PCompanyCode;" & ui.Company.Code.Value & ";TRUE"
        ' Only the code filter reaches the report, and a blank code becomes "*", giving
        ' "PSelection;*;TRUE"; the type combo is not passed.
        If (Trim(gcmbCode.Text) <> "") Then
            MyReport.ParameterFields(1) = "PSelection;" & gcmbCode.Text & ";TRUE"
        Else
            MyReport.ParameterFields(1) = "PSelection;" & "*" & ";TRUE"
        End If

        Dim config = GGlobal.Config
        ' The report file name comes from the CashDeskList/Report configuration entry, with an
        ' empty default, and is joined under G7Path.
        config.ReadString("CashDeskList", "Report", "", LocalReportFile)

        MyReport.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & LocalReportFile
        MyReport.WindowState = 2 '3 = vbMaximized - Pas reconnu dans .net
        MyReport.Destination = 0
        ' The connection is first applied to the "Type" subreport; clearing SubreportToChange
        ' makes the second Connect apply to the main report, so this order matters.
        MyReport.SubreportToChange = "Type"
        MyReport.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        MyReport.SubreportToChange = ""
        MyReport.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"

        ' Mail data is attached with a PDF path under GPath before the report action runs.
        ui.InitialiseMailDataForReport(MyReport, GBasicGBGlobal_definst.GB.GPath & "\CashDeskList.pdf")

        MyReport.Action = 1
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The Static flag makes the body run only on this instance's first activation, after Load has
    ''' set formLoaded.
    ''' </summary>
    Private Sub frmCashDeskList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		Static Initialized As Boolean
        If Initialized Then Exit Sub
        Initialized = True

        'Handle Error
        On Error Resume Next

        'Loading with disable the cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		RefreshList()
		UpdateContext()
		cmdOpen.Focus()
		
		'Loading with activate the cursor
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
		' From here on, closing without New or Open triggers the central cash desk check.
		NewOrOpen = False
	End Sub
	
	''' <summary>
	''' Reloads the grid with its current request, fixes the row count, updates the status text,
	''' then restores the saved row, or moves to the first row when none was saved.
	''' </summary>
	Private Sub RefreshList()
		MyList.Refresh()
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If
        GGlobal.mdiMainForm.MyStatusBar.State(GUI.GStatusBar.EStatusPanelNumber.ECount, CStr(MyList.RowCount) & " " & StatusMessage)
		If MyList.RowCount > 0 Then
			'If No ActiveRow For the grid then MoveFirst
			If GetCurRows(EUIDataDomain.EUIDDCashdeskList) = "" Then
				TL.MoveFirst()
			Else
				'Test for bookmarks too not
				On Error GoTo bad_bookmark
				' A stale saved bookmark raises an error, and the handler then falls back to the
				' previous row.
				TL.MoveRelative(0, GetCurRows(EUIDataDomain.EUIDDCashdeskList))
				' Exit Sub keeps a successful move from falling into the handler below.
				Exit Sub
bad_bookmark: 
				TL.MovePrevious()
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Saves the row count and bookmark whenever focus leaves, and clears the shared count panel so
	''' other windows don't show this list's count.
	''' </summary>
	Private Sub frmCashDeskList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		'To Save the Current Rows
		SaveCurRows(EUIDataDomain.EUIDDCashdeskList, CShort(MyList.RowCount), CStr(TL.Bookmark))
        GGlobal.mdiMainForm.MyStatusBar.State(GUI.GStatusBar.EStatusPanelNumber.ECount, "")
	End Sub
	
	Private Sub frmCashDeskList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'Center the Form
		MyForm.Frm = Me
        MyForm.CenterScreen()
		
		'Loading with disable the cursor
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		AllowUpd = ui.Cashier.Allow("SGDCashDeskUpd")
		
		'Define the Grid
		MyList.List = TDBGrid1
		TL = MyList.List
        MyList.MultipleSelect = True
        MyList.Req = MakeReq()
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.25)
        ' Code and label column widths are fixed after Init.
        TL.Splits(0).DisplayColumns(0).Width = 50
        TL.Splits(0).DisplayColumns(1).Width = 300
		
		'Link between the grid and database
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CLABEL).DataField = "Label"
		TL.Columns(CTYPE_Renamed).DataField = "Type"
		LoadIcon()
		LoadMessage()
		LoadCombos()
		
		formLoaded = True
		UpdateContext()
		
		'Loading with activate the cursor
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.CashDeskServices.ResourceAccessor.MyInstance.GetIcon("TorvoZo.Resources.CashDeskServices.Objects.ObjectPad-CashDesk")
	End Sub'LoadIcon
	
	''' <summary>
	''' Column captions, title, status suffix and filter labels come from this form's message
	''' domain, while button texts come from the shared global translations.
	''' </summary>
	Private Sub LoadMessage()
        TL.Columns(CCODE).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.EColCode)
        TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.EColLabel)
        TL.Columns(CTYPE_Renamed).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.EColType)
        Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.ETitle)
        StatusMessage = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.EStatus)

        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUQuit)

        Frame.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.ELFrame)
        lblCode.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.ELCashDesk)
        lblType.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.ElblType)

        cmdList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
	End Sub'LoadMessage
	
	''' <summary>
	''' Joins each cash desk to its type for the company, adds like-filters from non-blank combo
	''' text, and orders by colOrder and descOrder. For example, colOrder CLABEL with descOrder True
	''' ends in "ORDER BY CashDesk.Label DESC" and sets ReportSort to "-{CashDesk.Label}".
	''' </summary>
	Private Function MakeReq() As String
		'Building of the text of the Request
		Dim Req As String
        Dim filter As New GBasic.GBString

        Req = "SELECT CashDesk.Code, CashDesk.Label, CashDeskType.Label as Type"
        Req = Req & " FROM CashDesk, CashDeskType"
        Req = Req & " WHERE CompanyCode " & ui.Company.Code.VBtoSQLEgal
        Req = Req & " AND CashDesk.CashDeskType_Code = CashDeskType.Code"

        ' Text that is only spaces adds no filter.
        If (Trim(gcmbCode.Text) <> "") Then
            filter.Value = gcmbCode.Text
            Req = Req & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "CashDesk.Code", filter.TranslateLikeCriteria(True))
        End If

        If (Trim(gcmbType.Text) <> "") Then
            filter.Value = gcmbType.Text
            Req = Req & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "CashDesk.CashDeskType_Code", filter.TranslateLikeCriteria(True), False)
        End If
        Req = Req & " ORDER BY "

        ' Case Else covers the code column and any other index, so a click on any other header
        ' index sorts by code.
        Select Case colOrder
            Case CLABEL
                Req = Req & "CashDesk.Label"
                ReportSort = "{CashDesk.Label}"
            Case CTYPE_Renamed
                Req = Req & "CashDeskType.Label"
                ' The grid sorts this column by type label, but the report sorts by type code, so
                ' the two orders can differ.
                ReportSort = "{CashDesk.CashDeskType_Code}"
            Case Else
                Req = Req & "CashDesk.Code"
                ReportSort = "{CashDesk.Code}"
        End Select

        Req = Req & IIf(descOrder, " DESC", " ASC")

        If descOrder Then
            ReportSort = "-" & ReportSort
        Else
            ReportSort = "+" & ReportSort
        End If

		MakeReq = Req
	End Function

    ''' <summary>
    ''' Counts the company's rows with the same join and code or type filter as MakeReq.
    ''' Returns 0 when the query fails.
    ''' </summary>
    Private Function CountReq() As Integer
        Dim Req As String
        Dim MyRS As GBasic.GMDBResultSet = Nothing
        Dim filter As New GBasic.GBString

        ' The FROM and WHERE clauses must stay in step with MakeReq, or the status count will
        ' disagree with the grid.
        Req = "SELECT count(*) as Nbr"
        Req = Req & " FROM CashDesk, CashDeskType"
        Req = Req & " WHERE CompanyCode " & ui.Company.Code.VBtoSQLEgal
        Req = Req & " AND CashDesk.CashDeskType_Code = CashDeskType.Code"

        If (Trim(gcmbCode.Text) <> "") Then
            filter.Value = gcmbCode.Text
            Req = Req & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "CashDesk.Code", filter.TranslateLikeCriteria(True))
        End If

        If (Trim(gcmbType.Text) <> "") Then
            filter.Value = gcmbType.Text
            Req = Req & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "CashDesk.CashDeskType_Code", filter.TranslateLikeCriteria(True), False)
        End If

        If GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Req, MyRS) Then
            ' Reads the Nbr alias defined in the SELECT above.
            CountReq = CInt(MyRS.rdoColumns("Nbr").Value)
        Else
            CountReq = 0
        End If

    End Function

    ''' <summary>
    ''' Refuses to close with a warning when the company has no central cash desk, unless the form
    ''' is closing to open an edit window; otherwise it saves the current row.
    ''' </summary>
    Private Sub frmCashDeskList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel
        Dim Central As New GData.GCashDesk

        ' AndAlso means FindCentral is only queried when the close is not part of New or Open.
        If NewOrOpen = False AndAlso GDataGDGlobal_definst.GD.FindCentral(ui.Company.Code, Central) = False Then
            MsgBox(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashdeskList, ELabel.EWarnNoCentral), MsgBoxStyle.Exclamation)
            Cancel = 1
        Else
            'To Save the Current Rows
            SaveCurRows(EUIDataDomain.EUIDDCashdeskList, CShort(MyList.RowCount), CStr(TL.Bookmark))
        End If

        ' Any nonzero Cancel becomes True when assigned back, so setting it to 1 keeps the form
        ' open.
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Clears the count panel once the form is gone.
    ''' </summary>
    Private Sub frmCashDeskList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GGlobal.mdiMainForm.MyStatusBar.State(GUI.GStatusBar.EStatusPanelNumber.ECount, "")
	End Sub
	
	''' <summary>
	''' While a filter combo has focus, Enter runs List; leaving it makes Open the default button
	''' again.
	''' </summary>
	Private Sub gcmbCode_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gcmbCode.Enter
		Me.AcceptButton = cmdList
	End Sub
	
	Private Sub gcmbCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gcmbCode.Leave
		Me.AcceptButton = cmdOpen
	End Sub
	
	Private Sub gcmbType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gcmbType.Enter
		Me.AcceptButton = cmdList
	End Sub
	
	Private Sub gcmbType_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles gcmbType.Leave
		Me.AcceptButton = cmdOpen
	End Sub
	
	''' <summary>
	''' A double-click follows the same enablement rules as the Open button.
	''' </summary>
	Private Sub TDBGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
		If cmdOpen.Enabled Then
			cmdOpen.PerformClick()
		End If
	End Sub
	
    ''' <summary>
    ''' Searches the main window's MDI children for an mdiCashDesk whose code matches after trimming
    ''' both sides, so "C01 " matches "C01"; returns that form, or Nothing.
    ''' </summary>
    Private Function IsOpen(ByVal code As String) As Object
		Dim MyForms As Object
		For Each MyForms In GGlobal.mdiMainForm.MDIs
			If TypeName(MyForms) = "mdiCashDesk" Then
				If Trim(CType(MyForms, mdiCashDesk).CashDeskCode.Value) = Trim(code) Then
					Return MyForms
				End If
			End If
		Next MyForms
		Return Nothing
	End Function

    ''' <summary>
    ''' Makes Open the default button while the grid has focus.
    ''' </summary>
    Private Sub TDBGrid1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.AcceptButton = cmdOpen
    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Adds the new current row to the selection while fewer rows are selected than exist, then
        ' refreshes the button states.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark)
        End If
        UpdateContext()

    End Sub
	
	Private Sub TDBGrid1_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub
	
	''' <summary>
	''' Clicking the sorted column again flips the direction, and clicking another column sorts it
	''' ascending. For example, code ascending becomes code descending, and a later label click
	''' gives label ascending.
	''' </summary>
	Private Sub TDBGrid1_HeadClick(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		If e.ColIndex = CShort(colOrder) Then
			descOrder = Not descOrder
		Else
			descOrder = False
		End If
		colOrder = CShort(e.ColIndex)
		MyList.Req = MakeReq()
		RefreshList()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' The code combo lists only this company's desks, while the type combo lists every type; both
	''' bind the trimmed code and display "code label".
	''' </summary>
	Private Sub LoadCombos()
		Dim MyReq As String
		
		MyReq = "SELECT LTRIM(rtrim(Code)) AS CCode,Code+' '+Label AS CodeLabel "
		MyReq = MyReq & " FROM CashDesk"
		MyReq = MyReq & " WHERE CompanyCode " & ui.Company.Code.VBtoSQLEgal
		gcmbCode.DSN = GDataGDGlobal_definst.GD.DSN
		gcmbCode.SQL = MyReq
		gcmbCode.BoundColumn = "CCode"
		gcmbCode.ListField = "CodeLabel"
		
		MyReq = "SELECT lTRIM(rtrim(Code)) AS CCode, Code+' '+Label AS CodeLabel "
		MyReq = MyReq & " FROM CashDeskType"
		gcmbType.DSN = GDataGDGlobal_definst.GD.DSN
		gcmbType.SQL = MyReq
		gcmbType.BoundColumn = "CCode"
		gcmbType.ListField = "CodeLabel"
	End Sub
	
	Private Sub TDBGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
		Dim KeyCode As Short = e.KeyCode
		' KeyData's modifier bits start at 0x10000, so after the division Shift is 1, Control is 2
		' and Alt is 4.
		Dim Shift As Short = e.KeyData \ &H10000
		' Delete with no modifier acts like the Delete button, and only while that button is
		' enabled.
		If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
			
			cmdDelete.PerformClick()
		ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then 
			
			TL.MoveFirst()
			MyList.SelectAllRows()
			UpdateContext()
		End If
	End Sub
End Class
