' Lists the standard contracts of the current company in a grid and launches the contract editor
' window (mdiStandardContract) to create, copy or open one, and also deletes contracts and prints
' a report. Load binds the grid and builds the SQL from MakeReq, whose WHERE and ORDER BY parts
' come from MakeQueryLimit and MakeQueryOrderBy. CountReq and the report functions reuse the same
' filter and sort, so the grid, the row count and the printout stay consistent. The shared
' colOrder and descOrder fields keep the chosen sort across instances of the form. The grid
' position is saved and restored through GGlobal under the key 100, and UpdateContext re-derives
' which buttons are enabled after every selection or data change.
Option Strict Off
Option Explicit On
Friend Class frmStandardContractList
	Inherits System.Windows.Forms.Form
	
	Private Enum ELabel
		EColCode = 0
		EColLabel = 1
		ETitle = 2
		EStatus = 3
		EColCodeCC = 10
		ELFrame = 11
		ELCustomer = 12
	End Enum
	
	Private Enum EStandardContractList
		ERTitle = 0
		EREdit = 1
		EPGRCode = 3
		EPGRLabel = 4
		EPGRContractCustomer = 5
		EPGRPriceGroup = 6
	End Enum
	
	''' <summary>
	''' MyList wraps the designer grid TDBGrid1; TL is set to that same grid in Load, so every use
	''' of TL before Load has run would fail.
	''' </summary>
	Private MyForm As GUI.GForm = New GUI.GForm
	Private MyList As GUI.GTDBGrid = New GUI.GTDBGrid
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Set only at the end of Load, so UpdateContext does nothing while TL and the grid are still
    ''' unbound.
    ''' </summary>
    Private formLoaded As Boolean = False

	
	Private StatusMessage As String
    ''' <summary>
    ''' Grid column indexes, bound in Load to the Code, CompanyCode and Label fields of MakeReq's
    ''' SELECT; MakeQueryOrderBy and HeadClick compare colOrder against these values.
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CCOMPANY As Short = 1
    Private Const CLABEL As Short = 2
	Private AllowUpd As Boolean
	
    ''' <summary>
    ''' Shared, so a sort picked by clicking a header is still in force the next time the list form
    ''' is opened.
    ''' </summary>
    Private Shared colOrder As Short = 0
    Private Shared descOrder As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

	Private Sub UpdateContext()
        If formLoaded Then
            ' VB And does not short-circuit, so OwnStandardContract and its per-row database
            ' lookups run on every call, even when the user lacks update rights; only the current
            ' row is checked with IsOpen.
            cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And Me.IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing And OwnStandardContract()
            cmdNew.Enabled = AllowUpd
            ' Copy needs exactly one source row, so it is disabled as soon as two or more rows are
            ' selected.
            cmdNewCopy.Enabled = AllowUpd And MyList.RowCount > 0 And MyList.SelBookmarks.Count < 2
            cmdOpen.Enabled = TL.VisibleRows And (MyList.SelBookmarks.Count < 2)
            cmdPrint.Enabled = TL.VisibleRows > 0
        End If
	End Sub
	
''' <summary>
''' Returns True for an admin cashier without any lookup; otherwise every selected row must resolve
''' to a contract whose company code equals the current company. The loop stops at the first row
''' that fails. An empty selection leaves the result True.
''' </summary>
Private Function OwnStandardContract() As Boolean
    If UI.Cashier.IsAdmin Then
        OwnStandardContract = True
    Else
        Dim Okandall As Boolean = True
        Dim ContractObject As GData.GContract = New GData.GContract
        Dim Code As GBasic.GBString = New GBasic.GBString
        Dim CustomerCode As GBasic.GBString = New GBasic.GBString

        For Each Index As Object In MyList.SelBookmarks
            ' Champ cache repris de la grille
            Code.Value = TL.Columns(CCODE).CellText(Index)
            CustomerCode.Value = TL.Columns(CCOMPANY).CellText(Index)

            ' Lit l'objet CONTRACT
            Okandall = GDataGDGlobal_definst.GD.FindContract(CustomerCode, Code, ContractObject)
            If Not Okandall Then Exit For

            ' Securité pour être sure que tous les contracts sont de cette compagnie
            If Okandall And UI.Company.Code.Value <> ContractObject.CompanyCode.Value Then
                Okandall = False
                Exit For
            End If
        Next Index
        OwnStandardContract = Okandall
    End If
