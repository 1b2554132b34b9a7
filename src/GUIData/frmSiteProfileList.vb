' Lists site profiles in a multi-select grid and lets the user filter them by code, sort them, and
' open, create or delete them. Every refresh rebuilds the SQL text from the filter combo and the
' shared sort column and direction, hands it to the grid wrapper, and asks for a separate count
' query when the wrapper reports an unknown row count. The grid position is saved under id 249 on
' deactivate and close, and restored from it after each refresh. UpdateContext recomputes the
' button states after every selection, refresh or delete.
Option Strict Off
Option Explicit On

Imports C1.Win.C1TrueDBGrid
Imports GUI.GUtilGrid
Imports GUI.GUtilForm
Imports GUI.GDeclaration

Public Class frmSiteProfileList

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid column indexes. They follow the column order of the SELECT in MakeReq, and HeadClick
    ''' stores them in colOrder.
    ''' </summary>
    Const CCODE As Short = 0
    Const CLABEL As Short = 1

    Dim StatusMessage As String

    Dim MyForm As New GForm     'Custom form classes
    Dim MyList As New GTDBGrid  'Custom grid classes

    Dim TL As C1TrueDBGrid 'Code optimisation

    Dim formLoaded As Boolean = False
    Private Enum ELabel
        ELCaption = 0
        ELStatus = 1
        SiteProfileFilter = 2
    End Enum

    ''' <summary>
    ''' These are Shared, so the last sort chosen also applies to later instances of this form
    ''' opened in the same process.
    ''' </summary>
    Private Shared colOrder As Short = 0
    Private Shared descOrder As Boolean = False
    Dim AllowUpd As Boolean

    Private Shared Function FindMsg(ByVal label As ELabel) As String
        FindMsg = MMessage.FindMessage(249, label)
    End Function

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        GComboFormat.Text = ""
        ' Clearing the filter reruns the list so that all site profiles show again.
        CommandList_Click(CommandList, New System.EventArgs())
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim answer As MsgBoxResult
        Dim typemessage As ETypeMessageBox

        answer = GMessageBox.Display(typemessage)
        If answer = MsgBoxResult.Yes Then 'Call object's delete method if "yes"
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Each selected row is deleted in turn, but rows whose profile is open in an editor
            ' window are skipped. The first failed delete shows the error and stops the remaining
            ' deletes.
            For Each bookmark As Object In MyList.SelBookmarks
                Dim Code As String = TL.Columns(CCODE).CellText(bookmark)
                If IsOpen(Code) Is Nothing Then
                    Dim SiteProfile As GData.GSiteProfile = GData.GSiteProfile.Find(Code)
                    If Not SiteProfile Is Nothing Then
                        If Not SiteProfile.Delete(True) Then
                            GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
                            Exit For
                        End If
                    End If
                End If
            Next

            ' The position is saved before the refresh so that RefreshList can return near the
            ' same row. CommandList_Click then requeries the list with the current filter.
            ChangeCurRows(249, CStr(TL.Bookmark))
            RefreshList()
            UpdateContext()
            CommandList_Click(eventSender, eventArgs)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' This runs even when the user answers No, so the filter choices are always reloaded.
        LoadCombo()
    End Sub

    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim frmD As New mdiSiteProfile
        ' The editor opens in create mode, and the list form closes itself.
        frmD.Create = True
        frmD.Show()
        Me.Close()
    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' If an editor for this code is already open, it is restored and focused instead of
        ' opening a second one.
        Dim Form As Form = IsOpen(TL.Columns(CCODE).Text)
        If Not Form Is Nothing Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Form.WindowState = System.Windows.Forms.FormWindowState.Normal
            Form.Focus()
            Me.Close()
            Exit Sub
        End If

        Dim frmD As New mdiSiteProfile
        frmD.SiteProfileCode = TL.Columns(CCODE).Text
        frmD.Create = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        frmD.Show()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Scans the main form's child windows and returns the first site profile editor whose trimmed
    ''' code equals the given code, or Nothing. Callers use Nothing to mean "not open".
    ''' </summary>
    Private Function IsOpen(ByVal Code As String) As Object
        Dim Form As Form
        For Each Form In mdiMainForm.MDIs
            If TypeName(Form) = "mdiSiteProfile" Then
                If Trim(CType(Form, mdiSiteProfile).SiteProfileCode) = Trim(Code) Then
                    Return Form
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click
        MyList.Req = MakeReq()
        MyList.Refresh()
        ' A RowCount of -1 means the wrapper does not know the count yet, so CountReq supplies it
        ' using the same WHERE clause as the list.
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If

        mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
        UpdateContext()
    End Sub

    Private Sub frmSiteProfileList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Static keeps the flag between calls, so only the first activation loads and positions
        ' the list. Errors during it are ignored.
        Static firstactivate As Boolean = True
        If Not firstactivate Then Exit Sub
        firstactivate = False
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        RefreshList()
        UpdateContext()
        cmdOpen.Focus()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub RefreshList()
        MyList.Refresh()
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If

        mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)

        If MyList.RowCount > 0 Then
            ' An empty saved position puts the cursor on the first row. Otherwise the grid moves
            ' to the saved bookmark with offset 0. If that move raises an error, for example
            ' because the row was deleted, the handler falls back to MovePrevious.
            Dim row As String = GetCurRows(249)
            If row = "" Then
                TL.MoveFirst()
            Else
                On Error GoTo PROC_ERR
                TL.MoveRelative(0, CInt(row))
                Exit Sub

