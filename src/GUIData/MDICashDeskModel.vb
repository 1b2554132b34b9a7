' Edits one cash desk model inside the main MDI window: Load finds the record by
' CashDeskModelCode, fills the text fields, the account and calendar combos, paired in/out list
' boxes for companies, price groups, tariff groups and contract customers, and a paper stock grid
' backed by the array Y. Every edit handler sets Modify, and formLoaded keeps the handlers from
' counting the values written during Load. OK writes everything in one transaction. It updates the
' model, deletes all its links, and then rebuilds the links from the current list contents. Paper
' stock rows are checked one by one through ControlPaperStock, which can fill in or clear grid
' cells before linking them.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Imports GUI.GDeclaration

Imports GBasic.GDeclaration

Imports GData
Imports GData.GDeclaration
#End Region

#Region "mdiCashDeskModel"
Partial Friend Class mdiCashDeskModel
    Inherits System.Windows.Forms.Form

#Region "Enums"
    ''' <summary>
    ''' Its values match the message numbers passed to MMessage.FindMessage in LoadMessage for the
    ''' same captions, e.g. 4 for fraId, 29 for lblInCC and 36 for ChkGeographic.
    ''' </summary>
    Private Enum ELabel

        ETitle = 0
        ELFraId = 4
        ELlblCode = 5
        ELTabCar = 7
        Efraexp = 8
        ELTabRest = 9
        ElblAccount = 10
        elblact = 11
        EChkValid = 12
        EFraValid = 13
        Elblin = 14
        ElblOut = 15
        EcmdAddC = 16
        EcmdDelC = 17
        ElblinPG = 18
        ElblOutPG = 19
        ElblinG = 22
        ElblOutG = 23
        Elblexp = 26
        ElblPass = 27
        elblOutCC = 28
        elblInCC = 29
        Estcc = 32
        Ecmdconfig = 33
        ELTabStk = 34
        ELblGeo = 35
        ELblChkGeo = 36
        ELblFrStk = 37
        ELTDPap = 40
        ELTDStdate = 41
        ELTDStNum = 42
        ELTDEndNum = 43
        ELTDQty = 44
        ELE1 = 45
        ELE2 = 46
        ELE3 = 47
        ElblLockContractCustomer = 48

    End Enum