End Function
	
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		
		GComboCustomer.Text = ""
		' Re-runs the list with the cleared filter, so the grid shows every contract of the
		' company again.
		Call CommandList_Click(CommandList, New System.EventArgs())
		
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim Obj As GData.GContract = Nothing
		Dim O As Object
		Dim Ok As Boolean
		Dim Code As GBasic.GBString = New GBasic.GBString
		Dim CompanyCode As GBasic.GBString = New GBasic.GBString
		Dim Err As GUI.GErrorMessage = New GUI.GErrorMessage
		Dim Msg As GUI.GMessageBox = New GUI.GMessageBox
		
		
		Ok = True
        
        ' Only a Yes answer deletes; LoadCombo at the end still runs whether or not the deletion
        ' was confirmed.
        If Msg.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Execute la purge de toutes les lignes selectionnées
            For Each O In MyList.SelBookmarks
                ' Champ cache repris de la grille
                Code.Value = TL.Columns(CCODE).CellText(O)
                CompanyCode.Value = TL.Columns(CCOMPANY).CellText(O)

                ' Rows whose contract is open in an editor window are skipped silently rather than
                ' deleted.
                If Me.IsOpen(CompanyCode.Value, Code.Value) Is Nothing Then
                    ' Lit l'objet CONTRACT
                    Ok = GDataGDGlobal_definst.GD.FindContract(CompanyCode, Code, Obj)
                    If Ok Then Ok = Obj.Delete(True)
                    ' Stops at the first lookup or delete that fails, so later selected rows stay
                    ' untouched and only that error is displayed.
                    If Not Ok Then Exit For
                End If
            Next O
            If Not Ok Then Call GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error)

            ' Charge au niveau de la liste
            GGlobal.ChangeCurRows(CStr(100), CStr(TL.Bookmark))
            ' On recharge la trueDBGrid
            Call RefreshList()
            Call UpdateContext()
            Call CommandList_Click(eventSender, eventArgs)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        Call LoadCombo()
	End Sub
	
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim Obj As New GData.GContract
		Dim ID As New GBasic.GBString
		Dim newList As mdiStandardContract
		
		' A new contract is stamped with the current company's code before the editor opens; Init
		' receives False here and True in the copy handler.
		Obj.CompanyCode.Value = UI.Company.Code.Value
		
		newList = New mdiStandardContract
		Call newList.Init(Obj, False)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Call newList.Show()
		Call Me.Close()
		
	End Sub
	
	Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
        Dim Obj As GData.GContract = Nothing
		Dim ID As New GBasic.GBString
		Dim newList As mdiStandardContract
		
		' Uses the current row only, which matches UpdateContext allowing copy with at most one
		' selected row.
		If GDataGDGlobal_definst.GD.FindContract(New GBasic.GBString(TL.Columns(CCOMPANY).Text), New GBasic.GBString(TL.Columns(CCODE).Text), Obj) Then
			newList = New mdiStandardContract
			Call newList.Init(Obj, True)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Call newList.Show()
			Call Me.Close()
		End If
		
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim obj As System.Windows.Forms.Form
        Dim ContractObject As GData.GContract = Nothing
		Dim newList As mdiStandardContract
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		obj = Me.IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text)
		' If an editor already shows this contract, it is restored and focused instead of opening
		' a second editor, and this list closes either way.
		If Not obj Is Nothing Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			obj.WindowState = System.Windows.Forms.FormWindowState.Normal
			obj.Focus()
			Me.Close()
			Exit Sub
		End If
		If GDataGDGlobal_definst.GD.FindContract(New GBasic.GBString(TL.Columns(CCOMPANY).Text), New GBasic.GBString(TL.Columns(CCODE).Text), ContractObject) Then
			newList = New mdiStandardContract
			Call newList.Init(ContractObject, False)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Call newList.Show()
			Call Me.Close()
		End If
	End Sub
	
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Dim ReportName As String = Nothing
		Dim Rpt As GUI.GReportDoc = New GUI.GReportDoc
		Dim SortI As Short
        Dim DSNCRConnectionString As String
        Dim iReportOrder As String
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		Rpt.SubreportToChange = ""
		
		' Titre de l'archive
        Dim Title As String = GGlobal.MMessage.FindMessage(144, 0)
		' The title gains a filtered suffix only when a combo entry is selected, while
		' MakeReportLimit filters on any non-blank combo text.
		If GComboCustomer.SelectedIndex <> -1 Then Title = Title & " " & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUFiltered)))
		Rpt.WindowTitle = Title
		Rpt.ReportTitle = Title
		Rpt.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(144, 1)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
		Rpt.Formulas(1) = "FHRCode='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(144, 3)) & "'"
		Rpt.Formulas(2) = "FHRLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(144, 4)) & "'"
        Rpt.Formulas(3) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
		
		Rpt.Formulas(4) = "FHRContractCustomer='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(144, 5)) & "'"
		Rpt.Formulas(5) = "FHRPriceGroup='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(144, 6)) & "'"
		Rpt.Formulas(6) = "FHRCompany='" & UI.Company.Name.VBtoCR & " (" & UI.Company.Code.VBtoCR & ")'"
        Rpt.ParameterFields(0) = "PIsOtherConfigSuppliers;" & UI.Company.IsOtherConfigSuppliers.ToString & ";TRUE"

		' Same company restriction and code filter as MakeReq, written in report formula syntax by
		' MakeReportLimit.
		Rpt.SelectionFormula = "{Contract.CompanyCode} " & UI.Company.ConfigCodeToSQLEgal(True) & MakeReportLimit()
		
		' Formule de tri
		SortI = 0
		' Sort fields are filled from index 0 in the order MakeQueryOrderByForReport returns them,
		' so the primary sort comes first.
		For Each iReportOrder In MakeQueryOrderByForReport()
			Rpt.SortFields(SortI) = iReportOrder
			SortI = SortI + 1
		Next iReportOrder
		
		' Fichier .RPT
		Call GGlobal.Config.ReadString("StandardContractList", "Report", "", ReportName, False)
        Rpt.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & ReportName
        ' The connection string is built from the data layer's DSN plus the logged-in user name
        ' and password.
        DSNCRConnectionString = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
		' Each Connect assignment follows a SubreportToChange, so the main report and the
		' customer_code and pricegroup_code subreports all receive the same connection string.
		Rpt.Connect = DSNCRConnectionString
		Rpt.SubreportToChange = "customer_code"
		Rpt.Connect = DSNCRConnectionString
		Rpt.SubreportToChange = "pricegroup_code"
		Rpt.Connect = DSNCRConnectionString
		Rpt.SubreportToChange = ""
		Rpt.WindowState = System.Windows.Forms.FormWindowState.Maximized
		Rpt.Destination = GUI.GReportViewer.DestinationEnum.gDestWindow
		Rpt.Action = 1
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click
		
        MyList.Req = MakeReq()

		' Remplit la grille
		Call MyList.Refresh()
        
		' Calcule le nombre d'enregistrement par une requete qui ramene le NbRecord
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If
		Call GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
		Call UpdateContext()
		
	End Sub
	
	Private Sub frmStandardContractList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Static makes this flag live as long as the form instance, so the initial refresh and
		' focus run on the first activation only, not each time the window is re-entered.
		Static FirstActivation As Boolean = True
		
		If Not FirstActivation Then Exit Sub
		FirstActivation = False

		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Call RefreshList()
		
		' Initialise les accessibilités
		Call UpdateContext()
        cmdOpen.Focus()
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	 	
	Private Sub RefreshList()
		
		Call MyList.Refresh()
		
		' Calcule le nombre d'enregistrement par une requete
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If
		
		GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
		
		' With no saved position under key 100, the cursor goes to the first row; otherwise it
		' moves to the saved bookmark.
		If MyList.RowCount > 0 Then
			If GGlobal.GetCurRows(CStr(100)) = "" Then
				Call TL.MoveFirst()
			Else
                ' The handler is armed only in this branch; if the saved bookmark no longer fits
                ' the data, the move fails and the cursor steps back one row instead.
                On Error GoTo ErrorHandler
				Call TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(100))))
                Exit Sub
