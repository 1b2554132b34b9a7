' Shows the contracts of one contract type for the current company in a multi-select grid, with
' buttons to open, create, copy from, delete and print them. Init must run before the form loads,
' because Load reads Component at once and frmKey keys the saved row position. MakeReq builds the
' grid's SELECT from the filter combo and the shared sort state, and CountReq runs the matching
' COUNT when the grid reports -1 rows. UpdateContext sets the buttons from row count, selection
' size and AllowUpd, but only after Load sets formLoaded. The current row is saved under frmKey on
' Deactivate and Closing, and RefreshList restores it.
Option Strict Off
Option Explicit On

Imports C1.Win.C1TrueDBGrid

Friend Class frmContractList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set only by Init. It supplies database access, contract lookup and creation, permissions,
	''' the icon and reports, and nearly every handler dereferences it.
	''' </summary>
	Private Component As GData.GAbstractGDCComponent
	''' <summary>
	''' Wraps TDBGrid1. Req holds the SQL text, and Refresh runs whatever Req holds at that moment.
	''' </summary>
	Private MyList As GUI.GTDBGrid = New GUI.GTDBGrid
	''' <summary>
	''' The same grid as MyList.List, assigned in Load. Columns 0, 1 and 2 are bound to Code,
	''' CompanyCode and Label.
	''' </summary>
	Private TL As C1TrueDBGrid
	
	''' <summary>
	''' Suffix shown after the row count in status bar pane 1, filled by LoadMessage.
	''' </summary>
	Private StatusMessage As String

    ''' <summary>
    ''' ELblContract takes the next value after EfraFilter, so it is 3.
    ''' </summary>
    Private Enum ELabel
        EStatus = 1
        EfraFilter = 2
        ELblContract
    End Enum
    ' $Include: GDialList.txt
    ' $Include: dbCodeLabel

	
	Private Const CCODE As Short = 0
	''' <summary>
	''' Column indexes that follow the DataField binding in Load and the SELECT order in MakeReq.
	''' </summary>
	Private Const CCOMPANY As Short = 1
	Private Const CLABEL As Short = 2
	
	'Order Of the column
	Private Shared colOrder As Short
    ''' <summary>
    ''' Shared, so every instance of the form sees the same sort. Load resets both, so each newly
    ''' loaded list starts sorted by Code ascending.
    ''' </summary>
    Private Shared descOrder As Boolean = False
	''' <summary>
	''' Read in Load from IsUpdateAllowed for the current cashier. It gates New, Create From and
	''' Delete.
	''' </summary>
	Private AllowUpd As Boolean


    'mise à jour des reports pour qu'il prenne en compte le tri de ta barre de titre
    Private ReportSort As String
	' Boolean True: variables share load form down this line
	'UPGRADE_WARNING: Dim has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DDEF2597367"'
	Dim formLoaded As Boolean = False
	''' <summary>
	''' Key under which the current row is saved and restored through GGlobal.
	''' </summary>
	Private frmKey As String
	'----------------------------------------------------------------------------
	'----------------------------------------------------------------------------
	Public Sub Init(ByRef pComponent As GData.GAbstractGDCComponent)

        ' Must be called before the form is shown, since Load and every button handler use
        ' Component.
        Component = pComponent
        frmKey = GetFrmKey(pComponent.GetContractType)

	End Sub
	
	''' <summary>
	''' Shared so that other code can build the same key without an instance. Each enum is joined by
	''' its numeric value, so an instance value of 5 and contract type 2 give "5-2".
	''' </summary>
	Public Shared Function GetFrmKey(ByRef CTYPE_Renamed As GData.GDeclaration.EContractCUType) As String

        GetFrmKey = GData.GDeclaration.EInstanceType.eInstCntList & "-" & CTYPE_Renamed

	End Function
	
	Private Sub UpdateContext()
		
		' Grid events can fire while Load is still binding the grid. formLoaded stays False until
		' Load ends, so button states are computed only once AllowUpd and the grid are ready.
		If formLoaded Then
            
            ' Open and Create From act on a single contract: the current row when nothing is
            ' selected, or the one selected row.
            cmdOpen.Enabled = MyList.RowCount > 0 And MyList.SelBookmarks.Count < 2
            cmdNewCopy.Enabled = AllowUpd And MyList.RowCount > 0 And MyList.SelBookmarks.Count < 2
            cmdNew.Enabled = AllowUpd
            ' VB's And does not short-circuit, so OwnContract queries every selected contract on
            ' each call, even when AllowUpd is False.
            cmdDelete.Enabled = AllowUpd And MyList.RowCount > 0 And OwnContract
            ' Printing is never offered for lease contracts.
            cmdPrint.Enabled = (MyList.RowCount > 0) And (Component.GetContractType <> GData.GDeclaration.EContractCUType.eLeaseContract)
		End If
		
	End Sub
	
	''' <summary>
	''' True when every selected contract is found and has the current company. The first failure
	''' stops the loop. With no selected rows it returns True.
	''' </summary>
	Private Function OwnContract() As Boolean
		Dim OCode As GBasic.GBString
		Dim OCPY As GBasic.GBString
        Dim cnt As GData.GAbstractGContract
        Dim i As Object
		Dim success As Boolean
		
		success = True
        cnt = Nothing
        
        Dim tmpCompany As New GBasic.GBString
        Dim tmpContract As New GBasic.GBString

        For Each i In MyList.SelBookmarks
            tmpCompany.Value = TL.Columns(0).CellText(i)
            tmpContract.Value = TL.Columns(1).CellText(i)
            
            ' FindContract fills cnt by reference. One failed lookup makes the result False and
            ' disables Delete.
            success = Component.FindContract(tmpContract, tmpCompany, cnt)
            If Not success Then Exit For
            If success Then
                
                If GGlobal.UI.Company.Code.Value <> cnt.CompanyCode.Value Then
                    success = False
                    Exit For
                End If
                
            End If
            
        Next
        
        OwnContract = success
		
	End Function
	
	Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
		' With the filter emptied, re-listing shows every contract of the current company's
		' configuration.
		GCmbContract.Text = ""
		cmdList_Click(Me.cmdList, New System.EventArgs())
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub
	
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        
        Dim i As Object
        Dim Contract As GData.GAbstractGContract = Nothing
        
        Dim Cnt As GBasic.GBString
		Dim OCode As GBasic.GBString
		
		Dim success As Boolean
		
		Dim Mess As New GUI.GErrorMessage
		Dim MB As New GUI.GMessageBox

		success = True
        OCode = New GBasic.GBString
        Cnt = New GBasic.GBString

        ' Nothing is deleted unless the user confirms.
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' Deletion stops at the first lookup or delete failure. Contracts already deleted
            ' earlier in the loop stay deleted.
            For Each i In MyList.SelBookmarks

                OCode.Value = TL.Columns(0).CellText(i)
                Cnt.Value = TL.Columns(1).CellText(i)

                success = Component.FindContract(Cnt, OCode, Contract)
                If success Then
                    success = Contract.Delete(True)
                End If
                If Not success Then
                    Exit For
                End If

            Next i

            If Not success Then
                ' The error shown is read from the GD global object, not from the contract.
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
            End If

            ' Stores the current bookmark so that RefreshList can return to it after the rows
            ' change.
            GGlobal.ChangeCurRows(frmKey, CStr(TL.Bookmark))
            RefreshList()
            UpdateContext()
            ' RefreshList above reruns the old Req. cmdList_Click then rebuilds Req from the
            ' filter and recounts the rows.
            cmdList_Click(eventSender, eventArgs)

            Me.Cursor = Cursors.Default
        End If

        ' Runs even when the user answers No, so the combo is always reloaded.
        LoadCombo()
		
	End Sub
	
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim OCode As GBasic.GBString
        Dim aContract As GData.GAbstractGContract
		
		OCode = New GBasic.GBString
		Me.Cursor = Cursors.WaitCursor
        aContract = Component.CreateContract()
        ' The new contract is stamped with the current company before its editor opens.
        aContract.CompanyCode.Value = GGlobal.UI.Company.Code.Value
        aContract.Show(GGlobal.mdiMainForm, Me, GGlobal.UI.Cashier, False, GGlobal.UI.Company)
		RefreshList()
		' The list closes once the editor is shown; the refresh just before it runs against the
		' old query.
		Me.Close()
		Me.Cursor = Cursors.Default
		
	End Sub
	
	Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
		
		Dim Company As GBasic.GBString
		Dim Contract As GBasic.GBString
        Dim Mercha As GData.GAbstractGContract
		
		Contract = New GBasic.GBString
        Company = New GBasic.GBString

		Me.Cursor = Cursors.WaitCursor
		' Reads the current row, not the selection. UpdateContext allows this only when fewer than
		' two rows are selected.
		Contract.Value = TL.Columns(0).Text
		Company.Value = TL.Columns(1).Text
		Mercha = Component.CreateContract()
		If Component.FindContract(Company, Contract, Mercha) Then
			' Differs from cmdOpen_Click and CmdNew_Click only in passing True as the fourth Show
			' argument.
			Mercha.Show(GGlobal.mdiMainForm, Me, GGlobal.UI.Cashier, True, GGlobal.UI.Company)
			RefreshList()
			Me.Close()
		End If
		Me.Cursor = Cursors.Default
		
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		
		Dim Mercha As GData.GAbstractGContract
		
		Dim OpenForm As System.Windows.Forms.Form
		Dim OpenOK As Boolean
		
        Dim Contract As GBasic.GBString
        Dim Company As GBasic.GBString
		Dim Mess As New GUI.GErrorMessage
		
        Contract = New GBasic.GBString
        Company = New GBasic.GBString

		Me.Cursor = Cursors.WaitCursor
        Contract.Value = TL.Columns(0).Text
        Company.Value = TL.Columns(1).Text
		Mercha = Component.CreateContract()
		' CreateContract may return Nothing. The checks chain through OpenOK, so either failure
		' leads to the error display below.
		OpenOK = Not Mercha Is Nothing
		If OpenOK Then OpenOK = Component.FindContract(Company, Contract, Mercha)
		If OpenOK Then
			' If an MDI child already holds this contract, that window is restored and focused
			' instead of opening a second editor.
			OpenForm = Mercha.IsOpen(GGlobal.mdiMainForm.MDIs)
			If Not OpenForm Is Nothing Then
				Me.Cursor = Cursors.Default
				OpenForm.WindowState = FormWindowState.Normal
				OpenForm.Focus()
				Me.Close()
			Else
				Me.Cursor = Cursors.Default
                Mercha.Show(GGlobal.mdiMainForm, Me, GGlobal.UI.Cashier, False, GGlobal.UI.Company)
				Me.Close()
			End If
		End If
		If Not OpenOK Then
			' The error shown here is read from the GB global object.
			GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True)
		End If
		Me.Cursor = Cursors.Default
		
	End Sub
	
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        
        Dim tmpCodeAndCompany As New GBasic.GCodeAndCompany
        Dim tmpCollOperator As New GBasic.GCollectionGCodeAndCompany

        ' An empty filter becomes "*" for the report.
        Dim tmpCodeLike As String = IIf(GCmbContract.Text = "", "*", GCmbContract.Text)

        Dim bookMark As Object
        ' Only selected rows are collected, so with no selection an empty collection is passed.
        For Each bookMark In MyList.SelBookmarks

            tmpCodeAndCompany = New GBasic.GCodeAndCompany
            tmpCodeAndCompany.Code = TL.Columns(0).CellText(bookMark)
            tmpCodeAndCompany.CompanyCode = TL.Columns(1).CellText(bookMark)

            tmpCollOperator.Add(tmpCodeAndCompany)

        Next bookMark

        ' ReportSort was set by the last MakeReq, so the report follows the grid's current sort.
        Component.PrintReport(GGlobal.UI.Company, tmpCollOperator, tmpCodeLike, ReportSort)

    End Sub

    Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
		
		' Rebuilding Req picks up the current filter text and sort before the refresh.
		MyList.Req = MakeReq
		MyList.Refresh()
		' -1 means the grid did not report a count. CountReq then runs a COUNT with the same WHERE
		' clause.
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq
		End If

        GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
		UpdateContext()
		
	End Sub
	
	Private Sub frmContractList_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
        '3/11/99 : Force to cmdOpen when re-activate the list
		Static mfirst As Boolean = True
		UpdateContext()
		If mfirst Then
			mfirst = False
			Me.Cursor = Cursors.WaitCursor
			RefreshList()
			cmdOpen.Focus()
			Me.Cursor = Cursors.Default
		End If
		
	End Sub
	
	Private Sub RefreshList()
	
		MyList.Refresh()
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq
		End If

        GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)

		If MyList.RowCount > 0 Then
            ' With no saved row, the grid starts at its first row.
            If GGlobal.GetCurRows(frmKey) = "" Then
                TL.MoveFirst()
            Else
                ' If the saved value cannot be converted, or the move fails, control jumps to the
                ' handler, which steps back one row.
                On Error GoTo ErrorNoCurRows
                ' Moves by an offset of 0 from the saved bookmark, which lands on that row; a
                ' saved "7" lands on bookmark 7.
                TL.MoveRelative(0, CInt(GGlobal.GetCurRows(frmKey)))
                ' Keeps the successful path from falling into the error handler.
                Exit Sub
ErrorNoCurRows:
                TL.MovePrevious()
            End If
		End If
	
	End Sub
	
	Private Sub frmContractList_Deactivate(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Deactivate
		
        ' Saves the row count and the current bookmark under frmKey, then clears status pane 1,
        ' which other windows share.
        GGlobal.SaveCurRows((frmKey), MyList.RowCount, TL.Bookmark)
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")

	End Sub
	
	Private Sub frmContractList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Me.Icon = Component.GetIcon
		AllowUpd = Component.IsUpdateAllowed(GGlobal.UI.Cashier)
		
		Me.Cursor = Cursors.WaitCursor

		' Resets the shared sort, so a new list always starts with Code ascending.
		colOrder = 0
		descOrder = False

		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.MultipleSelect = True


		MyList.Req = MakeReq
		' MyList takes Req before Init is called, so the first query is already in place.
		MyList.Init(Component.DSN, 3, 0.3)

		' These DataField names must match the column names in MakeReq's SELECT.
		TL.Columns(0).DataField = "Code"
		TL.Columns(1).DataField = "CompanyCode"
		TL.Columns(2).DataField = "Label"

        ' The company column is shown only when IsOtherConfigSuppliers is set. LoadCombo passes
        ' the same flag to MakeItemList.
        If Not GGlobal.UI.Company.IsOtherConfigSuppliers Then
            TL.Splits(0).DisplayColumns(1).Visible = False
        End If

		LoadMessage()

		LoadCombo()
		
		' Only from this point does UpdateContext change button states.
		formLoaded = True
		UpdateContext()

		Me.Cursor = Cursors.Default

	End Sub
	
	Private Sub LoadMessage()
        
        TL.Columns(0).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode))
        TL.Columns(1).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode))
        TL.Columns(2).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel))

        Me.Text = Component.GetContractTypeName & " - " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUObjectList)

        StatusMessage = GGlobal.MMessage.FindMessage(6, 1)

        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdNewCopy.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)
        fraFilter.Text = GGlobal.MMessage.FindMessage(6, 2)
        lblContract.Text = GGlobal.MMessage.FindMessage(6, 3)
        cmdList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
		
	End Sub

    Private Function MakeReq() As String

        Dim tmpStr As String
        Dim CritRec As New GBasic.GBString

        '21/01/05 ajouter compagny partout
        MakeReq = "SELECT Code, CompanyCode, Label"
        MakeReq = MakeReq & " FROM Contract"
        ' The company condition comes from ConfigCodeToSQLEgal and is appended straight after
        ' "CompanyCode ".
        MakeReq = MakeReq & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

        ' The filter is added only when the trimmed combo text is not empty. The text goes through
        ' TranslateLikeCriteria and then CreateSQLLimitation on Code.
        If Trim(GCmbContract.Text) <> vbNullString Then
            CritRec.Value = Trim(GCmbContract.Text)
            MakeReq = MakeReq + " AND" + GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Code", CritRec.TranslateLikeCriteria(True), False)
        End If


        MakeReq = MakeReq & " ORDER BY "
        ' With colOrder 2 and descOrder True, the result ends "ORDER BY Label DESC, Contract.Code
        ' ASC" and ReportSort becomes "Contract.Label DESC". Case Else covers column 0 and any
        ' other index.
        Select Case colOrder
            
            Case 1
                MakeReq = MakeReq & "CompanyCode"
                ReportSort = "Contract.CompanyCode" 'mise à jour des reports pour qu'il prenne en compte le tri de ta barre de titre
            Case 2
                MakeReq = MakeReq & "Label"
                ReportSort = "Contract.Label" 'mise à jour des reports pour qu'il prenne en compte le tri de ta barre de titre
            Case Else
                MakeReq = MakeReq & "Code"
                ReportSort = "Contract.Code" 'mise à jour des reports pour qu'il prenne en compte le tri de ta barre de titre
        End Select
        MakeReq = MakeReq & IIf(descOrder, " DESC", " ASC")
        ' Code is the tie-break, so rows that share a company or label keep a stable order.
        MakeReq = MakeReq & ", Contract.Code ASC"
        ReportSort = ReportSort & IIf(descOrder, " DESC", " ASC")

    End Function
	
	Private Function CountReq() As Integer
		
		Dim Status As GBasic.GMDBResultSet
		Dim Req As String
		
		Status = Nothing
        '21/01/05 ajouter compagny partout
        Req = "SELECT count(Code) as Nbr "
        Req = Req & " FROM Contract "
        ' This WHERE clause must match MakeReq's, otherwise the row count and the status bar
        ' disagree with the rows shown.
        Req = Req + " WHERE CompanyCode " + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

        If Trim(GCmbContract.Text) <> vbNullString Then
            Dim CritRec As New GBasic.GBString
            CritRec.Value = Trim(GCmbContract.Text)
            Req = Req + " AND" + GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Code", CritRec.TranslateLikeCriteria(True), False)
        End If

		If Component.ExecuteQueryWithResultNoNbr(Req, Status) Then
            CountReq = Status.rdoColumns("Nbr").Value
		Else
			' A failed query counts as zero rows, which disables Open, Delete and Print.
			CountReq = 0
		End If
		
	End Function
	
	'UPGRADE_WARNING: Déclencheur d'événement Form.Closing a été mis à niveau. Cliquez ici pour plus d'informations: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub frmContractList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		'UPDATE VB6 TO VB.NET: CANCEL was changed from 1 to the integer value of True
        Dim Cancel As Short = CShort(eventArgs.Cancel)
		

		' Curent row to state for after loading datas by form_load 02/11/2000
        GGlobal.SaveCurRows(frmKey, MyList.RowCount, TL.Bookmark)
		' The value only passes through, so this handler never cancels the close.
		eventArgs.Cancel = Cancel
        
	End Sub

    'UPGRADE_WARNING: Déclencheur d'événement Form.Closed a été mis à niveau. Cliquez ici pour plus d'informations: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub frmContractList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
    End Sub
	
	Private Sub GCmbContract_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCmbContract.Enter
		' While the filter combo has focus, Enter runs List instead of Open.
		Me.AcceptButton = Me.cmdList
	End Sub
	
	Private Sub GCmbContract_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCmbContract.Leave
		Me.AcceptButton = Me.cmdOpen
	End Sub
	
	Private Sub TDBGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
		If Me.cmdOpen.Enabled Then
			cmdOpen_Click(cmdOpen, New System.EventArgs())
		End If
	End Sub
	
	Private Sub TDBGrid1_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		' Moving the current row also adds it to the selection, unless every row is already
		' selected.
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(Me.TL.Bookmark)
		End If
		UpdateContext()
	End Sub
	
	Private Sub TDBGrid1_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
	End Sub
	
	Private Sub TDBGrid1_HeadClick(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		
		Me.Cursor = Cursors.WaitCursor
		' Clicking the sorted column again flips the direction, and another column starts
		' ascending. Starting from Code ascending, one click on Code gives descending; a click on
		' Label then gives Label ascending.
		If e.ColIndex = colOrder Then
			descOrder = Not descOrder
		Else
			descOrder = False
		End If
        colOrder = e.ColIndex
        MyList.Req = MakeReq
        RefreshList()
        Me.Cursor = Cursors.Default
		
	End Sub
	
	Private Sub LoadCombo()
        Dim sql As String
        
        sql = "SELECT Code, CompanyCode, Label "
        sql = sql & " FROM Contract"
        sql = sql + " WHERE CompanyCode " + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sql = sql + " ORDER BY Code"
        ' The combo lists every contract code of the company, whatever filter text is typed.
        GCmbContract.SetItemList(Component.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, sql, "Code", "CompanyCode", "Label"))
		
	End Sub
	
    Private Sub TDBGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyCode As Short = e.KeyCode
        ' Dividing KeyData by &H10000 leaves the modifier bits: 1 for Shift, 2 for Control and 4
        ' for Alt, so 2 means Control alone.
        Dim Shift As Short = e.KeyData \ &H10000
        
		' Delete with no modifier acts like the button, confirmation prompt included, and only
		' while Delete is enabled.
		If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
			Me.cmdDelete.PerformClick()
			Exit Sub
		End If
		
        ' Ctrl+A moves to the first row and selects every row, if any rows are visible.
        If Shift = 2 And KeyCode = Asc("A") And Me.TL.VisibleRows > 0 Then
            
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If
		
	End Sub
End Class
