' Lists the Support records of the current company configuration in a multi-select grid. The grid
' offers a code filter combo, sorting by column header, and buttons to open, create, delete and
' print. MakeReq combines the filter (MakeQueryLimit) and the shared sort state (MakeQueryOrderBy)
' into the grid query, and it must be assigned to MyList.Req before each refresh. CountReq
' supplies the row count whenever the grid reports -1. The focused bookmark is saved in slot 7
' through GGlobal on deactivate, close and delete, and RefreshList restores it. UpdateContext
' enables buttons from permissions, the selection and any open mdiSupport window, and printing
' mirrors the same filter and sort in report syntax.
Option Strict Off
Option Explicit On
Partial Friend Class frmSupportList
	
	''' <summary>
	''' Grid column indexes used with TL.Columns; colOrder holds the same indexes, so 0 sorts by
	''' Code, 2 by Label and any other index by CompanyCode.
	''' </summary>
	Private Const CCODE As Short = 0
	Private Const CCOMPANY As Short = 1
	Private Const CLABEL As Short = 2
	
	'------------------------------------------------------
	Private Enum ELabel
		''' <summary>
		''' Values are passed as message indexes to FindMessage in group 7, so each value, including
		''' the jump to 9, selects a specific message.
		''' </summary>
		ELCaption = 0
		ELStatus
		ELCode
		ELLabel
		ETTTList = 9
		ETTTOpen
		ETTTNew
		ETTTDelete
		ETTTPrint
		ETTTClose
		ELFrame
		ELFormat
	End Enum
	
	''' <summary>
	''' Message indexes in group 116, used by cmdPrint_Click for the report title and column
	''' headings.
	''' </summary>
	Private Enum ESupport
		ERTitle = 0
		EREdit
		EPGRCode = 3
		EPGRLabel
		EPGRDuplicate
		EPGRCaution
		EPGRYes
		EPGRNo
        SupportType
	End Enum
	
	'------------------------------------------------------
	Private StatusMessage As String
	
	''' <summary>
	''' Bound to this form at the start of Load.
	''' </summary>
	Private MyForm As New GUI.GForm
	
	'------------------------------------------------------
	Private MyList As New GUI.GTDBGrid
	''' <summary>
	''' Alias of TDBGrid1 set in Load; every column, bookmark and move call goes through it.
	''' </summary>
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Set at the end of Load; UpdateContext does nothing until then, because it reads TL and
	''' AllowUpd.
	''' </summary>
	Private formLoaded As Boolean = False
	''' <summary>
	''' Result of the cashier permission check "SGDSupportUpd"; gates the New and Delete buttons.
	''' </summary>
	Private AllowUpd As Boolean
	
	
	''' <summary>
	''' Shared, so the sort column and direction survive closing and reopening the list while the
	''' process runs.
	''' </summary>
	Private Shared colOrder As Short = 0
	Private Shared descOrder As Boolean = False
	
	''' <summary>
	''' Emptying the filter and rerunning the list rebuilds the query without the code limitation.
	''' </summary>
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		GComboFormat.Text = ""
		CommandList_Click(CommandList, New System.EventArgs())
	End Sub
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	''' <summary>
	''' After confirmation, deletes each selected row's support. Rows open in an mdiSupport window
	''' are skipped, and the loop stops at the first failed lookup or delete. It then refreshes the
	''' grid, count and combo so removed codes disappear.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim MySelBookmark As Object
        Dim Sup As New GData.GSupport
        Dim Res As Boolean
        Dim BCode As New GBasic.GBString
        Dim BCCode As New GBasic.GBString
        Dim Mymsg As New GUI.GMessageBox
        Dim MyError As New GUI.GErrorMessage

        ' Starting True means that if every selected row is skipped because it is open, no error
        ' is displayed.
        Res = True
        Select Case GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete)
            Case MsgBoxResult.Yes
                Me.Cursor = Cursors.WaitCursor
                For Each MySelBookmark In MyList.SelBookmarks
                    BCode.Value = TL.Columns(CCODE).CellText(MySelBookmark)
                    BCCode.Value = TL.Columns(CCOMPANY).CellText(MySelBookmark)
                    If IsOpen(BCCode.Value, BCode.Value) Is Nothing Then
                        Res = UpgradeSupport.GDataGDGlobal_definst.GD.FindSupport(BCCode, BCode, Sup)
                        If Res Then
                            Res = Sup.Delete(True)
                        End If
                        If Not Res Then
                            ' Rows deleted before the failure stay deleted; only GD.Error for the
                            ' failing one is shown.
                            Exit For
                        End If
                    End If
                Next MySelBookmark

                If Not Res Then
                    GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
                End If

                ' Saves the current bookmark before RefreshList so it can reposition near it.
                GGlobal.ChangeCurRows(7, TL.Bookmark)
                RefreshList()
                UpdateContext()
                ' Rebuilds the query from MakeReq and refreshes again, updating the status bar
                ' count.
                CommandList_Click(eventSender, eventArgs)
                Me.Cursor = Cursors.Default
        End Select
        ' Runs whether or not the deletion was confirmed.
        LoadCombo()
	End Sub
	''' <summary>
	''' Opens an empty mdiSupport in create mode and closes the list.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim Mydlg As New mdiSupport
		
		Mydlg.Create = True
		Mydlg.Show()
		Me.Close()
	End Sub
	''' <summary>
	''' Opens the focused row. If an mdiSupport for the same company and code is already open, that
	''' window is restored and focused instead of creating a second one. The list closes in both
	''' cases.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Me.Cursor = Cursors.Default

        Dim Mydlg As System.Windows.Forms.Form
        Mydlg = CType(IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text), System.Windows.Forms.Form)
        If Not (Mydlg Is Nothing) Then
            Me.Cursor = Cursors.Default
            Mydlg.WindowState = FormWindowState.Normal
            Mydlg.Focus()
            Me.Close()
            Exit Sub
        End If
		
		Mydlg = New mdiSupport
		CType(Mydlg, mdiSupport).SupportCode.Value = TL.Columns(CCODE).Text
		CType(Mydlg, mdiSupport).SupportCompanyCode.Value = TL.Columns(CCOMPANY).Text
		CType(Mydlg, mdiSupport).Create = False
        Me.Cursor = Cursors.Default
        Mydlg.Show()
		Me.Close()
	End Sub
	
	''' <summary>
	''' Scans the MDI children for an mdiSupport whose code and company code match after trimming
	''' both sides, for example "A1 " matches "A1"; returns that form or Nothing.
	''' </summary>
	Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object
        Dim Mys As System.Windows.Forms.Form
		
		For	Each Mys In GGlobal.mdiMainForm.MDIs
            If TypeName(Mys) = "mdiSupport" Then
                If (Trim(CType(Mys, mdiSupport).SupportCode.Value) = Trim(Code)) And (Trim(CType(Mys, mdiSupport).SupportCompanyCode.Value) = Trim(CompanyCode)) Then
                    IsOpen = Mys
                    Exit Function
                End If
            End If
		Next Mys
        IsOpen = Nothing
	End Function
	
	''' <summary>
	''' Builds a report whose title, column headings and yes/no texts are translated messages passed
	''' as formulas. Its selection formula follows the grid's WHERE clause, and its sort fields
	''' follow colOrder and descOrder.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Dim ReportFileName As String = Nothing
		Dim CReportDoc As New GUI.GReportDoc
		Dim ListTitle As String
		Dim MySelection As String
		Dim Index As Short
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
        ListTitle = GGlobal.MMessage.FindMessage(116, ESupport.ERTitle)
		' The title suffix depends on a selected combo item, while MakeReportLimit filters on the
		' combo text itself.
		If GComboFormat.SelectedIndex <> -1 Then
			ListTitle = ListTitle & " " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSelectionCriteria)))
		End If
		CReportDoc.WindowTitle = ListTitle
		CReportDoc.ReportTitle = ListTitle
        ' Each formula value is VBtoCR-converted and wrapped in single quotes.
        CReportDoc.Formulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.EREdit)) & " " & Now & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        CReportDoc.Formulas(1) = "FHRCode='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.EPGRCode)) & "'"
        CReportDoc.Formulas(2) = "FHRLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.EPGRLabel)) & "'"
        CReportDoc.Formulas(3) = "FPFCopyRight='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GGPLApplication_definst.GetCopyright) & "'"
        CReportDoc.Formulas(4) = "FHRDuplicate='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.EPGRDuplicate)) & "'"
        CReportDoc.Formulas(5) = "FHRCaution='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.EPGRCaution)) & "'"
		CReportDoc.Formulas(6) = "Yes='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.EPGRYes)) & "'"
		CReportDoc.Formulas(7) = "No='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.EPGRNo)) & "'"
        CReportDoc.Formulas(8) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")'"
        CReportDoc.Formulas(9) = "FRHSupportType='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(116, ESupport.SupportType)) & "'"
        ' Passes the same IsOtherConfigSuppliers flag that hides the company column in Load.
        CReportDoc.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString() & ";TRUE"

		' Same company condition as MakeReq, followed by the code filter in report syntax.
		CReportDoc.SelectionFormula = "{Support.CompanyCode} " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True) & MakeReportLimit()
		
		Index = 0
		' Sort fields are filled from index 0 in the order MakeQueryOrderByForReport returns them.
		For	Each MySelection In MakeQueryOrderByForReport
			CReportDoc.SortFields(Index) = MySelection
			Index = Index + 1
		Next MySelection
		
        ' The report file name comes from section "SupportList", key "Report", and is placed under
        ' G7Path.
        GGlobal.Config.ReadString("SupportList", "Report", "", ReportFileName, False)
        CReportDoc.ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & ReportFileName
		CReportDoc.WindowState = System.Windows.Forms.FormWindowState.Maximized
		CReportDoc.Destination = GUI.GReportViewer.DestinationEnum.Screen
		' Connects with the data DSN and the current user's credentials.
		CReportDoc.Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
		' Set last, once every property above is filled.
		CReportDoc.Action = 1
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Rebuilds the query so the current filter and sort apply, then refreshes. When the grid
	''' reports -1 rows, CountReq provides the figure shown in the status bar.
	''' </summary>
	Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click
        MyList.Req = MakeReq()
        MyList.Refresh()
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If
		
		GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
		UpdateContext()
	End Sub
	
	''' <summary>
	''' The static flag limits the initial data load to the first activation. On Error Resume Next
	''' ignores failures in refresh or focus.
	''' </summary>
	Private Sub frmSupportList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		Static FirstTime As Boolean = True
		
		If FirstTime Then
			FirstTime = False
		Else
			Exit Sub
		End If
		
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        RefreshList()
        UpdateContext()
		cmdOpen.Focus()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Does not rebuild the query; callers set MyList.Req first. With no saved bookmark in slot 7,
	''' it moves to the first row. Otherwise it moves to the saved bookmark, and if that move raises
	''' an error it falls to SetFirst and moves one row back.
	''' </summary>
	Private Sub RefreshList()
		
		MyList.Refresh()
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq
		End If
		
		GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
		
		If MyList.RowCount > 0 Then
			If GGlobal.GetCurRows(7) = "" Then
				TL.MoveFirst()
			Else
				On Error GoTo SetFirst
				TL.MoveRelative(0, GGlobal.GetCurRows(7))
				' Keeps the successful path out of the SetFirst handler.
				Exit Sub
SetFirst: 
				TL.MovePrevious()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Stores the row count and bookmark in slot 7 for RefreshList to restore.
	''' </summary>
	Private Sub frmSupportList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		Call GGlobal.SaveCurRows(7, CShort(MyList.RowCount), TL.Bookmark)
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub
	
	''' <summary>
	''' The grid must be attached before Req and Init, and columns are bound after Init. formLoaded
	''' is set just before UpdateContext so buttons are evaluated only once everything is ready.
	''' Data is first fetched on the first Activated.
	''' </summary>
	Private Sub frmSupportList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDSupportUpd")

        MyList.List = TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = True
        MyList.Req = MakeReq()
        MyList.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN, 3, 0.3)
		
		TL.RecordSelectors = True
		TL.AllowRowSelect = True
		
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns.Item(CCOMPANY).DataField = "CompanyCode"
        TL.Columns.Item(CLABEL).DataField = "Label"

        ' The company column is shown only when other configuration suppliers are included.
        If GGlobal.UI.Company.IsOtherConfigSuppliers() = False Then
            TL.Splits.Item(0).DisplayColumns(CCOMPANY).Visible = False
        End If

		LoadIcon()
        LoadMessage()
		LoadCombo()
		
		formLoaded = True
		
		UpdateContext()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub LoadIcon()
        ' Loads the form icon from the shared resource accessor.
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-Medium")
    End Sub
	
	Private Sub LoadMessage()
		' Translates the caption, column headers, buttons and labels from message group 7 and
		' global messages.
		Me.Text = GGlobal.MMessage.FindMessage(7, ELabel.ELCaption)
		
		TL.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
		TL.Columns.Item(CCOMPANY).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        TL.Columns.Item(CLABEL).Caption = GGlobal.MMessage.FindMessage(7, ELabel.ELLabel)

        cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
		cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
		
        ' Appended after the row count in the status bar.
        StatusMessage = GGlobal.MMessage.FindMessage(7, ELabel.ELStatus)
        Frame.Text = GGlobal.MMessage.FindMessage(7, ELabel.ELFrame)
		LabelFormat.Text = GGlobal.MMessage.FindMessage(7, ELabel.ELFormat)
		CommandList.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
		cmdClear.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
	End Sub
	
    ''' <summary>
    ''' With no filter and the default sort, this yields "SELECT Code, CompanyCode, Label FROM
    ''' Support WHERE CompanyCode &lt;company condition&gt; ORDER BY Support.Code ASC, Support.Code
    ''' ASC".
    ''' </summary>
    Private Function MakeReq() As String
        Dim FiltersWhere As New GBasic.GBString

        MakeReq = "SELECT Code, CompanyCode, Label" & _
                  " FROM Support" & _
                  " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True) & MakeQueryLimit() & " ORDER BY " & MakeQueryOrderBy()

    End Function


    ''' <summary>
    ''' Example: colOrder 2 with descOrder True gives "Support.Label DESC, Support.Code ASC". The
    ''' trailing Code key orders rows that share the same sort value.
    ''' </summary>
    Private Function MakeQueryOrderBy() As String
        '----------------------------------------------------------------
        'Entrée:
        '	Aucune
        'Sortie:
        '	La chaine SQL Order By
        '----------------------------------------------------------------
        Dim MyColumnOrder As String


        ' Index 1 (company) and any unlisted index fall to CompanyCode.
        Select Case colOrder
            Case CCODE
                MyColumnOrder = "Code"
            Case CLABEL
                MyColumnOrder = "Label"
            Case Else
                MyColumnOrder = "CompanyCode"
        End Select

        MyColumnOrder &= IIf(descOrder, " DESC", " ASC")
        MyColumnOrder &= ", Support.Code ASC"

        MakeQueryOrderBy = "Support." & MyColumnOrder

    End Function

	''' <summary>
	''' Report counterpart of MakeQueryOrderBy: one sort field with "+" for ascending or "-" for
	''' descending, with no secondary Code key.
	''' </summary>
	Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
		'----------------------------------------------------------------
		'Entrée:
		'	Aucune
		'Sortie:
		'	La chaine SQL for Rpt
		'----------------------------------------------------------------
		
        MakeQueryOrderByForReport = New GBasic.GGenericCollection(Of String)

        Select Case colOrder
            Case CCODE
                MakeQueryOrderByForReport.Add("{Support.Code}" & IIf(descOrder, "-", "+"))
            Case CLABEL
                MakeQueryOrderByForReport.Add("{Support.Label}" & IIf(descOrder, "-", "+"))
            Case Else
                MakeQueryOrderByForReport.Add("{Support.CompanyCode}" & IIf(descOrder, "-", "+"))
        End Select

    End Function
	
	
	''' <summary>
	''' Returns Nothing for a blank combo, which concatenates as nothing. Otherwise it returns " AND
	''' " plus a limitation on Support.Code built from the combo text.
	''' </summary>
	Private Function MakeQueryLimit() As String
		Dim SQLFormatExp As String = Nothing
        Dim NewFormatExp As New GBasic.GBString
		
		If Trim(GComboFormat.Text) <> "" Then
			NewFormatExp.Value = GComboFormat.Text
            SQLFormatExp = " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Support.Code", NewFormatExp.TranslateLikeCriteria(True))
		End If
		
		MakeQueryLimit = SQLFormatExp
	End Function
	
	''' <summary>
	''' Report-syntax counterpart of MakeQueryLimit on {Support.Code}.
	''' </summary>
	Private Function MakeReportLimit() As String
        Dim NewFormatExp As New GBasic.GBString
		MakeReportLimit = Nothing
		
		If Trim(GComboFormat.Text) <> "" Then
			NewFormatExp.Value = GComboFormat.Text
            MakeReportLimit = " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{Support.Code}", NewFormatExp.TranslateLikeCRCriteria(True))
		End If
	End Function
	
	''' <summary>
	''' Counts with the same WHERE as MakeReq but without ORDER BY; returns 0 if the query fails.
	''' </summary>
	Private Function CountReq() As Integer
		Dim Req As String
		Dim rs As GBasic.GMDBResultSet = Nothing

        Req = "SELECT count(*) as Nbr "
        Req &= " FROM Support "
        Req &= " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Req &= MakeQueryLimit()
        CountReq = 0
		If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(Req, rs) Then
			CountReq = CInt(rs.rdoColumns("Nbr").Value)
			rs.Close()
		End If
		
	End Function
	
	Private Sub frmSupportList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		'----------------------------------------------------------------
		'Explications : Il faut utiliser Closing et pas Unload car sinon
		'               la variable Cancel n'est pas accessible. Or cette
		'               variable est utile pour le test d'existence d'une
		'               page Detail. Sans cette dernière le message de fer-
		'               meture de l'onglet "liste" ne s'affiche pas. (Date:
		'               20.09.00)
		'----------------------------------------------------------------
		Dim Cancel As Short = eventArgs.Cancel
		
		' Stores the position on close as well, since Deactivate need not run first.
		Call GGlobal.SaveCurRows(7, CShort(MyList.RowCount), TL.Bookmark)
		eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub frmSupportList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub
	
	''' <summary>
	''' While the filter has focus, Enter runs the list; on leaving it, Enter opens the focused row.
	''' </summary>
	Private Sub GComboFormat_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboFormat.Enter
		Me.AcceptButton = CommandList
	End Sub
	
	Private Sub GComboFormat_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboFormat.Leave
		Me.AcceptButton = cmdOpen
	End Sub
    ''' <summary>
    ''' Open is enabled only with rows and fewer than two selected bookmarks.
    ''' </summary>
    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        If cmdOpen.Enabled Then
            cmdOpen.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Delete needs permission, visible rows, the focused row not open in an mdiSupport window, and
    ''' OwnSupport true for the selection. CmdDelete itself skips other open rows.
    ''' </summary>
    Private Sub UpdateContext()
        If formLoaded Then
            cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing And OwnSupport()
            cmdNew.Enabled = AllowUpd
            cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
            cmdPrint.Enabled = TL.VisibleRows > 0
        End If
    End Sub
    ''' <summary>
    ''' Admins pass at once. Otherwise each selected row is reread, and the result is False if the
    ''' lookup fails, its company differs from the current one, or its ExternalRef is not empty. An
    ''' empty selection yields True.
    ''' </summary>
    Private Function OwnSupport() As Boolean
        Dim MySelBookmark As Object

        If GGlobal.UI.Cashier.IsAdmin Then
            OwnSupport = True
        Else
            Dim sup As New GData.GSupport
            Dim Bcode As New GBasic.GBString
            Dim BCCode As New GBasic.GBString
            For Each MySelBookmark In MyList.SelBookmarks
                Bcode.Value = TL.Columns(CCODE).CellText(MySelBookmark)
                BCCode.Value = TL.Columns(CCOMPANY).CellText(MySelBookmark)
                If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindSupport(BCCode, Bcode, sup) Then
                    OwnSupport = False
                    Exit Function
                End If
                If GGlobal.UI.Company.Code.Value <> sup.CompanyCode.Value Then
                    OwnSupport = False
                    Exit Function
                End If
                If Not String.IsNullOrEmpty(sup.ExternalRef.Value) Then
                    OwnSupport = False
                    Exit Function
                End If
            Next MySelBookmark
            OwnSupport = True
        End If
    End Function
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Adds the focused row's bookmark to the selection while fewer bookmarks are selected than
        ' the grid has rows.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark)
        End If
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

	''' <summary>
	''' Clicking the current sort column toggles direction, and another column resets to ascending.
	''' Because colOrder starts at 0 and descOrder at False, the first click on Code gives DESC.
	''' </summary>
	Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick

        Me.Cursor = Cursors.WaitCursor
		
        If e.ColIndex = colOrder Then
            descOrder = Not (descOrder)
        Else
            descOrder = False
        End If
		
		colOrder = e.ColIndex
		' Must precede RefreshList, which refreshes with whatever Req holds.
		MyList.Req = MakeReq
		
        RefreshList()
		
        Me.Cursor = Cursors.Default
	End Sub
	
	''' <summary>
	''' Feeds the combo with every support under the company condition, unfiltered and ordered by
	''' code then company. The IsOtherConfigSuppliers flag is passed along to MakeItemList.
	''' </summary>
	Private Sub LoadCombo()
        Dim Req As String

        Req = "SELECT Code, CompanyCode, Label "
        Req &= "FROM Support"
        Req &= " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Req &= " ORDER BY Code, CompanyCode"

        GComboFormat.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, Req, "Code", "CompanyCode", "Label"))
    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
		
        Dim KeyCode As Short = e.KeyCode
        ' Integer division by &H10000 keeps the modifier bits of KeyData: Shift gives 1, Control
        ' 2, Alt 4. So 2 means Control alone.
        Dim Shift As Short = e.KeyData \ &H10000

        ' Delete with no modifier triggers the Delete button, and Ctrl+A selects every row and
        ' re-evaluates the buttons.
        If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
            cmdDelete.PerformClick()
        ElseIf Shift = 2 And _
            KeyCode = System.Windows.Forms.Keys.A And _
            TL.VisibleRows > 0 Then
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If
    End Sub
	
End Class