ErrorHandler:
				Call TL.MovePrevious()
			End If
		End If
		
	End Sub
	
	Private Sub frmStandardContractList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		
		' Saves the row count and current bookmark under key 100, so RefreshList can restore the
		' position when the list is rebuilt.
		Call GGlobal.SaveCurRows(CStr(100), CShort(MyList.RowCount), CStr(TL.Bookmark))
		Call GGlobal.mdiMainForm.MyStatusBar.State(1, "")
		
	End Sub
	
	Private Sub frmStandardContractList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		MyForm.Frm = Me
		Call MyForm.CenterScreen()
		
		Me.AllowUpd = UI.Cashier.Allow("SGDStandardContractUpd")
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		MyList.List = TDBGrid1
		MyList.MultipleSelect = True
        TL = MyList.List

        MyList.Req = MakeReq()
        ' Init gets the DSN after Req is set, so the first query already carries the company
        ' filter and the current sort.
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.3)

        TL.RecordSelectors = True
        TL.AllowRowSelect = True

		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CCOMPANY).DataField = "CompanyCode"
		TL.Columns(CLABEL).DataField = "Label"

		' The company code column is shown only for companies flagged IsOtherConfigSuppliers; for
		' others every row holds the same company.
		If Not UI.Company.IsOtherConfigSuppliers Then TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False

		Call LoadMessage()
        Call LoadCombo()
		
        formLoaded = True
        Call UpdateContext()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	Private Sub LoadMessage()
		
        TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        TL.Columns(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
		TL.Columns(CLABEL).Caption = MMessage.FindMessage(100, 1)
		
		Text = MMessage.FindMessage(100, 2)
		StatusMessage = MMessage.FindMessage(100, 3)
		
		cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
		cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
		cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
		cmdNewCopy.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)
		Frame.Text = MMessage.FindMessage(100, 11)
		CommandList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
        LabelCustomer.Text = MMessage.FindMessage(100, 12)

	End Sub
	
	Private Function MakeReq() As String
        Dim ValueField As GBasic.GBString = New GBasic.GBString

        ' Example with no filter text, colOrder 2 and descOrder True: the query ends with the
        ' company condition followed by ORDER BY Contract.Label DESC, Contract.Code ASC.
        MakeReq = "SELECT Code, CompanyCode, Label" & _
        " FROM Contract" & _
        " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True) & _
        MakeQueryLimit() & _
        " ORDER BY " & MakeQueryOrderBy()
		
	End Function
	
	Private Function MakeQueryOrderBy() As String
		Dim tmp As String = String.Empty
		
		' Any index other than Code or Label, including the company column 1, sorts on
		' CompanyCode. Contract.Code ASC is always appended as a tie-breaker, so colOrder 0
		' ascending gives Contract.Code ASC, Contract.Code ASC.
		Select Case colOrder
			Case CCODE
				tmp = tmp & "Code"
			Case CLABEL
				tmp = tmp & "Label"
			Case Else
				tmp = tmp & "CompanyCode"
		End Select
		tmp = tmp & IIf(descOrder, " DESC", " ASC")
        tmp = tmp & ", Contract.Code ASC"
		MakeQueryOrderBy = "Contract." & tmp
		
	End Function
	
	' Creation de la formule pour le report sur la clause ORDER BY
	Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
		MakeQueryOrderByForReport = New GBasic.GGenericCollection(Of String)
		Select Case colOrder
			Case CCODE
				MakeQueryOrderByForReport.Add("{Contract.Code}" & IIf(descOrder, "-", "+"))
			Case CLABEL
				MakeQueryOrderByForReport.Add("{Contract.Label}" & IIf(descOrder, "-", "+"))
			Case Else
				MakeQueryOrderByForReport.Add("{Contract.CompanyCode}" & IIf(descOrder, "-", "+"))
		End Select
        ' Report version of the same rule, except Code is not repeated when it is already the
        ' primary sort; colOrder 1 descending yields {Contract.CompanyCode}- then
        ' {Contract.Code}+.
        If colOrder <> CCODE Then MakeQueryOrderByForReport.Add("{Contract.Code}" & "+")
	End Function
	
	Private Function MakeQueryLimit() As String
		
		Dim Obj As New GBasic.GBString
		Dim tmp As String = Nothing
		
		' Blank combo text adds nothing: tmp stays Nothing, and concatenating Nothing into MakeReq
		' contributes an empty string. Otherwise the text is matched against Contract.Code, not
		' against a customer field.
		If Trim(GComboCustomer.Text) <> "" Then
			Obj.Value = GComboCustomer.Text
			tmp = tmp & " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Contract.Code", Obj.TranslateLikeCriteria(True), False)
		End If
		
		MakeQueryLimit = tmp
		
	End Function
	
	' Version report de la fonction MakeQueryLimit
	Private Function MakeReportLimit() As String
		
		Dim Obj As New GBasic.GBString
		Dim tmp As String = Nothing
		
		If Trim(GComboCustomer.Text) <> "" Then
			Obj.Value = GComboCustomer.Text
			tmp = tmp & " AND " & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{Contract.Code}", Obj.TranslateLikeCRCriteria(True), False)
		End If
		
		MakeReportLimit = tmp
		
	End Function
	
	Private Function CountReq() As Integer
		
		Dim Result As GBasic.GMDBResultSet = Nothing
		Dim Limit As Integer
		Dim sqlReq As String

        sqlReq = "SELECT count(Code) as Nbr"
		
		sqlReq = sqlReq & " FROM Contract"
		
        sqlReq = sqlReq & " WHERE CompanyCode" & UI.Company.ConfigCodeToSQLEgal(True)
		sqlReq = sqlReq & MakeQueryLimit()
		
		' Uses the same WHERE as MakeReq without ORDER BY; a failed query gives 0 rows rather than
		' an error.
		If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sqlReq, Result, Limit) Then
			CountReq = Result.rdoColumns("Nbr").Value
			Result.Close()
		Else
			CountReq = 0
		End If
		
	End Function
	
	Private Sub frmStandardContractList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' The flag is read and written back unchanged, so saving the position never cancels the
		' close.
		Dim Cancel As Short = eventArgs.Cancel
		
		Call GGlobal.SaveCurRows(CStr(100), CShort(MyList.RowCount), CStr(TL.Bookmark))
		eventArgs.Cancel = Cancel
		
	End Sub
	
	Private Sub frmStandardContractList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
		Handles MyBase.Closed
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub
	
	Private Sub GComboCustomer_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCustomer.Enter
		
		' While the combo has focus, Enter runs the filtered list; once it loses focus, Enter
		' opens the current contract again.
		Me.AcceptButton = CommandList
		
	End Sub
	
	Private Sub GComboCustomer_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCustomer.Leave
		
		Me.AcceptButton = cmdOpen
		
	End Sub
	

    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' Goes through cmdOpen so a double-click obeys the same enable rules as the button.
        If cmdOpen.Enabled Then cmdOpen.PerformClick()
    End Sub




    ''' <summary>
    ''' Finds an MDI child of type mdiStandardContract whose trimmed code and company code match,
    ''' and returns the first such form or Nothing; the delete rules and the open handler rely on
    ''' this to avoid editing or removing a contract already on screen.
    ''' </summary>
    Public Function IsOpen(ByVal companyCode As String, ByVal code As String) As Object
        For Each Obj As System.Windows.Forms.Form In GGlobal.mdiMainForm.MDIs
            If TypeName(Obj) = "mdiStandardContract" Then
                If Trim(CType(Obj, mdiStandardContract).StandardContractCode) = Trim(code) And Trim(CType(Obj, mdiStandardContract).StandardContractCompanyCode) = Trim(companyCode) Then
                    Return Obj
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Moving the cursor adds the new current row to the multi-selection, so button rules such
        ' as the copy limit see it; once every row is selected, no more bookmarks are added.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            Me.MyList.SelBookmarks.Add(CObj(Me.TL.Bookmark), Nothing, Nothing, Nothing)
        End If
        Me.UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        Me.UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Clicking the header that is already the sort column toggles the direction; a different
        ' column starts ascending. Because colOrder is shared, the new order also applies to the
        ' next print.
        If e.ColIndex = colOrder Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If
        colOrder = e.ColIndex
        MyList.Req = MakeReq()
        Me.RefreshList()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub LoadCombo()
        Dim sqlReq As String
        sqlReq = "SELECT Code, CompanyCode, Label "
        sqlReq = sqlReq & "FROM Contract "
        sqlReq = sqlReq & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sqlReq = sqlReq & " ORDER BY Code, CompanyCode"
        ' The combo lists every contract code of the company, independent of the current filter,
        ' which is why CmdDelete reloads it after rows may have been removed.
        Call GComboCustomer.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sqlReq, "Code", "CompanyCode", "Label"))
    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyCode As Short = e.KeyCode
        ' Integer division strips the key code and leaves the modifier bits: Shift gives 1,
        ' Control 2, Alt 4. For example, Ctrl+A is &H20041, which divided by &H10000 gives 2.
        Dim Shift As Short = e.KeyData \ &H10000 'shift state
        ' Delete with no modifier acts like the button and only when it is enabled; Ctrl+A moves
        ' to the top, selects all rows and re-evaluates the buttons.
        If Me.cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
            Me.cmdDelete.PerformClick()
        ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And Me.TL.VisibleRows > 0 Then
            Me.TL.MoveFirst()
            Me.MyList.SelectAllRows()
            Me.UpdateContext()
        End If
    End Sub
End Class