#End Region

    ''' <summary>
    ''' Code of the record to edit; the caller sets it before the form loads, because Load passes it
    ''' to FindCashDeskModel.
    ''' </summary>
    Public CashDeskModelCode As New GBasic.GBString
    ''' <summary>
    ''' Filled from the message table in Load and shown by ControlPaperStock and
    ''' TDBStock_BeforeColUpdate1 when a stock row is rejected; the paper label is appended in
    ''' parentheses where one is known.
    ''' </summary>
    Dim e1, e2, e3 As String ' error messages
    ''' <summary>
    ''' The record being edited: filled by FindCashDeskModel in Load, its fields are overwritten
    ''' from the controls in cmdOk_Click before Update and the Link calls.
    ''' </summary>
    Dim CashDeskModel As New GData.GCashDeskModel
    ''' <summary>
    ''' Key under which this instance is registered in mdiMainForm.MDIs; Closing removes the entry
    ''' with the same key.
    ''' </summary>
    Dim MDIKey As String
    ''' <summary>
    ''' Set by every edit handler; cmdOk_Click writes only when it is True, and Closing asks for
    ''' confirmation only when it is True and the user has update rights.
    ''' </summary>
    Dim Modify As Boolean
    ''' <summary>
    ''' Keyed collection searched by FindComp.
    ''' </summary>
    Dim Comps As New Collection
    ''' <summary>
    ''' Index last selected in lstInExp, used to detect a second selection of the same company row;
    ''' Load resets it to -1.
    ''' </summary>
    Dim SellstInExp As Short
    ''' <summary>
    ''' Caption prefix for each lstInExpCC entry, followed by the company code in parentheses.
    ''' </summary>
    Dim StCC As String
    ''' <summary>
    ''' Column indices shared by Y and TDBStock: 0 row id, 1 paper code, 2 stock date, 3 start
    ''' number, 4 end number, 5 quantity.
    ''' </summary>
    Private Const CREF As Short = 0
    Private Const CPAP As Short = 1
    Private Const CSTDA As Short = 2
    Private Const CSTNUM As Short = 3
    Private Const CENNUM As Short = 4
    Private Const CQTY As Short = 5
    ''' <summary>
    ''' Number of rows in Y; LoadStock sets it from the query row count and the add and delete
    ''' buttons change it by one.
    ''' </summary>
    Dim NbrP As Integer
    ''' <summary>
    ''' Two-dimensional array bound to TDBStock, rows 0 to NbrP - 1 and columns 0 to 5.
    ''' </summary>
    Dim Y As New GUI.GXArray
    ''' <summary>
    ''' Stock permission of the current cashier; the stock tab is shown only when this is True and
    ''' the model is geographic.
    ''' </summary>
    Dim AllowStock As Boolean

    ''' <summary>
    ''' Tab index names; TabStockVisible works with the page objects instead.
    ''' </summary>
    Private Const TABPARAM As Short = 0
    Private Const TABLIMIT As Short = 1
    Private Const TABSTOCK As Short = 2
    ''' <summary>
    ''' False until the end of Load, so the values Load writes into controls do not count as user
    ''' edits in the handlers that test it.
    ''' </summary>
    Dim formLoaded As Boolean
    ''' <summary>
    ''' True for administrators and for records with no external reference; cmdOK is enabled only
    ''' when it is True.
    ''' </summary>
    Private IsOwner As Boolean
    ''' <summary>
    ''' Update permission; it controls the OK button, the password mask and the close confirmation.
    ''' </summary>
    Private AllowUpd As Boolean

    ''' <summary>
    ''' Marks Modify even while loading, which is why Load resets Modify at its end. Once loaded,
    ''' the model's Geographic flag follows the box, the stock tab follows it, and checking it
    ''' reloads the paper list and the stock rows from the database, replacing Y.
    ''' </summary>
    Private Sub ChkGeographic_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkGeographic.CheckStateChanged
        Modify = True
        If formLoaded Then
            CashDeskModel.Geographic.Value = ChkGeographic.Checked
            TabStockVisible(AllowStock And ChkGeographic.Checked)
            If ChkGeographic.Checked Then
                LoadComboPaper()
                LoadStock()
                If NbrP > 0 Then
                    ' Selects the first row, only when at least one row was loaded.
                    TDBStock.Bookmark() = 0
                    TDBStock.Refresh()
                End If
            End If
        End If
    End Sub
    Private Sub chkLockContractCustomer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLockContractCustomer.CheckStateChanged

        If formLoaded Then Modify = True
    End Sub

    Private Sub chkValid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkValid.CheckStateChanged
        If formLoaded Then Modify = True
    End Sub
    ''' <summary>
    ''' Returns True when Comps has an entry under k. Collection.Item raises an error for a missing
    ''' key, and the error handler jumps to L0 to return False.
    ''' </summary>
    Private Function FindComp(ByRef k As String) As Boolean
        On Error GoTo L0
        Dim o As GBasic.GBString
        o = Comps.Item(k)
        Return True
L0:
        Return False
    End Function

    ''' <summary>
    ''' Moves every selected contract customer from the out list to the in list. i advances only
    ''' past unselected items because RemoveAt shifts later items down. For example, with items 0
    ''' and 1 of three selected, index 0 is removed twice, and the loop then steps past the last
    ''' item.
    ''' </summary>
    Private Sub cmdAddCC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddCC.Click
        Dim i As Short
        Dim Co As GBasic.GItem

        If LstOutCC.SelectedIndex <> -1 Then
            Do While i < LstOutCC.Items.Count
                If LstOutCC.GetSelected(i) Then
                    Co = LstOutCC.Items.Item(i)
                    LstOutCC.Items.RemoveAt(i)
                    lstInCC.Items.Add(Co)
                Else
                    i = i + 1
                End If
            Loop
            LstOutCC.SelectedIndex = -1
            LstOutCC.Refresh()
            cmdAddCC.Enabled = False
            ' The lock check box depends on lstInCC having items, so it is refreshed after every
            ' move.
            UpdateContextLockContractCustomer()
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' Same move loop as for contract customers, for tariff groups from lstOutG to lstInG.
    ''' </summary>
    Private Sub cmdAddG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddG.Click
        Dim i As Short
        Dim Co As GBasic.GItem

        If lstOutG.SelectedIndex <> -1 Then
            Do While i < lstOutG.Items.Count
                If lstOutG.GetSelected(i) Then
                    Co = lstOutG.Items.Item(i)
                    lstOutG.Items.RemoveAt(i)
                    lstInG.Items.Add(Co)
                Else
                    i = i + 1
                End If
            Loop
            lstOutG.SelectedIndex = -1
            lstOutG.Refresh()
            cmdAddG.Enabled = False
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' Same move loop for price groups from lstOutPG to lstInPG.
    ''' </summary>
    Private Sub cmdAddPG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddPG.Click
        Dim i As Short
        Dim Co As GBasic.GItem

        If lstOutPG.SelectedIndex <> -1 Then
            Do While i < lstOutPG.Items.Count
                If lstOutPG.GetSelected(i) Then
                    Co = lstOutPG.Items.Item(i)
                    lstOutPG.Items.RemoveAt(i)
                    lstInPG.Items.Add(Co)
                Else
                    i = i + 1
                End If
            Loop
            lstOutPG.SelectedIndex = -1
            lstOutPG.Refresh()
            cmdAddPG.Enabled = False
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the global date, then calls RunGuiSale with a command string made of "config", the
    ''' current company code and this model's code, under a wait cursor.
    ''' </summary>
    Private Sub cmdConfig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfig.Click
        GDataGDGlobal_definst.GD.UpdateDate(Now)
        Cursor = Cursors.WaitCursor
        RunGuiSale("config " & UI.Company.Code.Value & " " & CashDeskModel.Code.Value)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reverse move, selected contract customers back to the out list; the loop keeps i on an index
    ''' after removing the item at it.
    ''' </summary>
    Private Sub cmdDelCC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelCC.Click
        Dim i As Short
        Dim Co As GBasic.GItem

        If lstInCC.SelectedIndex <> -1 Then
            Do While i < lstInCC.Items.Count
                If lstInCC.GetSelected(i) Then
                    Co = lstInCC.Items.Item(i)
                    lstInCC.Items.RemoveAt(i)
                    LstOutCC.Items.Add(Co)
                Else
                    i = i + 1
                End If
            Loop
            lstInCC.SelectedIndex = -1
            lstInCC.Refresh()
            cmdDelCC.Enabled = False
            UpdateContextLockContractCustomer()
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' Reverse move for tariff groups.
    ''' </summary>
    Private Sub cmdDelG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelG.Click
        Dim i As Short
        Dim Co As GBasic.GItem

        If lstInG.SelectedIndex <> -1 Then
            Do While i < lstInG.Items.Count
                If lstInG.GetSelected(i) Then
                    Co = lstInG.Items.Item(i)
                    lstInG.Items.RemoveAt(i)
                    lstOutG.Items.Add(Co)
                Else
                    i = i + 1
                End If
            Loop
            lstInG.SelectedIndex = -1
            lstInG.Refresh()
            cmdDelG.Enabled = False
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' Reverse move for price groups.
    ''' </summary>
    Private Sub CmdDelPG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDelPG.Click
        Dim i As Short
        Dim Co As GBasic.GItem

        If lstInPG.SelectedIndex <> -1 Then
            Do While i < lstInPG.Items.Count
                If lstInPG.GetSelected(i) Then
                    Co = lstInPG.Items.Item(i)
                    lstInPG.Items.RemoveAt(i)
                    lstOutPG.Items.Add(Co)
                Else
                    i = i + 1
                End If
            Loop
            lstInPG.SelectedIndex = -1
            lstInPG.Refresh()
            CmdDelPG.Enabled = False
            Modify = True
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        MHelp.DisplayTopic(Handle.ToInt32(), "GUIData_CashDeskModel.htm")
    End Sub

    ''' <summary>
    ''' Appends a blank stock row. For the first row, Y is dimensioned to one row by six columns;
    ''' otherwise Y.Insert adds the row. Row id 0, empty paper, today's date and empty numbers are
    ''' written into the last row.
    ''' </summary>
    Private Sub CmndAddPap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmndAddPap.Click
        NbrP = NbrP + 1
        If NbrP <> 1 Then
            Y.Insert(1, (NbrP - 1))
        Else
            Y.ReDim(0, NbrP - 1, 0, 5)
        End If
        Y.Value(NbrP - 1, 0) = 0 'RowId
        Y.Value(NbrP - 1, 1) = "" 'CPAP
        Y.Value(NbrP - 1, 2) = VB6.Format(VB.DateAndTime.Now, "dd/mm/yyyy")
        Y.Value(NbrP - 1, 3) = ""
        Y.Value(NbrP - 1, 4) = ""
        Y.Value(NbrP - 1, 5) = ""

        ' Moves the grid to the new row; delete is enabled because at least one row now exists.
        TDBStock.Bookmark = NbrP - 1
        Modify = True
        TDBStock.Refresh()
        CmndDelPap.Enabled = True
    End Sub

    ''' <summary>
    ''' After confirmation, removes the grid's current row from Y and moves the selection to the
    ''' previous row, or to row 0 when the first row was removed. For example, deleting row 2 of 3
    ''' leaves NbrP 2 and bookmark 1. Any runtime error ends the handler silently at L0.
    ''' </summary>
    Private Sub CmndDelPap_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmndDelPap.Click

        Dim MSG As New GUI.GMessageBox
        Dim I As Integer
        On Error GoTo L0
        I = TDBStock.Bookmark
        If MSG.Display(ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            I = TDBStock.Bookmark
            NbrP = NbrP - 1
            ' NbrP has already been decremented, so a pending grid edit is committed only when
            ' rows remain after the deletion.
            If NbrP <> 0 Then TDBStock.Update() ' Commit
            Y.Delete(1, I)
            If NbrP > 0 Then
                If I > 0 Then
                    TDBStock.Bookmark = I - 1
                Else
                    TDBStock.Bookmark = 0
                End If
            End If
            TDBStock.Refresh()
            Modify = True
            If NbrP = 0 Then
                CmndDelPap.Enabled = False
            End If
        End If
L0:
    End Sub

	''' <summary>
	''' The delete button follows whether anything is selected in lstInCC.
	''' </summary>
	Private Sub lstInCC_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInCC.SelectedIndexChanged
		
        If formLoaded Then
            If lstInCC.SelectedIndex = -1 Then
                cmdDelCC.Enabled = False
            Else
                cmdDelCC.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the check state of the first entry is read. When it is unchecked and both contract
    ''' customer lists are empty, LoadListCC fills them; when it is checked, both lists are emptied,
    ''' so OK then links no contract customers from them.
    ''' </summary>
    Private Sub lstInExpCC_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInExpCC.SelectedValueChanged
        If formLoaded Then
            If lstInExpCC.GetItemCheckState(0) = CheckState.Unchecked Then
                If LstOutCC.Items.Count = 0 And lstInCC.Items.Count = 0 Then
                    LoadListCC()
                End If
            Else
                LstOutCC.Items.Clear()
                lstInCC.Items.Clear()
            End If
            UpdateContextLockContractCustomer()
            Modify = True
        End If
    End Sub
    ''' <summary>
    ''' Drops the selection when focus leaves the list; the check states are kept.
    ''' </summary>
    Private Sub lstInExpCC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInExpCC.Leave

        lstInExpCC.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' A double-click reuses the Add button's move logic.
    ''' </summary>
    Private Sub lstoutCC_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstOutCC.DoubleClick
        If LstOutCC.SelectedIndex <> -1 Then
            cmdAddCC.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' A double-click reuses the Delete button's move logic.
    ''' </summary>
    Private Sub lstinCC_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInCC.DoubleClick
        If lstInCC.SelectedIndex <> -1 Then
            cmdDelCC.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Highlights, in all six in and out lists, the items whose Suffix equals the company code at
    ''' the start of the chosen lstInExp row. Choosing the same row twice in a row first disables
    ''' all six move buttons. Each SetSelected call can raise that list's own SelectedIndexChanged
    ''' handler, which sets its Add or Delete button from the resulting selection.
    ''' </summary>
    Private Sub lstInExp_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInExp.SelectedIndexChanged
		Dim s As GBasic.GItem
		Dim sCode As String = Nothing
		Dim sItem As String
		Dim sSuffix As String
		
	
        If SellstInExp = lstInExp.SelectedIndex Then
			cmdAddCC.Enabled = False
			cmdAddPG.Enabled = False
			cmdAddG.Enabled = False
			CmdDelPG.Enabled = False
			cmdDelG.Enabled = False
			cmdDelCC.Enabled = False
		End If
		SellstInExp = lstInExp.SelectedIndex
		' sCode keeps Nothing when the row text is empty, and then no item matches.
		TextlstCompany(lstInExp, lstInExp.SelectedIndex, sCode)
		
		For i As Integer = 0 To lstInG.Items.Count - 1 Step 1
			s = lstInG.Items.Item(i)
			sSuffix = s.Suffix
			sItem = s.Code
			If sSuffix = sCode Then
				lstInG.SetSelected(i, True)
			Else
				lstInG.SetSelected(i, False)
			End If
		Next i
		
		lstInG.Refresh()
		
		For i As Integer = 0 To lstOutG.Items.Count - 1 Step 1
			s = lstOutG.Items.Item(i)
			sSuffix = s.Suffix
			sItem = s.Code
			If sSuffix = sCode Then
				lstOutG.SetSelected(i, True)
			Else
				lstOutG.SetSelected(i, False)
			End If
		Next i
		lstOutG.Refresh()
		
		For i As Integer = 0 To lstInPG.Items.Count - 1 Step 1
			s = lstInPG.Items.Item(i)
			sSuffix = s.Suffix
			sItem = s.Code
			If sSuffix = sCode Then
				lstInPG.SetSelected(i, True)
			Else
				lstInPG.SetSelected(i, False)
			End If
		Next i
		
		lstInPG.Refresh()
		
		For i As Integer = 0 To lstOutPG.Items.Count - 1 Step 1
			s = lstOutPG.Items.Item(i)
			sSuffix = s.Suffix
			sItem = s.Code
			If sSuffix = sCode Then
				lstOutPG.SetSelected(i, True)
			Else
				lstOutPG.SetSelected(i, False)
			End If
		Next i
		
		lstOutPG.Refresh()
		
		For i As Integer = 0 To lstInCC.Items.Count - 1 Step 1
			s = lstInCC.Items.Item(i)
			sSuffix = s.Suffix
			sItem = s.Code
			If sSuffix = sCode Then
				lstInCC.SetSelected(i, True)
			Else
				lstInCC.SetSelected(i, False)
			End If
		Next i
		
		lstInCC.Refresh()
		
		For i As Integer = 0 To LstOutCC.Items.Count - 1 Step 1
			s = LstOutCC.Items.Item(i)
			sSuffix = s.Suffix
			sItem = s.Code
			If sSuffix = sCode Then
				LstOutCC.SetSelected(i, True)
			Else
				LstOutCC.SetSelected(i, False)
			End If
		Next i
		
        LstOutCC.Refresh()

    End Sub

    ''' <summary>
    ''' The add button follows whether anything is selected in LstOutCC.
    ''' </summary>
    Private Sub LstOutCC_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstOutCC.SelectedIndexChanged
        If formLoaded Then
            If LstOutCC.SelectedIndex = -1 Then
                cmdAddCC.Enabled = False
            Else
                cmdAddCC.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same enable rule for the price group add button.
    ''' </summary>
    Private Sub lstOutpg_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOutPG.SelectedIndexChanged
        If formLoaded Then
            If lstOutPG.SelectedIndex = -1 Then
                cmdAddPG.Enabled = False
            Else
                cmdAddPG.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same enable rule for the price group delete button.
    ''' </summary>
    Private Sub lstInpg_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInPG.SelectedIndexChanged
        If formLoaded Then
            If lstInPG.SelectedIndex = -1 Then
                CmdDelPG.Enabled = False
            Else
                CmdDelPG.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click reuses the Add button's move logic.
    ''' </summary>
    Private Sub lstOutpg_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOutPG.DoubleClick
        If lstOutPG.SelectedIndex <> -1 Then
            cmdAddPG.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' A double-click reuses the Delete button's move logic.
    ''' </summary>
    Private Sub lstInpg_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInPG.DoubleClick
        If lstInPG.SelectedIndex <> -1 Then
            CmdDelPG.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Same enable rule for the group add button.
    ''' </summary>
    Private Sub lstOutg_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOutG.SelectedIndexChanged
        If formLoaded Then
            If lstOutG.SelectedIndex = -1 Then
                cmdAddG.Enabled = False
            Else
                cmdAddG.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same enable rule for the group delete button.
    ''' </summary>
    Private Sub lstIng_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInG.SelectedIndexChanged
        If formLoaded Then
            If lstInG.SelectedIndex = -1 Then
                cmdDelG.Enabled = False
            Else
                cmdDelG.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double-click reuses the Add button's move logic.
    ''' </summary>
    Private Sub lstOutg_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOutG.DoubleClick
        If lstOutG.SelectedIndex <> -1 Then
            cmdAddG.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' A double-click reuses the Delete button's move logic.
    ''' </summary>
    Private Sub lstIng_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstInG.DoubleClick
        If lstInG.SelectedIndex <> -1 Then
            cmdDelG.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Closing runs the Closing handler, which asks for confirmation when there are unsaved edits.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rep holds the result of the database calls and StRowOK the result of the stock row checks.
    ''' With Modify False both stay True, so EndTransaction(True) runs and the form closes without
    ''' writing. Otherwise each step runs only while Rep is True, and the first failure skips the
    ''' rest.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Err_Renamed As New GUI.GErrorMessage
        Dim PriceGroupCode As New GBasic.GBString
        Dim CompanyCode As New GBasic.GBString
        Dim pg As GData.GPriceGroup
        Dim cs As GData.GContractCustomer
        Dim gr As GData.GGroup
        Dim NbrCct As New GBasic.GCollectionBoolean
        Dim Rep As Boolean
        Dim StRowOK As Boolean
        Rep = True
        StRowOK = True
        ' Commits any grid cell still being edited before Y is read by the stock checks.
        TDBStock.Update()
        If Modify Then
            Cursor = Cursors.WaitCursor
            ' Modify is true
            CashDeskModel.Label.Value = mskLabel.Text
            CashDeskModel.Password.Value = mskPassword.Text

            ' An empty account selection clears both account fields; otherwise the account is tied
            ' to the current company.
            If GComboAccount.BoundText <> "" Then
                CashDeskModel.Account_CompanyCode.Value = UI.Company.Code.Value
                CashDeskModel.Account_Code.Value = GComboAccount.BoundText
            Else
                CashDeskModel.Account_CompanyCode.Value = ""
                CashDeskModel.Account_Code.Value = ""
            End If

            ' Likewise for the calendar, whose type is set to activity or to none together with
            ' the code.
            If GComboAct.BoundText <> "" Then
                CashDeskModel.Calendar_CompanyCode.Value = UI.Company.Code.Value
                CashDeskModel.Calendar_Code.Value = GComboAct.BoundText
                CashDeskModel.Calendar_Type.Value = CInt(GData.GDeclaration.ECalendarType.ECATActivity)
            Else
                CashDeskModel.Calendar_CompanyCode.Value = ""
                CashDeskModel.Calendar_Code.Value = ""
                CashDeskModel.Calendar_Type.Value = CInt(GData.GDeclaration.ECalendarType.ECATNone)
            End If

            If chkValid.CheckState = CheckState.Checked Then
                CashDeskModel.Valid.Value = True
            Else
                CashDeskModel.Valid.Value = False
            End If

            If ChkGeographic.CheckState = System.Windows.Forms.CheckState.Checked Then
                CashDeskModel.Geographic.Value = True
            Else
                CashDeskModel.Geographic.Value = False
            End If

            CashDeskModel.LockContractCustomer.Value = (chkLockContractCustomer.CheckState = System.Windows.Forms.CheckState.Checked)

            ' Update, DeleteAllLink and every Link call pass False and run inside this
            ' transaction. EndTransaction receives the combined outcome.
            GDataGDGlobal_definst.GD.BeginTransaction()
            Rep = CashDeskModel.Update(False)

            ' All links are deleted first, so the lists on screen become the complete set of
            ' links; an item left out of an in list is unlinked.
            If Rep Then Rep = CashDeskModel.DeleteAllLink(False)
            If Rep Then
                ' Done on group of customers
                Dim vItemIndex As Integer = 0
                ' Pairs the n-th configured company with the n-th entry of lstInExpCC. An
                ' unchecked entry links the company with True, which is the value Load reads from
                ' SaleContractCustomer as unchecked. NbrCct records that value per company code
                ' for the contract customer step.
                For Each ConfigCompanyCode As GBasic.GBString In UI.Company.ConfigCompanys
                    Dim IsExcludedCompany As Boolean
                    If Not lstInExpCC.GetItemChecked(vItemIndex) Then
                        IsExcludedCompany = True
                    Else
                        IsExcludedCompany = False
                    End If
                    NbrCct.Add(IsExcludedCompany, ConfigCompanyCode.Value)
                    Dim comp As New GData.GCompany
                    Rep = GDataGDGlobal_definst.GD.FindCompany(ConfigCompanyCode, comp)
                    If Rep Then Rep = CashDeskModel.LinkCompany(comp, New GBasic.GBBoolean(IsExcludedCompany), False)
                    If Not Rep Then Exit For
                    vItemIndex = vItemIndex + 1
                Next


            End If

            If Rep Then
                ' Contract customers are linked only for companies whose NbrCct value is True,
                ' looked up by the item's Suffix. The item's Suffix and Code are passed to
                ' FindContractCustomer in that order.
                For Each ListItem As GBasic.GItem In lstInCC.Items
                    Dim PriceGroupCodeSuffix As String = ListItem.Suffix
                    Dim Code As String = ListItem.Code
                    CompanyCode.Value = Code
                    PriceGroupCode.Value = PriceGroupCodeSuffix

                    If NbrCct.Item(PriceGroupCodeSuffix) Then
                        cs = New GData.GContractCustomer
                        Rep = GDataGDGlobal_definst.GD.FindContractCustomer(PriceGroupCode, CompanyCode, cs)
                        If Rep Then Rep = CashDeskModel.LinkContractCustomer(cs, False)
                        cs = Nothing
                    End If
                    If Not Rep Then Exit For
                Next
            End If

            If Rep Then
                ' Each included price group is looked up by the item's Suffix and Code and linked;
                ' a lookup or link failure stops the loop.
                For Each ListItem As GBasic.GItem In lstInPG.Items
                    Dim PriceGroupCodeSuffix As String = ListItem.Suffix
                    Dim Code As String = ListItem.Code
                    CompanyCode.Value = Code
                    PriceGroupCode.Value = PriceGroupCodeSuffix

                    pg = New GData.GPriceGroup
                    Rep = GDataGDGlobal_definst.GD.FindPriceGroup(PriceGroupCode, CompanyCode, pg)
                    If Rep Then Rep = CashDeskModel.LinkPriceGroup(pg, False)

                    If Not Rep Then Exit For
                Next
            End If

            If Rep Then
                ' Groups are looked up with the tariff group type, the same type LoadListG offers
                ' in its out list.
                For Each ListItem As GBasic.GItem In lstInG.Items
                    Dim PriceGroupCodeSuffix As String = ListItem.Suffix
                    Dim Code As String = ListItem.Code
                    CompanyCode.Value = Code
                    PriceGroupCode.Value = PriceGroupCodeSuffix
                    gr = New GData.GGroup
                    ' Find the principal Group to link to
                    Rep = GDataGDGlobal_definst.GD.FindGroup(PriceGroupCode, GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCTARIF), CompanyCode, gr)
                    If Rep Then Rep = CashDeskModel.LinkGroup(gr, False)

                    If Not Rep Then Exit For
                Next
            End If
            ' Stock rows are linked only for geographic models, one by one. The loop stops at the
            ' first row that fails a database call or a validation.
            If Rep And ChkGeographic.CheckState = System.Windows.Forms.CheckState.Checked Then
                Dim I As Short
                For I = 0 To NbrP - 1 Step 1
                    Rep = ControlPaperStock(I, StRowOK)
                    If Not (Rep And StRowOK) Then Exit For
                Next I
            End If
            Cursor = Cursors.Default
        End If

        ' When a stock row failed validation, ControlPaperStock has already shown its message, so
        ' the database error is shown only when StRowOK is True; in both failure cases the form
        ' stays open.
        GDataGDGlobal_definst.GD.EndTransaction(Rep And StRowOK)
        If Rep And StRowOK Then
            Modify = False
            Me.Close()
        Else
            If StRowOK Then Err_Renamed.Display(GDataGDGlobal_definst.GD.Error)
        End If

    End Sub

    ''' <summary>
    ''' Validates stock row StRow, completes missing numbers, checks for overlapping number ranges,
    ''' links the paper and tests the result. LinkOK returns whether the row passed validation, and
    ''' the return value reports the database calls. A row with no paper code, or whose paper is not
    ''' found, fails validation.
    ''' </summary>
    Private Function ControlPaperStock(ByRef StRow As Short, ByRef LinkOK As Boolean) As Boolean
        Dim Collect_Renamed As New GBasic.GBDate
        Dim Paper As New GData.GPaper
        Dim OK As Boolean
        Dim Code As New GBasic.GBString
        Dim SQLQuery As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim Err_Renamed As New GUI.GErrorMessage
        Dim Protection As Integer

        LinkOK = False
        TDBStock.Bookmark = StRow
        If Y.Value(StRow, CPAP) <> "" Then
            ' A missing or non-date stock date is replaced by the current time.
            If IsDate(Y.Value(StRow, CSTDA)) Then
                Collect_Renamed.Value = CDate(Y.Value(StRow, CSTDA))
            Else
                Collect_Renamed.Value = Now
            End If
            Code.Value = CStr(Y.Value(StRow, CPAP))

            OK = GDataGDGlobal_definst.GD.FindPaper(UI.Company.Code, Code, Paper)
            If OK Then
                ' For sequential paper, quantity and numbers must agree. Start 100 and end 149
                ' require quantity 50. Start 100 and quantity 50 with no end fill in end 149.
                ' Start 100 and end 149 with no quantity fill in 50. A missing start, or a missing
                ' end when the quantity is also missing, fails.
                If Paper.SequentialPaper.Value Then
                    If Y.Value(StRow, CQTY) <> "" Then
                        If Y.Value(StRow, CSTNUM) <> "" Then
                            If Y.Value(StRow, CENNUM) <> "" Then
                                If (CInt(Y.Value(StRow, CENNUM)) - CInt(Y.Value(StRow, CSTNUM)) + 1) = CInt(Y.Value(StRow, CQTY)) Then
                                    LinkOK = True
                                Else
                                    LinkOK = False
                                End If
                            Else
                                Y.Value(StRow, CENNUM) = CStr(CInt(Y.Value(StRow, CSTNUM)) - 1 + CInt(Y.Value(StRow, CQTY)))
                                LinkOK = True
                            End If
                        Else
                            LinkOK = False
                        End If
                    Else
                        If Y.Value(StRow, CSTNUM) <> "" Then
                            If Y.Value(StRow, CENNUM) <> "" Then
                                Y.Value(StRow, CQTY) = CStr(CInt(Y.Value(StRow, CENNUM)) - CInt(Y.Value(StRow, CSTNUM)) + 1)
                                LinkOK = True
                            Else
                                LinkOK = False
                            End If
                        Else
                            LinkOK = False
                        End If
                    End If
                Else
                    ' Non-sequential paper only needs a quantity; its start and end numbers are
                    ' stored as "0".
                    If Y.Value(StRow, CQTY) <> "" Then
                        Y.Value(StRow, CENNUM) = "0"
                        Y.Value(StRow, CSTNUM) = "0"
                        LinkOK = True
                    Else
                        LinkOK = False
                    End If
                End If
            End If

        End If
        ' A rejected row has its number and quantity cells blanked in both Y and the grid, so the
        ' user must re-enter them.
        If Not LinkOK Then
            GUI.GErrorMessage.DisplaySingleMessage(e1 & " (" & Paper.Label.Value & ")")
            Y.Value(StRow, CSTNUM) = ""
            TDBStock.Columns(CSTNUM).Value = ""
            Y.Value(StRow, CENNUM) = ""
            TDBStock.Columns(CENNUM).Value = ""
            Y.Value(StRow, CQTY) = ""
            TDBStock.Columns(CQTY).Value = ""
            TDBStock.Refresh()

        End If

        ' Counts stored CashDeskModelPaper rows with the same paper code, for any cash desk model,
        ' whose range meets the new start to end range. The four OR branches cover a stored start
        ' inside, a stored range inside, a stored range around, and a stored end inside. For
        ' example, stored 100 to 199 meets new 150 to 250 through its end. Protection receives the
        ' row count, and a count above zero rejects the row.
        If LinkOK Then
            If Paper.SequentialPaper.Value Then
                ' searchForOverlapStocks from other CashDeskModel
                SQLQuery = "SELECT StartNum FROM CashDeskModelPaper WHERE "
                SQLQuery = SQLQuery & "Paper_Code " & Paper.Code.VBtoSQLEgal()
                SQLQuery = SQLQuery & " AND ((StartNum >=" & CInt(Y.Value(StRow, CSTNUM))
                SQLQuery = SQLQuery & " AND StartNum <=" & CInt(Y.Value(StRow, CENNUM))
                SQLQuery = SQLQuery & " ) OR (StartNum >=" & CInt(Y.Value(StRow, CSTNUM))
                SQLQuery = SQLQuery & " AND EndNum <=" & CInt(Y.Value(StRow, CENNUM))
                SQLQuery = SQLQuery & " ) OR (StartNum <=" & CInt(Y.Value(StRow, CSTNUM))
                SQLQuery = SQLQuery & " AND EndNum >=" & CInt(Y.Value(StRow, CENNUM))
                SQLQuery = SQLQuery & " ) OR (EndNum >=" & CInt(Y.Value(StRow, CSTNUM))
                SQLQuery = SQLQuery & " AND EndNum <=" & CInt(Y.Value(StRow, CENNUM))
                SQLQuery = SQLQuery & "))"
                OK = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RS, Protection)
                ' If the query itself fails, no overlap message is shown, and OK is reassigned by
                ' LinkPaper below.
                If OK Then
                    If Protection > 0 Then
                        GUI.GErrorMessage.DisplaySingleMessage(e3 & " (" & Paper.Label.Value & ")")
                        LinkOK = False
                    End If
                End If
            End If
        End If

        ' Y's number cells are converted with CInt here, so they must hold whole numbers by this
        ' point.
        If LinkOK Then
            ' Add or Update CashDeskModelPaper
            OK = CashDeskModel.LinkPaper(Collect_Renamed, CInt(Y.Value(StRow, CSTNUM)), CInt(Y.Value(StRow, CENNUM)), CInt(Y.Value(StRow, CQTY)), Paper, False)
        End If

        ' Runs a database test of the model's paper for the current company after linking; a
        ' failure shows e2 and blanks the row's numbers as above.
        If OK And LinkOK Then
            LinkOK = GDataGDGlobal_definst.GD.TestCashDeskModelPaper(UI.Company.Code, Paper, CashDeskModel, False)
            If Not LinkOK Then
                GUI.GErrorMessage.DisplaySingleMessage(e2 & " (" & Paper.Label.Value & ")")
                Y.Value(StRow, CSTNUM) = ""
                TDBStock.Columns(CSTNUM).Value = ""
                Y.Value(StRow, CENNUM) = ""
                TDBStock.Columns(CENNUM).Value = ""
                Y.Value(StRow, CQTY) = ""
                TDBStock.Columns(CQTY).Value = ""
                TDBStock.Refresh()
            End If
        End If

        ' Callers combine this with LinkOK, so a database failure and a rejected row both stop the
        ' save.
        ControlPaperStock = OK

    End Function

    ''' <summary>
    ''' Puts focus on the label each time the form is activated; any error from Focus is ignored.
    ''' </summary>
    Private Sub mdiCashDeskModel_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error Resume Next
        mskLabel.Focus()
    End Sub

    ''' <summary>
    ''' Registers the instance in mdiMainForm.MDIs under the current counter as text, then
    ''' increments the counter so the next instance gets another key. For example, counter 7 gives "
    ''' 7" from Str, which is trimmed to "7".
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        MDIKey = VB.Trim(Str(mdiMainForm.MDIKey))
        mdiMainForm.MDIs.Add(Me, MDIKey)
        mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1
    End Sub


    ''' <summary>
    ''' The MDI parent is assigned before Form_Initialize_Renamed registers the form with
    ''' mdiMainForm.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'This form is an MDI child.
        Me.MDIParent = mdiMainForm

        Form_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Order matters. Permissions and messages come first, then the combo sources, then the record
    ''' lookup, ownership, controls and lists. formLoaded and Modify are set only after all of
    ''' these, because several handlers set Modify while values are written into controls. Captions
    ''' and button states come last.
    ''' </summary>
    Private Sub mdiCashDeskModel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Result As Boolean
        AllowUpd = UI.Cashier.Allow("SGDCashDeskModelUpd")
        mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
        mdiMainForm.CenterMDI(Me)
        lblCodeValue.BackColor = System.Drawing.SystemColors.Control

        StCC = MMessage.FindMessage(81, 32) 'Static literal
        e1 = MMessage.FindMessage(81, 45) 'error paper max stock
        e2 = MMessage.FindMessage(81, 46) 'error paper max stock
        e3 = MMessage.FindMessage(81, 47) 'error paper max stock

        LoadCombo()
        Result = GDataGDGlobal_definst.GD.FindCashDeskModel(UI.Company.Code, CashDeskModelCode, CashDeskModel)


        If UI.Cashier.IsAdmin() Then
            IsOwner = True
        Else
            ' A non-administrator owns the record only when it has no external reference;
            ' otherwise the form is read-only through LoadMessage and UpdateContext.
            IsOwner = String.IsNullOrEmpty(CashDeskModel.ExternalRef.Value)
        End If

        ' When the record is not found, the fields and lists stay empty.
        If Result Then
            lblCodeValue.Text = CashDeskModel.Code.Value
            mskLabel.Text = CashDeskModel.Label.Value


            ' Users with update rights see the password in clear; others see it masked.
            If AllowUpd Then
                mskPassword.PasswordChar = ""
            Else
                mskPassword.PasswordChar = "*"
            End If

            mskPassword.Text = CashDeskModel.Password.Value

            ' Combos are only set when the model has a value, so an empty code leaves the combo
            ' unselected.
            If CashDeskModel.Account_Code.Value <> "" Then GComboAccount.BoundText = CashDeskModel.Account_Code.Value
            If CashDeskModel.Calendar_Code.Value <> "" Then GComboAct.BoundText = CashDeskModel.Calendar_Code.Value

            chkValid.CheckState = CType(IIf(CashDeskModel.Valid.Value, CheckState.Checked, CheckState.Unchecked), CheckState)
            
            AllowStock = UI.Cashier.Allow("SGDStock")
            If AllowStock Then
                LoadComboPaper()
                LoadStock()
                ' Selects the first stock row only when rows were loaded.
                If NbrP > 0 Then
                    TDBStock.Bookmark() = 0
                    TDBStock.Refresh()
                End If
                ' In new cash desk mode the geographic option is hidden and forced off, including
                ' on the model, so OK saves it as False.
                If GBasic.GGBasic.IsNewCashDesk Then
                    ChkGeographic.CheckState = System.Windows.Forms.CheckState.Unchecked
                    ChkGeographic.Visible = False
                    CashDeskModel.Geographic.Value = False
                Else
                    ChkGeographic.CheckState = CType(IIf(CashDeskModel.Geographic.Value, CheckState.Checked, CheckState.Unchecked), CheckState)
                End If
            End If
            ChkGeographic.Enabled = AllowStock
            ' The stock tab appears only when the cashier has stock rights and the model is
            ' geographic.
            TabStockVisible(AllowStock And CashDeskModel.Geographic.Value)

            chkLockContractCustomer.CheckState = CType(IIf(CashDeskModel.LockContractCustomer.Value, CheckState.Checked, CheckState.Unchecked), CheckState)

            ' LoadListCompany must run before LoadListCC, because LoadListCC reads the check
            ' states of lstInExpCC.
            LoadListCompany()
            LoadListPG()
            LoadListG()
            LoadListCC()


        End If

        lstInExpCC.SelectedIndex = -1
        lstInExp.BackColor = GUIGUIGlobal_definst.GU.GGrey
        lstInExpCC.BackColor = GUIGUIGlobal_definst.GU.GGrey
        SellstInExp = -1
        formLoaded = True
        Modify = False

        LoadMessage()
        UpdateContext()
        UpdateContextLockContractCustomer()

        Me.WindowState = FormWindowState.Maximized
        mdiMainForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' With unsaved edits and update rights, answering No cancels the close. Then the combo
    ''' connections are closed with errors ignored, and the MDI registration is removed. When
    ''' UI.ReturnList is set and IsOpen reports no other form of this type, the list form is shown.
    ''' </summary>
    Private Sub mdiCashDeskModel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim MSG As New GUI.GMessageBox
        Dim Reponse As Short

        If Modify And AllowUpd Then
            Reponse = MSG.Display(ETypeMessageBox.ETMBCancel)
            If Reponse = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        Cursor = Cursors.WaitCursor

        On Error Resume Next

        GComboAct.GConnectClose()
        GComboAccount.GConnectClose()
        On Error GoTo 0
        If mdiMainForm.MDIs.Contains(MDIKey) Then
            mdiMainForm.MDIs.Remove(MDIKey)
        End If
        Cursor = Cursors.Default
        If UI.ReturnList Then
            If Not mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                ShowFormList(GetType(frmCashDeskModelList))
            End If
        End If
    End Sub


    ''' <summary>
    ''' The title gets the read-only marker under the same conditions that keep cmdOK disabled in
    ''' UpdateContext. Grid captions are set for columns 1 to 5 only.
    ''' </summary>
    Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(81, 0) & " " & CashDeskModel.Code.Value
        If Not IsOwner Or Not AllowUpd Then
            Me.Text = Me.Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUReadOnly)
        End If
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
        fraId.Text = MMessage.FindMessage(81, 4)
        lblCode.Text = MMessage.FindMessage(81, 5)
        lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGULabel)
        _SSTab1_TabPage0.Text = MMessage.FindMessage(81, 7)
        _SSTab1_TabPage1.Text = MMessage.FindMessage(81, 9)
        _SSTab1_TabPage2.Text = MMessage.FindMessage(81, 34)
        lblAccount.Text = MMessage.FindMessage(81, 10)
        lblCalact.Text = MMessage.FindMessage(81, 11)
        chkValid.Text = MMessage.FindMessage(81, 12)
        fraValid.Text = MMessage.FindMessage(81, 13)
        cmdConfig.Text = MMessage.FindMessage(81, 33)
        lblInPG.Text = MMessage.FindMessage(81, 18)
        lblOutPG.Text = MMessage.FindMessage(81, 19)
        lblInG.Text = MMessage.FindMessage(81, 22)
        lblOutG.Text = MMessage.FindMessage(81, 23)
        lblExp.Text = MMessage.FindMessage(81, 26)
        lblPassword.Text = MMessage.FindMessage(81, 27)
        lblOutCC.Text = MMessage.FindMessage(81, 28)
        lblInCC.Text = MMessage.FindMessage(81, 29)
        ChkGeographic.Text = MMessage.FindMessage(81, 36)
        CmndAddPap.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUAdd)
        CmndDelPap.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
        TDBStock.Columns(1).Caption = MMessage.FindMessage(81, 40)
        TDBStock.Columns(2).Caption = MMessage.FindMessage(81, 41)
        TDBStock.Columns(3).Caption = MMessage.FindMessage(81, 42)
        TDBStock.Columns(4).Caption = MMessage.FindMessage(81, 43)
        TDBStock.Columns(5).Caption = MMessage.FindMessage(81, 44)

        ToolTip1.SetToolTip(cmdAddCC, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUAdd)))
        ToolTip1.SetToolTip(cmdDelCC, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))
        ToolTip1.SetToolTip(cmdAddPG, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUAdd)))
        ToolTip1.SetToolTip(CmdDelPG, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))
        ToolTip1.SetToolTip(cmdAddG, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUAdd)))
        ToolTip1.SetToolTip(cmdDelG, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))
        chkLockContractCustomer.Text = MMessage.FindMessage(81, 48)


    End Sub
    ''' <summary>
    ''' Points both bound combos at the database DSN with their SQL. The trimmed code is the bound
    ''' value and "code label" is the displayed text. Calendars are filtered on the current company
    ''' and TypeCalendar, and accounts on the current company.
    ''' </summary>
    Private Sub LoadCombo()
        'Load source strings
        Dim SQLQuery As String
        Dim TypeCalendar As Short
        TypeCalendar = 2
        SQLQuery = "SELECT ltrim(rtrim(Code)) as CalCode,Code+' '+Label As CodeLabel"
        SQLQuery = SQLQuery & " FROM Calendar"
        SQLQuery = SQLQuery & " WHERE CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND Type=" & TypeCalendar
        SQLQuery = SQLQuery & " ORDER BY Code,Label"

        GComboAct.DSN = GDataGDGlobal_definst.GD.DSN
        GComboAct.SQL = SQLQuery
        GComboAct.BoundColumn = "CalCode"
        GComboAct.ListField = "CodeLabel"

        SQLQuery = "SELECT ltrim(rtrim(Code)) as ACode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) As CodeLabel"
        SQLQuery = SQLQuery & " FROM Account"
        SQLQuery = SQLQuery & " WHERE CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " ORDER BY Code,Label"

        GComboAccount.DSN = GDataGDGlobal_definst.GD.DSN
        GComboAccount.SQL = SQLQuery
        GComboAccount.BoundColumn = "ACode"
        GComboAccount.ListField = "CodeLabel"

    End Sub
    ''' <summary>
    ''' OK requires update rights, a non-blank label and ownership; the label test goes through
    ''' GU.IsFieldValid with lblLabel. The configuration button is hidden in new cash desk mode and
    ''' enabled by its own permission.
    ''' </summary>
    Private Sub UpdateContext()
        Dim EnabledControl As Boolean
        EnabledControl = AllowUpd
        EnabledControl = EnabledControl And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        cmdOK.Enabled = EnabledControl And IsOwner

        cmdConfig.Visible = Not GBasic.GGBasic.IsNewCashDesk
        cmdConfig.Enabled = UI.Cashier.Allow("SSCashDeskModelConfigurationUpd")
    End Sub
    ''' <summary>
    ''' The lock option only makes sense with at least one included contract customer; emptying
    ''' lstInCC also unchecks it.
    ''' </summary>
    Private Sub UpdateContextLockContractCustomer()

        If Me.lstInCC.Items.Count = 0 Then
            Me.chkLockContractCustomer.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        chkLockContractCustomer.Enabled = Me.lstInCC.Items.Count > 0
    End Sub
    ''' <summary>
    ''' Marks Modify without testing formLoaded; Load clears Modify after setting the combo.
    ''' </summary>
    Private Sub GComboAccount_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboAccount.Change

        Modify = True
    End Sub
    ''' <summary>
    ''' Same as the account combo: Load clears Modify afterwards.
    ''' </summary>
    Private Sub GComboAct_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboAct.Change
        Modify = True
    End Sub
    ''' <summary>
    ''' The OK button is re-evaluated on every label change, including during load.
    ''' </summary>
    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change

        If formLoaded Then
            Modify = True
        End If
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Fills lstInExp and lstInExpCC at matching indices. The companies already linked to this
    ''' model come first, each entry checked when its SaleContractCustomer flag is False. The
    ''' configured companies not yet linked follow. Each row's text is split at its first space into
    ''' the code and the rest, and Formatlst rebuilds the display text.
    ''' </summary>
    Private Sub LoadListCompany()
        Dim CodeLabel, CodeSQL As String
        Dim c1, c2 As Integer
        Dim nr, ncd, Nb As Short
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RSC As GBasic.GMDBResultSet = Nothing
        Dim Res As Boolean
        Dim CodeCom, Lab As String
        Dim ser As GBasic.GBBoolean

        ser = New GBasic.GBBoolean

        CodeLabel = "SELECT ltrim(rtrim(Company.Code))+ ' ' + ltrim(rtrim(Company.Name))  As CodeLabel, SaleContractCustomer"
        CodeLabel = CodeLabel & " FROM Company,CashDeskModelCompany"
        CodeLabel = CodeLabel & " WHERE CashDeskModelCompany.CashDeskModel_CompanyCode" & UI.Company.Code.VBtoSQLEgal
        CodeLabel = CodeLabel & " AND CashDeskModelCompany.CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
        CodeLabel = CodeLabel & " AND CashDeskModelCompany.Company_Code=Company.Code"
        CodeLabel = CodeLabel & " ORDER BY Company.Code,Company.Name"
        Res = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(CodeLabel, RS, c1)

        CodeSQL = "SELECT ltrim(rtrim(Company.Code))+ ' ' + ltrim(rtrim(Company.Name)) As CodeLabel"
        CodeSQL = CodeSQL & " FROM Company"
        CodeSQL = CodeSQL & " WHERE NOT EXISTS (SELECT CashDeskModelCompany.Company_Code from CashDeskModelCompany"
        CodeSQL = CodeSQL & " WHERE CashDeskModelCompany.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal
        CodeSQL = CodeSQL & " AND CashDeskModelCompany.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal
        CodeSQL = CodeSQL & " AND CashDeskModelCompany.Company_Code=Company.Code) "
        CodeSQL = CodeSQL & " AND Company.Code " & UI.Company.ConfigCodeToSQLEgal(True)
        CodeSQL = CodeSQL & " ORDER BY Company.Code,Company.Name"
        Res = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(CodeSQL, RSC, c2)
        For nr = 0 To c1 - 1 Step 1
            CodeLabel = RS.rdoColumns("CodeLabel").Value
            Nb = Microsoft.VisualBasic.InStr(CodeLabel, " ")
            CodeCom = VB.Left(CodeLabel, Nb - 1)
            ' Mid from the space position keeps the leading space in front of the label.
            Lab = VB.Mid(CodeLabel, Nb)
            CodeLabel = Formatlst(CodeCom, Lab)
            lstInExp.Items.Insert(nr, CodeLabel)
            lstInExpCC.Items.Insert(nr, StCC & " (" & CodeCom & ")")
            ser.Value = CBool(RS.rdoColumns("SaleContractCustomer").Value)
            If ser.Value Then
                lstInExpCC.SetItemChecked(nr, False)
            Else
                lstInExpCC.SetItemChecked(nr, True)
            End If

            RS.MoveNext()
        Next

        For ncd = 0 To c2 - 1 Step 1
            CodeLabel = RSC.rdoColumns("CodeLabel").Value
            Nb = Microsoft.VisualBasic.InStr(CodeLabel, " ")
            CodeCom = VB.Left(CodeLabel, Nb - 1)
            Lab = VB.Mid(CodeLabel, Nb)
            CodeLabel = Formatlst(CodeCom, Lab)
            lstInExp.Items.Insert(nr + ncd, CodeLabel)
            lstInExpCC.Items.Insert(nr + ncd, StCC & " (" & CodeCom & ")")
            lstInExpCC.SetItemChecked(nr, False)
            RSC.MoveNext()
        Next

    End Sub
    ''' <summary>
    ''' Builds a list item from company code, code and display text. With other config suppliers the
    ''' text is "code-company" padded to 9, e.g. "A1-C01" plus three spaces, then the label.
    ''' Otherwise the code is padded to 5, then a space and the label. PadRight never truncates, so
    ''' longer codes push the label right.
    ''' </summary>
    Private Function MakeItem(ByVal companyCode As String, ByVal code As String, ByVal label As String) As GBasic.GItem
        Dim labelCode As String
        If UI.Company.IsOtherConfigSuppliers() Then
            Dim SepIfExternal As Integer = 9
            labelCode = (code.Trim() & "-" & companyCode.Trim()).PadRight(SepIfExternal) & label
        Else
            labelCode = code.PadRight(5) & " " & label
        End If
        Return New GBasic.GItem(code, companyCode, labelCode)
    End Function
    ''' <summary>
    ''' The in list holds the price groups linked to this model. The out list holds price groups of
    ''' companies linked to the model that are not yet linked to it, excluding GD.ReservedPriceGroup
    ''' through VBtoSQLDiff. Both are read from the database, so a company added to the model in
    ''' this session adds no out items until it is saved.
    ''' </summary>
    Private Sub LoadListPG()
        Dim SQLQuery As String
        Dim Rows As Integer
        Dim RS As GBasic.GMDBResultSet = Nothing


        Dim RSOut As GBasic.GMDBResultSet = Nothing
        Dim Nbrs As Integer


        SQLQuery = " Select PriceGroup.CompanyCode, PriceGroup.Code, PriceGroup.Label"
        SQLQuery = SQLQuery & " from PriceGroup,CashDeskModelPriceGroup "
        SQLQuery = SQLQuery & " where CashDeskModelPriceGroup.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelPriceGroup.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelPriceGroup.PriceGroup_CompanyCode=PriceGroup.CompanyCode "
        SQLQuery = SQLQuery & " and CashDeskModelPriceGroup.PriceGroup_Code=PriceGroup.Code "
        SQLQuery = SQLQuery & " order by PriceGroup.CompanyCode,PriceGroup.Code "

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RS, Rows)

        While Not RS.EOF
            Dim CompanyCode As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("CompanyCode").Value)
            Dim Code As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Code").Value)
            Dim Label As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Label").Value)
            lstInPG.Items.Add(MakeItem(CompanyCode, Code, Label))
            RS.MoveNext()
        End While


        SQLQuery = " Select PriceGroup.CompanyCode, PriceGroup.Code, PriceGroup.Label"
        SQLQuery = SQLQuery & " from CashDeskModelCompany,PriceGroup "
        SQLQuery = SQLQuery & " where not exists  ( Select CashDeskModelPriceGroup.PriceGroup_CompanyCode,CashDeskModelPriceGroup.PriceGroup_Code from CashDeskModelPriceGroup "
        SQLQuery = SQLQuery & " where CashDeskModelPriceGroup.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelPriceGroup.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelPriceGroup.PriceGroup_CompanyCode=PriceGroup.CompanyCode "
        SQLQuery = SQLQuery & " and CashDeskModelPriceGroup.PriceGroup_Code=PriceGroup.Code) "
        SQLQuery = SQLQuery & " and PriceGroup.CompanyCode=CashDeskModelCompany.Company_Code "
        SQLQuery = SQLQuery & " and CashDeskModelCompany.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelCompany.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and PriceGroup.Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff()
        SQLQuery = SQLQuery & " order by PriceGroup.CompanyCode,PriceGroup.Code "

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RSOut, Nbrs)

        While Not RSOut.EOF
            Dim CompanyCode As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("CompanyCode").Value)
            Dim Code As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("Code").Value)
            Dim Label As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("Label").Value)
            lstOutPG.Items.Add(MakeItem(CompanyCode, Code, Label))
            RSOut.MoveNext()
        End While

    End Sub
    ''' <summary>
    ''' The in list holds the stored contract customer links. The sort comes from the B2B customer
    ''' presentation settings: by company and then code and name, by name, or by name and code, or
    ''' else by the SortOrder column.
    ''' </summary>
    Private Sub LoadListCC()
        Dim SQLQuery As String
        Dim Rows As Integer
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim RSOut As GBasic.GMDBResultSet = Nothing

        Dim Presentation As New GData.GDataPresentation
        Presentation.Find(UI.Company.Code.Value, EDataType.EDTB2BCustomer)
        Dim Nbrs As Integer
        Dim orderByClause As String
        orderByClause = " ORDER BY ContractCustomer.CompanyCode,"
        If Presentation.SortOrder = ESortOrder.ESORepresentation Then
            Select Case Presentation.Representation
                Case ERepresentation.ERCodeName
                    orderByClause = orderByClause & " ContractCustomer.Code, ContractCustomer.Name"
                Case ERepresentation.ERNameCode
                    orderByClause = orderByClause & " ContractCustomer.Name"
                Case ERepresentation.ERName
                    orderByClause = orderByClause & " ContractCustomer.Name, ContractCustomer.Code"
            End Select
        Else
            orderByClause = " ORDER BY ContractCustomer.SortOrder"
        End If

        SQLQuery = " SELECT ContractCustomer.CompanyCode, ContractCustomer.Code, ContractCustomer.Name"
        SQLQuery = SQLQuery & " FROM ContractCustomer,CashDeskModelContractCustomer "
        SQLQuery = SQLQuery & " WHERE CashDeskModelContractCustomer.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND CashDeskModelContractCustomer.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND CashDeskModelContractCustomer.ContractCustomer_CompanyCode=ContractCustomer.CompanyCode "
        SQLQuery = SQLQuery & " AND CashDeskModelContractCustomer.ContractCustomer_Code=ContractCustomer.Code "
        SQLQuery = SQLQuery & orderByClause

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RS, Rows)

        While Not RS.EOF
            Dim CompanyCode As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("CompanyCode").Value)
            Dim Code As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Code").Value)
            Dim Name As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Name").Value)
            lstInCC.Items.Add(MakeItem(CompanyCode, Code, Name))
            RS.MoveNext()
        End While

        ' if all CompanyCode is selected then code is by this CompanyCode exclusion
        Dim SQLSplit As String
        Dim CompanySelected As Boolean

        CompanySelected = False
        Dim k As Short
        k = 0

        SQLSplit = String.Empty
        SQLSplit = " NOT IN ("
        For Each cdd As GBasic.GBString In UI.Company.ConfigCompanys
            If lstInExpCC.GetItemChecked(k) Then
                If CompanySelected Then SQLSplit = SQLSplit & ","
                CompanySelected = True
                SQLSplit = SQLSplit & cdd.VBtoSQL()
            End If
            k = k + 1
        Next
        SQLSplit = SQLSplit & ")"
        ' out CC Load
        LstOutCC.Items.Clear()
        SQLQuery = " SELECT ContractCustomer.CompanyCode, ContractCustomer.Code, ContractCustomer.Name"
        SQLQuery = SQLQuery & " FROM CashDeskModelCompany,ContractCustomer "
        SQLQuery = SQLQuery & " WHERE NOT EXISTS ( SELECT CashDeskModelContractCustomer.ContractCustomer_CompanyCode,CashDeskModelContractCustomer.ContractCustomer_Code FROM CashDeskModelContractCustomer "
        SQLQuery = SQLQuery & " WHERE CashDeskModelContractCustomer.CashDeskModel_CompanyCode "
        ' The company filter is applied both inside the NOT EXISTS subquery and to the
        ' CashDeskModelCompany join.
        If CompanySelected Then
            SQLQuery = SQLQuery & SQLSplit
        Else
            SQLQuery = SQLQuery & UI.Company.Code.VBtoSQLEgal()
        End If
        SQLQuery = SQLQuery & " AND CashDeskModelContractCustomer.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " AND CashDeskModelContractCustomer.ContractCustomer_CompanyCode=ContractCustomer.CompanyCode "
        SQLQuery = SQLQuery & " AND CashDeskModelContractCustomer.ContractCustomer_Code=ContractCustomer.Code) "
        SQLQuery = SQLQuery & " AND ContractCustomer.CompanyCode=CashDeskModelCompany.Company_Code "
        SQLQuery = SQLQuery & " AND CashDeskModelCompany.CashDeskModel_CompanyCode "

        If CompanySelected Then
            SQLQuery = SQLQuery & SQLSplit
        Else
            SQLQuery = SQLQuery & UI.Company.Code.VBtoSQLEgal()
        End If
        SQLQuery = SQLQuery & " AND CashDeskModelCompany.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & orderByClause

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RSOut, Nbrs)

        While Not RSOut.EOF
            Dim CompanyCode As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("CompanyCode").Value)
            Dim Code As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("Code").Value)
            Dim Name As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("Name").Value)
            LstOutCC.Items.Add(MakeItem(CompanyCode, Code, Name))

            RSOut.MoveNext()
        End While

    End Sub

    ''' <summary>
    ''' The in list holds the groups linked to this model, of any group type. The out list holds
    ''' groups of companies linked to the model that are not yet linked and have the tariff group
    ''' type.
    ''' </summary>
    Private Sub LoadListG()
        Dim SQLQuery As String
        Dim Rows As Integer
        Dim RS As GBasic.GMDBResultSet = Nothing

        Dim RSOut As GBasic.GMDBResultSet = Nothing
        Dim Nbrs As Integer

        SQLQuery = "SELECT TGroup.CompanyCode, TGroup.Code, TGroup.Label"
        SQLQuery = SQLQuery & " from TGroup,CashDeskModelGroup "
        SQLQuery = SQLQuery & " where CashDeskModelGroup.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelGroup.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelGroup.Group_CompanyCode=TGroup.CompanyCode "
        SQLQuery = SQLQuery & " and CashDeskModelGroup.Group_Type=TGroup.GroupType_Code "
        SQLQuery = SQLQuery & " and CashDeskModelGroup.Group_Code=TGroup.Code "
        SQLQuery = SQLQuery & " order by TGroup.CompanyCode,TGroup.Code "
        
        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RS, Rows)

        While Not RS.EOF
            Dim CompanyCode As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("CompanyCode").Value)
            Dim Code As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Code").Value)
            Dim Label As String = GBasic.GBString.ConvertFromSQL(RS.rdoColumns("Label").Value)
            lstInG.Items.Add(MakeItem(CompanyCode, Code, Label))
            RS.MoveNext()
        End While

        SQLQuery = "SELECT TGroup.CompanyCode, TGroup.Code, TGroup.Label"
        SQLQuery = SQLQuery & " from CashDeskModelCompany,TGroup "
        SQLQuery = SQLQuery & " where not exists  ( Select CashDeskModelGroup.Group_CompanyCode,CashDeskModelGroup.Group_Type,CashDeskModelGroup.Group_Code from CashDeskModelGroup "
        SQLQuery = SQLQuery & " where CashDeskModelGroup.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelGroup.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelGroup.Group_CompanyCode=TGroup.CompanyCode "
        SQLQuery = SQLQuery & " and CashDeskModelGroup.Group_Type=TGroup.GroupType_Code "
        SQLQuery = SQLQuery & " and CashDeskModelGroup.Group_Code=TGroup.Code) "
        SQLQuery = SQLQuery & " and TGroup.CompanyCode=CashDeskModelCompany.Company_Code "
        SQLQuery = SQLQuery & " and CashDeskModelCompany.CashDeskModel_CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and CashDeskModelCompany.CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        SQLQuery = SQLQuery & " and TGroup.GroupType_Code " & GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCTARIF).VBtoSQLEgal()
        SQLQuery = SQLQuery & " order by TGroup.CompanyCode,TGroup.Code "
        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RSOut, Nbrs)

        While Not RSOut.EOF
            Dim CompanyCode As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("CompanyCode").Value)
            Dim Code As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("Code").Value)
            Dim Label As String = GBasic.GBString.ConvertFromSQL(RSOut.rdoColumns("Label").Value)
            lstOutG.Items.Add(MakeItem(CompanyCode, Code, Label))
            RSOut.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Format with "!" and six "@" left-aligns the code in six characters, and Left keeps at most
    ''' six. For example, "AB" becomes "AB" plus four spaces before the label.
    ''' </summary>
    Private Function Formatlst(ByRef code As String, ByRef Label As String) As String
        Formatlst = VB.Left(VB6.Format(code, "!" & New String("@"c, 6)), 6) & Label
    End Function

    ''' <summary>
    ''' Returns in code the text of item i up to its first space, e.g. "C01" from a row starting
    ''' "C01   ". When the item text is empty, code keeps its incoming value.
    ''' </summary>
    Private Sub TextlstCompany(ByVal lst As System.Windows.Forms.ListBox, ByVal i As Short, ByRef code As String)
        Dim Nb As Integer
        Dim CodeLabel As String

        CodeLabel = CStr(lst.Items.Item(i))
        If CodeLabel <> "" Then
            Nb = Microsoft.VisualBasic.InStr(CodeLabel, " ")
            code = VB.Left(CodeLabel, Nb - 1)
        End If
    End Sub

    ''' <summary>
    ''' Marks Modify once the form is loaded.
    ''' </summary>
    Private Sub mskPassword_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskPassword.Change
        If formLoaded Then
            Modify = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the paper stock rows of this model for the current company, ordered by stock date.
    ''' NbrP receives the row count, and Y is dimensioned to that many rows before the loop copies
    ''' each row into the matching columns. The date cell is filled only for a non-null date. Y is
    ''' then bound to the grid.
    ''' </summary>
    Private Sub LoadStock()
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim buf As String
        Dim fl As Double
        Dim dt As New GBasic.GBDate
        Dim Pap As New GBasic.GBString

        'Load  on number of Paper for resizing Table
        buf = "Select InternalRef,StockDate,StartNum,EndNum,Quantity,Paper_Code "
        buf = buf & " from CashDeskModelPaper "
        buf = buf & " where CompanyCode " & UI.Company.Code.VBtoSQLEgal()
        buf = buf & " and CashDeskModel_Code " & CashDeskModel.Code.VBtoSQLEgal()
        buf = buf & " ORDER BY StockDate "

        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(buf, RS, NbrP)
        Y.ReDim(0, NbrP - 1, 0, 5)
        For k As Integer = Y.LowerBound(1) To Y.UpperBound(1)
            fl = RS.rdoColumns("InternalRef").Value
            Y.Value(k, CREF) = fl
            Pap.SQLToVB(RS.rdoColumns("Paper_Code").Value)
            Y.Value(k, CPAP) = Pap.Value
            dt.SQLToVB(RS.rdoColumns("StockDate").Value)
            If Not dt.DateIsNull Then
                Y.Value(k, CSTDA) = dt.Value
            End If
            Y.Value(k, CSTNUM) = CStr(RS.rdoColumns("StartNum").Value)
            Y.Value(k, CENNUM) = CStr(RS.rdoColumns("EndNum").Value)
            Y.Value(k, CQTY) = CStr(RS.rdoColumns("Quantity").Value)

            RS.MoveNext()
        Next k
        Y.BindToGrid(TDBStock)
        TDBStock.Refresh()
    End Sub
    ''' <summary>
    ''' Copies an edited cell into Y at the grid's current row; this handler does not copy columns 0
    ''' and 1.
    ''' </summary>
    Private Sub TDBStock_AfterColUpdate1(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBStock.AfterColUpdate
        Dim k As Integer

        k = TDBStock.Bookmark
        If e.ColIndex <> 0 AndAlso e.ColIndex <> 1 Then
            Y.Value(k, e.ColIndex) = TDBStock.Columns(e.ColIndex).Value
        End If
        Modify = True
    End Sub
    ''' <summary>
    ''' Rejects an edited cell by restoring its old value in both the grid and Y. An unknown paper
    ''' code is rejected with no message, and an empty one is accepted. A non-date stock date and
    ''' non-numeric numbers are rejected through the error handler. An end number below the start is
    ''' rejected, e.g. end 99 after start 100. A quantity that disagrees with end - start + 1 is
    ''' rejected, e.g. 40 for 100 to 149.
    ''' </summary>
    Private Sub TDBStock_BeforeColUpdate1(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles TDBStock.BeforeColUpdate
		
        Dim I As Integer
        Dim Num As Integer
        Dim StockDate As Date
		Dim CPa As String
		Dim Pap As New GData.GPaper
		Dim Code As New GBasic.GBString

        Dim Err_Renamed As New GUI.GErrorMessage

        '        Cancel = True - Doenn't actually cancel, put back old value next line

        On Error GoTo L1
        I = TDBStock.Bookmark

        If e.ColIndex = CPAP Then
            CPa = TDBStock.Columns(e.ColIndex).Value
            If CPa <> "" Then
                Code.Value = CPa
                If Not GDataGDGlobal_definst.GD.FindPaper(UI.Company.Code, Code, Pap) Then
                    GoTo L1
                End If
            Else ' No error message if paper is empty
                Exit Sub
            End If
        End If
        If e.ColIndex = CSTDA Then
            StockDate = CDate(TDBStock.Columns(e.ColIndex).Value)
        End If
        If e.ColIndex = CSTNUM Then
            Num = CInt(TDBStock.Columns(e.ColIndex).Value)
        End If
        If e.ColIndex = CENNUM Then
            Num = CInt(TDBStock.Columns(e.ColIndex).Value)
            If Y.Value(I, CSTNUM) <> "" Then
                If Num < CInt(Y.Value(I, CSTNUM)) Then
                    GUI.GErrorMessage.DisplaySingleMessage(e1)
                    GoTo L1
                End If
            End If
        End If
        If e.ColIndex = CQTY Then
            Num = CInt(TDBStock.Columns(e.ColIndex).Value)
            If Y.Value(I, CSTNUM) <> "" Then
                If Y.Value(I, CENNUM) <> "" Then
                    If Num <> CInt(Y.Value(I, CENNUM)) - CInt(Y.Value(I, CSTNUM)) + 1 Then
                        GUI.GErrorMessage.DisplaySingleMessage(e1)
                        GoTo L1
                    End If
                End If
            End If
        End If
        Exit Sub
' Reached both from explicit rejections and from conversion errors raised by CDate or CInt above.
L1:
        I = TDBStock.Bookmark
        TDBStock.Columns(e.ColIndex).Value = e.OldValue
        Y.Value(I, e.ColIndex) = e.OldValue

    End Sub

    ''' <summary>
    ''' Rebuilds the value list of grid column 1 from the company's Paper table. Each entry's value
    ''' is the trimmed code and its display value the label; Translate makes the grid show the label
    ''' for the stored code.
    ''' </summary>
    Public Sub LoadComboPaper()
        Dim SQLQuery As String
        Dim RS As GBasic.GMDBResultSet = Nothing
        Dim CourV As C1.Win.C1TrueDBGrid.ValueItem
        TDBStock.Columns(1).ValueItems.Values.Clear()
        SQLQuery = "SELECT Code, Label"
        SQLQuery = SQLQuery & " FROM Paper"
        SQLQuery = SQLQuery & " WHERE CompanyCode" & UI.Company.Code.VBtoSQLEgal()
        Dim Rows As Integer


        GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQLQuery, RS, Rows)
        While Not RS.EOF

            CourV = New C1.Win.C1TrueDBGrid.ValueItem
            CourV.Value = VB.Trim(RS.rdoColumns("Code").Value)
            CourV.DisplayValue = RS.rdoColumns("Label").Value
            TDBStock.Columns(1).ValueItems.Values.Add(CourV)
            RS.MoveNext()
        End While
        TDBStock.Columns(1).ValueItems.Translate = True


    End Sub

    ''' <summary>
    ''' Adds or removes the stock tab page only when its presence differs from ShowTab, so repeated
    ''' calls are harmless. Removing it moves the selection to the first tab.
    ''' </summary>
    Private Sub TabStockVisible(ByVal ShowTab As Boolean)
        If ShowTab And Not SSTab1.TabPages.Contains(_SSTab1_TabPage2) Then
            SSTab1.TabPages.Add(_SSTab1_TabPage2)
        ElseIf Not ShowTab And SSTab1.TabPages.Contains(_SSTab1_TabPage2) Then
            SSTab1.TabPages.Remove(_SSTab1_TabPage2)
            SSTab1.SelectedTab = _SSTab1_TabPage0
        End If
    End Sub
End Class
#End Region