PROC_ERR:
                TL.MovePrevious()
            End If
        End If
    End Sub

    Private Sub frmSiteProfileList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
        ' Saves the row count and current bookmark so that RefreshList can restore the position
        ' when the form is shown again.
        SaveCurRows(249, MyList.RowCount, CStr(TL.Bookmark))
        mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    Private Sub frmSiteProfileList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        Me.Cursor = Cursors.WaitCursor
        AllowUpd = UI.Cashier.Allow("SGDSiteProfileUpd")


        ' The grid must be attached and TL set before the query and Init, because LoadMessage and
        ' UpdateContext both read TL.
        MyList.List = Me.TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = True
        MyList.Req = MakeReq()
        MyList.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN, 2, 0.3)

        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        ' These data fields bind grid columns 0 and 1 to the Code and Label columns of the query.
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Label"

        LoadIcon()
        LoadMessage()
        LoadCombo()

        ' Set last so that UpdateContext ignores grid events raised while the form is still being
        ' built.
        formLoaded = True

        UpdateContext()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub LoadIcon()
    End Sub

    Private Sub LoadMessage() ', command label (accelerators kept) and Toolbar info if exists
        Me.Text = FindMsg(ELabel.ELCaption)

        TL.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColCode)
        TL.Columns(CLABEL).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColLabel)

        cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
        cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUClose)
        StatusMessage = FindMsg(ELabel.ELStatus)
        Frame.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUSelectionCriteria)
        lblSiteProfileFilter.Text = FindMsg(ELabel.SiteProfileFilter)
        CommandList.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUList)
        cmdClear.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUClear)
    End Sub

    Private Function MakeReq() As String ' Make SQL string for list
        Dim ss As New GBasic.GBString
        MakeReq = "SELECT Code, Label" _
            & " FROM SiteProfile" _
            & MakeQueryLimit() _
            & " ORDER BY " & MakeQueryOrderBy()
    End Function

    Private Function MakeQueryOrderBy() As String
        Dim col As String
        ' colOrder holds the index of the clicked column. For example, clicking Label (index 1)
        ' once gives "SiteProfile.Label ASC, SiteProfile.Code ASC".
        Select Case colOrder
            Case 0
                col = "Code"
            Case 1
                col = "Label"
            Case Else
                col = "CompanyCode"
        End Select

        col = col & IIf(descOrder, " DESC", " ASC")
        ' Code is always added as a secondary key, so rows with equal values in the sort column
        ' keep a stable order.
        col = col & ", SiteProfile.Code ASC"
        MakeQueryOrderBy = "SiteProfile." & col
    End Function

    Private Function MakeQueryLimit() As String
        Dim Temp As String
        Dim Filter As New GBasic.GBString

        ' A blank or all-space filter adds no WHERE clause. Otherwise the text is turned into LIKE
        ' criteria on SiteProfile.Code.
        If Trim(GComboFormat.Text) <> "" Then
            Filter.Value = GComboFormat.Text
            Temp = " WHERE " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "SiteProfile.Code", Filter.TranslateLikeCriteria(True), False)
        Else
            Temp = vbNullString
        End If

        MakeQueryLimit = Temp
    End Function

    Private Function CountReq() As Integer
        Dim rdoTemp As GBasic.GMDBResultSet = Nothing
        Dim Request As String

        Request = "SELECT count(*) as Nbr "
        Request = Request & " FROM SiteProfile "
        Request = Request & MakeQueryLimit()

        ' If the count query fails, the count is reported as 0 rather than raising an error.
        If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Request, rdoTemp, 0) Then
            CountReq = rdoTemp.rdoColumns("Nbr").Value
            rdoTemp.Close()
        Else
            CountReq = 0
        End If
    End Function

    Private Sub frmSiteProfileList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel
        ' Saves the position on close, just as Deactivate does, so that the next list form opened
        ' can restore it.
        SaveCurRows(249, MyList.RowCount, CStr(TL.Bookmark))
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmSiteProfileList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    Private Sub GComboFormat_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboFormat.Enter
        ' While the filter combo has focus, Enter runs the list. Everywhere else, Enter opens the
        ' current row.
        Me.AcceptButton = CommandList
    End Sub

    Private Sub GComboFormat_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboFormat.Leave
        Me.AcceptButton = cmdOpen
    End Sub

    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        If cmdOpen.Enabled Then
            cmdOpen.PerformClick()
        End If
    End Sub

    Private Sub UpdateContext()
        If Not formLoaded Then Exit Sub
        ' Delete needs update rights, at least one visible row, a current row not open in an
        ' editor, and every selected code still findable as a site profile. Open needs a visible
        ' row and no more than one selection.
        cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns(CCODE).Text) Is Nothing And OwnSiteProfile()
        cmdNew.Enabled = AllowUpd
        cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
    End Sub

    Private Function OwnSiteProfile() As Boolean
        ' Returns False as soon as one selected code cannot be found. With no selection it returns
        ' True.
        For Each bookmark As Object In MyList.SelBookmarks
            If GData.GSiteProfile.Find(TL.Columns(CCODE).CellText(bookmark)) Is Nothing Then
                OwnSiteProfile = False
                Exit Function
            End If
        Next
        OwnSiteProfile = True
    End Function

    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Adds the newly current row to the selection, but only while fewer rows are selected than
        ' exist.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(Me.TL.Bookmark, Nothing, Nothing, Nothing)
        End If
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = Cursors.WaitCursor
        ' Clicking the same header again flips the direction, and clicking a new header starts
        ' ascending. For example, with colOrder 0 and ascending, a click on Code gives
        ' "SiteProfile.Code DESC, SiteProfile.Code ASC".
        If e.ColIndex = colOrder Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If
        colOrder = e.ColIndex
        MyList.Req = MakeReq()

        Call RefreshList()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub LoadCombo()
        GComboFormat.SetItemList(GData.GSiteProfile.MakeItemList())
    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyAscii As Short = e.KeyCode
        ' Dividing KeyData by &H10000 isolates the modifier bits, so Shift gives 1, Control gives
        ' 2 and Alt gives 4. KeyCode 46 is Delete and 65 is A.
        Dim Shift As Short = e.KeyData \ &H10000


        ' A plain Delete key with no modifier acts like the Delete button, but only while that
        ' button is enabled.
        If cmdDelete.Enabled And Shift = 0 And KeyAscii = 46 Then '# del
            cmdDelete.PerformClick()
            Exit Sub

        ElseIf Shift = 2 And KeyAscii = 65 And TL.VisibleRows > 0 Then '# ctrl-A
            ' Ctrl+A moves to the first row and selects every row, then refreshes the button
            ' states.
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If
    End Sub

End Class
