' Lists the current company's no-linear paylater contracts in a grid, and lets the user filter
' them by code, sort them by clicking a column header, open, create, copy, delete and print them.
' Load wires the grid wrapper MyList to its grid TL, and MakeReq builds the SQL that MyList runs.
' MakeQueryLimit and MakeQueryOrderBy shape that query, and their ForReport twins build the same
' filter and sort in the report's brace syntax. UpdateContext recomputes the enabled buttons after
' every list, selection or key change, and it only works once formLoaded is set. Open, New and
' Copy hand a contract to an mdiPaylaterNoLinearContract window and then close this list. The
' current row is saved under key 239 on deactivate or close, and RefreshList restores it.
Option Strict Off
Option Explicit On

Friend Class frmPaylaterNoLinearContractList
	Inherits System.Windows.Forms.Form
    Dim MyForm As New GUI.GForm
    Dim MyList As New GUI.GTDBGrid

    ''' <summary>
    ''' Grid control taken from MyList.List in Load. It stays Nothing until then, which is why
    ''' UpdateContext checks formLoaded before reading it.
    ''' </summary>
    Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Dim formLoaded As Boolean = False 'True when form is loaded, avoid reentrance
	Dim StatusMessage As String
    ''' <summary>
    ''' Column indexes of the grid. Load maps them to the Code, CompanyCode and Label data fields,
    ''' and colOrder holds one of them to choose the sort.
    ''' </summary>
    Private Const CCODE As Short = 0
	Private Const CCOMPANY As Short = 1
	Private Const CLABEL As Short = 2
	''' <summary>
	''' Read once in Load from the cashier right "SGDPaylaterNoLinearUpd". It gates New and Delete.
	''' </summary>
	Dim AllowUpd As Boolean

    ''' <summary>
    ''' Message indexes passed to FindMessage under key 239 for the title, status suffix, frame and
    ''' contract label.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EStatus = 1
        ELFrame = 2
        ELContract = 3
    End Enum

    ''' <summary>
    ''' Message indexes under key 240. ERTitle gives the report title and EREdit gives the prefix of
    ''' the FRHNow formula.
    ''' </summary>
    Private Enum EReportPaylaterNoLinearContractList
        ERTitle
        ERTicket
        EREdit
    End Enum

    ''' <summary>
    ''' Shared, so the sort column and direction survive closing and reopening the form. Both start
    ''' at column 0 (code), ascending.
    ''' </summary>
    Private Shared colOrder As Short = 0
    Private Shared descOrder As Boolean = False

    '---------------------------------------------------------------------------------
    ' procedure : UpdateContext
    ' purpose   : handle if a global writing operation is possible
    '             allowed to writes
    '             more than 0 article in list
    '             no read only cashier return true
    '---------------------------------------------------------------------------------
    '
    Private Sub UpdateContext()
        ' Grid events can call this before Load has set TL, and touching TL then would fail.
        If Not formLoaded Then Exit Sub

        ' Delete needs update rights, visible rows, no editor already open for the current row,
        ' and ownership of every selected row. The open check looks at the current row only, and
        ' CmdDelete_Click checks each selected row again.
        cmdDelete.Enabled = (AllowUpd And (TL.VisibleRows > 0) And IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing And
                             OwnPaylaterNoLinearContract())

        cmdNew.Enabled = AllowUpd

        ' Open and Copy act on the current row, so they stay off when two or more rows are
        ' selected.
        cmdOpen.Enabled = ((TL.VisibleRows) And (MyList.SelBookmarks.Count < 2))
        cmdNewCopy.Enabled = ((TL.VisibleRows) And (MyList.SelBookmarks.Count < 2))
        cmdPrint.Enabled = (TL.VisibleRows > 0)
    End Sub

    ''' <summary>
    ''' Admins always pass. Otherwise each selected row is looked up, and the function returns False
    ''' as soon as a row is not found or a found contract has another company code. With nothing
    ''' selected the result stays True.
    ''' </summary>
    Private Function OwnPaylaterNoLinearContract() As Boolean
        ' For non-admins the result starts as True, so an empty selection passes the ownership
        ' test.
        If GGlobal.UI.Cashier.IsAdmin Then
            Return True
        Else
            OwnPaylaterNoLinearContract = True
            Dim ABPaylaterNoLinearContract As GData.GPaylaterNoLinearContract = New GData.GPaylaterNoLinearContract
            Dim CountAux As New GBasic.GBString
            Dim CompanyCodeAux As New GBasic.GBString

            For Each i As Object In MyList.SelBookmarks
                CountAux.Value = TL.Columns(CCODE).CellText(i)
                CompanyCodeAux.Value = TL.Columns(CCOMPANY).CellText(i)
                ' A failed lookup returns False at once.
                OwnPaylaterNoLinearContract = _
                    (UpgradeSupport.GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTNoLinear, _
                                                          CompanyCodeAux, CountAux,
                                                          ABPaylaterNoLinearContract))
                If Not OwnPaylaterNoLinearContract Then Exit Function
                ' Reached only after a successful lookup. The contract's stored company must match
                ' the logged-in company, even when the grid lists rows of other configured
                ' companies.
                If OwnPaylaterNoLinearContract And _
                    GGlobal.UI.Company.Code.Value <> ABPaylaterNoLinearContract.CompanyCode.Value Then
                    OwnPaylaterNoLinearContract = False
                    Exit Function
                End If
            Next
        End If
    End Function

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        ' Clearing the filter text and re-running the list makes MakeQueryLimit return nothing, so
        ' every row of the company comes back.
        GComboContract.Text = ""
        CommandList_Click(CommandList, New System.EventArgs())
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim PaylaterNoLinearContract As GData.GPaylaterNoLinearContract = Nothing
        Dim OK As Boolean = True
        Dim AuxLabel As New GBasic.GBString
        Dim AuxCompanyCode As New GBasic.GBString
        Dim ErrorMessage As New GUI.GErrorMessage
        Dim MessageBox As New GUI.GMessageBox
        ' Nothing happens, apart from reloading the combo on the last line, unless the user
        ' confirms the delete prompt.
        If (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes) Then
            Me.Cursor = Cursors.WaitCursor
            For Each i As Object In MyList.SelBookmarks
                AuxLabel.Value = TL.Columns(CCODE).CellText(i)
                AuxCompanyCode.Value = TL.Columns(CCOMPANY).CellText(i)
                ' Rows whose editor window is open are skipped silently, and OK keeps its previous
                ' value for them.
                If (IsOpen(AuxCompanyCode.Value, AuxLabel.Value)) Is Nothing Then
                    OK = (UpgradeSupport.GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTNoLinear, _
                                                              AuxCompanyCode,
                                                              AuxLabel,
                                                              PaylaterNoLinearContract))
                    ' A contract that cannot be found counts as a failure and stops the loop. Rows
                    ' already deleted stay deleted.
                    If OK Then
                        OK = PaylaterNoLinearContract.Delete(True)
                    End If
                    If Not OK Then
                        Exit For
                    End If
                End If
            Next 'i
            If Not OK Then
                ' Only the first failure is reported, using the data layer's last error.
                GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If
            ' Saves the current bookmark so that RefreshList can move back near the same row after
            ' the deleted rows disappear.
            GGlobal.ChangeCurRows(CStr(239), CStr(TL.Bookmark))
            RefreshList()
            UpdateContext()
            ' Rebuilds the request and refreshes again, so the row count and status bar match the
            ' reduced list.
            CommandList_Click(eventSender, eventArgs)
            Me.Cursor = Cursors.Default
        End If
        ' Runs whether or not the delete went ahead, so the filter combo lists only contracts that
        ' still exist.
        LoadCombo()
    End Sub

    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim PaylaterNoLinearContract As GData.GPaylaterNoLinearContract
        PaylaterNoLinearContract = New GData.GPaylaterNoLinearContract

        ' A new contract belongs to the logged-in company. Init receives False here, the same
        ' value cmdOpen passes.
        PaylaterNoLinearContract.CompanyCode.Value = GGlobal.UI.Company.Code.Value

        Dim Child As New mdiPaylaterNoLinearContract
        Child.Init(PaylaterNoLinearContract, False)

        Me.Cursor = Cursors.Default
        Child.Show()
        ' This list closes once the editor is shown, and the editor is the only window left
        ' working on the contract.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copy takes the current row, not the selection. It differs from cmdOpen only by passing True
    ''' to Init, and it does not look for an already open editor.
    ''' </summary>
    Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
        Dim ABPaylaterNoLinearContract As GData.GPaylaterNoLinearContract = Nothing
        ' If the lookup fails, nothing happens and the list stays open.
        If (UpgradeSupport.GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTNoLinear, _
                                                 New GBasic.GBString(TL.Columns(CCOMPANY).Text), _
                                                 New GBasic.GBString(TL.Columns(CCODE).Text),
                                                 ABPaylaterNoLinearContract)) Then

            Dim Child As New mdiPaylaterNoLinearContract
            Child.Init(ABPaylaterNoLinearContract, True)

            Me.Cursor = Cursors.Default
            Child.Show()
            Me.Close()
        End If

    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim TheForm As System.Windows.Forms.Form
        'With this instance, we'll see if the form is open
        Me.Cursor = Cursors.WaitCursor
        ' Looks for an editor already showing this company and code, so the same contract is not
        ' opened twice.
        TheForm = IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text)
        If Not (TheForm Is Nothing) Then
            Me.Cursor = Cursors.Default
            ' An existing editor is restored from minimised and focused, and the list closes just
            ' as it would after a fresh open.
            TheForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            TheForm.Focus()
            Me.Close()
            Exit Sub
        End If
        'End check
        Dim ABPaylaterNoLinearContract As GData.GPaylaterNoLinearContract = Nothing
        If (UpgradeSupport.GDataGDGlobal_definst.GD.FindPaylaterContract(GData.GDeclaration.ETicketPaylaterContractType.ETPCTNoLinear, _
                                                 New GBasic.GBString(TL.Columns(CCOMPANY).Text), _
                                                 New GBasic.GBString(TL.Columns(CCODE).Text),
                                                 ABPaylaterNoLinearContract)) Then
            Dim Child As New mdiPaylaterNoLinearContract
            Child.Init(ABPaylaterNoLinearContract, False)
            Me.Cursor = Cursors.Default
            Child.Show()
            Me.Close()
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        Dim ReportDoc As New GUI.GReportDoc
        Dim Title As String

        Title = GGlobal.MMessage.FindMessage(CShort(240), CShort(EReportPaylaterNoLinearContractList.ERTitle))
        ' With a contract selected in the combo, the translated "filtered" text is appended so the
        ' printed title shows that the list is limited.
        If GComboContract.SelectedIndex <> -1 Then Title = Title & " " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR( _
                            UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage( _
                            UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUFiltered)))

        ReportDoc.WindowTitle = Title
        ReportDoc.ReportTitle = Title
        ' FRHNow combines the edit prefix, the current date and time, and the active season label.
        ' VBtoCR is applied to each text before it is put between the quotes.
        ReportDoc.Formulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(240, CShort( _
        EReportPaylaterNoLinearContractList.EREdit))) & " " & Now() & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        ReportDoc.Formulas(1) = "FHRCode='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)) & "'"
        ReportDoc.Formulas(2) = "FHRLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)) & "'"
        ReportDoc.Formulas(3) = "FPFCopyRight='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GGPLApplication_definst.GetCopyright()) & "'"
        ReportDoc.Formulas(4) = "FHRCompany='" + GGlobal.UI.Company.Name.VBtoCR + " (" + _
                                GGlobal.UI.Company.Code.VBtoCR + ")" + "'"
        ' Passes the company's IsOtherConfigSuppliers flag, matching how Load hides the company
        ' column when that flag is off.
        ReportDoc.ParameterFields(CShort(0)) _
            = "PIsOtherConfigSuppliers;" + GGlobal.UI.Company.IsOtherConfigSuppliers.ToString + ";TRUE"
        ' Filter and sort are built from the same combo text, colOrder and descOrder as the grid
        ' query, so the report shows the rows in the same order.
        ReportDoc.SelectionFormula = MakeQueryLimitForReport()
        Dim LIndex As Short = CShort(0)
        ' SortFields are filled from index 0 upward: the chosen column first, then Code as a
        ' tie-breaker when needed.
        For Each Item As String In MakeQueryOrderByForReport()
            ReportDoc.SortFields(LIndex) = Item
            LIndex = LIndex + CShort(1)
        Next

        Dim OutputFileName As String = Nothing
        ' The report file name comes from the PaylaterNoLinearContractList/Report config entry and
        ' is resolved under G7Path.
        GGlobal.Config.ReadString("PaylaterNoLinearContractList", "Report", "", OutputFileName, False)
        ReportDoc.ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & OutputFileName
        ReportDoc.Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & _
                        UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
        ReportDoc.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ReportDoc.Destination = GUI.GReportViewer.DestinationEnum.Window
        ReportDoc.Action = CShort(1)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click
        ' The request is rebuilt, so a new combo filter and the current sort both take effect.
        MyList.Req = MakeReq()
        MyList.Refresh()
        ' A RowCount of -1 means the wrapper did not know the count, so a separate COUNT query
        ' supplies it for the status bar.
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If
        GGlobal.mdiMainForm.MyStatusBar.State((CShort(1)), MyList.RowCount & " " + StatusMessage)
        UpdateContext()
    End Sub

    Private Sub frmPaylaterNoLinearContractList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Static, so only the first activation loads the rows. Later activations, for example
        ' after switching between MDI children, keep the list as it was.
        Static FirstTime As Boolean = True
        If Not FirstTime Then Exit Sub
        FirstTime = False

        ' Any error in this first load is ignored, so the form still opens even if the list cannot
        ' be filled.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor

        RefreshList()
        UpdateContext()
        cmdOpen.Focus()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Re-runs MyList's current request without rebuilding it. Callers that change the filter or
    ''' sort set MyList.Req first, as HeadClick does.
    ''' </summary>
    Private Sub RefreshList()
        MyList.Refresh()
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If
        GGlobal.mdiMainForm.MyStatusBar.State((CShort(1)), MyList.RowCount & " " + StatusMessage)

        If MyList.RowCount > 0 Then
            ' An empty saved bookmark under key 239 means there is no previous position, so the
            ' first row becomes current.
            If GGlobal.GetCurRows(CStr(239)) = "" Then
                TL.MoveFirst()
            Else
                ' If the saved bookmark no longer fits the list, for example after deletes, the
                ' handler falls back to the previous row.
                On Error GoTo ErrorRowNotFound
                TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(239))))
                ' Leaves before the error label, so a successful move does not also step back one
                ' row.
                Exit Sub
ErrorRowNotFound:
                TL.MovePrevious()
            End If
        End If
    End Sub


    Private Sub frmPaylaterNoLinearContractList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
        ' Saves the row count and current bookmark under the same key 239 that RefreshList reads,
        ' so the position survives the next activation.
        GGlobal.SaveCurRows(CStr(239), CShort(MyList.RowCount), CStr(TL.Bookmark))
        GGlobal.mdiMainForm.MyStatusBar.State(CShort(1), "")
    End Sub

    Private Sub frmPaylaterNoLinearContractList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        MyForm.CenterScreen()
        ' The right is read once, so changing it takes effect only when the form is opened again.
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDPaylaterNoLinearUpd")
        Me.Cursor = Cursors.WaitCursor

        ' The grid must be attached, and Req set, before Init runs, because Init receives the DSN
        ' and settings for this request.
        MyList.List = TDBGrid1
        MyList.MultipleSelect = True
        TL = MyList.List
        MyList.Req = MakeReq()
        MyList.Init((UpgradeSupport.GDataGDGlobal_definst.GD.DSN), (CShort(3)), 0.3)

        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CCOMPANY).DataField = "CompanyCode"
        TL.Columns(CLABEL).DataField = "Label"

        ' Display column 1 is the company column, which is shown only when the company works with
        ' other configured suppliers.
        If Not GGlobal.UI.Company.IsOtherConfigSuppliers() Then
            TL.Splits(CShort(0)).DisplayColumns(CShort(1)).Visible = False
        End If

        LoadMessage()
        LoadCombo()

        ' Set only after captions and combo are loaded, so the first UpdateContext sees a fully
        ' built grid.
        formLoaded = True
        UpdateContext()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub LoadMessage()

        TL.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        TL.Columns(CCOMPANY).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        TL.Columns(CLABEL).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel)
        cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdNewCopy.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)
        CommandList.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdClear.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)

        Me.Text = GGlobal.MMessage.FindMessage((CShort(239)), (CShort(ELabel.ETitle)))
        ' Kept as the text shown after the row count in status bar panel 1, for example "12 "
        ' followed by this message.
        StatusMessage = GGlobal.MMessage.FindMessage(CShort(239), (CShort(ELabel.EStatus)))
        Frame.Text = GGlobal.MMessage.FindMessage(CShort(239), CShort(ELabel.ELFrame))
        LabelContract.Text = GGlobal.MMessage.FindMessage(CShort(239), CShort(ELabel.ELContract))

    End Sub

    Private Function MakeReq() As String
        ' The company condition comes from ConfigCodeToSQLEgal, and MakeQueryLimit appends an
        ' optional code filter. For example, with no filter and colOrder 2 descending, the tail
        ' reads "ORDER BY PaylaterNoLinear.Label DESC, PaylaterNoLinear.Code ASC".
        Dim Req As String = "SELECT Code, CompanyCode, Label" & " FROM PaylaterNoLinear" & " WHERE CompanyCode " & _
                             GGlobal.UI.Company.ConfigCodeToSQLEgal(True) & MakeQueryLimit() & " ORDER BY " + MakeQueryOrderBy()

        Return Req
    End Function

    Private Function MakeQueryOrderBy() As String
        'Create the Order By statement
        Dim QueryOrderBy As String = Nothing
        ' Case Else covers the company column and any other header index, so an unexpected
        ' colOrder still yields a valid ORDER BY.
        Select Case colOrder
            Case CLABEL
                QueryOrderBy = QueryOrderBy & "Label"
            Case CCODE
                QueryOrderBy = QueryOrderBy & "Code"
            Case Else
                QueryOrderBy = QueryOrderBy & "CompanyCode"
        End Select
        QueryOrderBy = QueryOrderBy & IIf(descOrder, " DESC", " ASC")
        ' Code ascending is always added as a second key, so rows that tie on the first key keep a
        ' stable order.
        QueryOrderBy = QueryOrderBy & ", PaylaterNoLinear.Code ASC"
        MakeQueryOrderBy = "PaylaterNoLinear." & QueryOrderBy
    End Function

    Private Function MakeQueryLimit() As String
        Dim QueryLimit As String = Nothing
        ' Blank or whitespace-only combo text adds no condition, and the function then returns
        ' Nothing, which concatenates as an empty string.
        If Trim(GComboContract.Text) <> "" Then
            Dim PayLabel As New GBasic.GBString(GComboContract.Text)
            ' Although the combo lists contracts, the filter applies to the Code column, using the
            ' like-criteria form of the typed text.
            QueryLimit = QueryLimit & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, _
                                                                          "PaylaterNoLinear.Code", _
                                                                          PayLabel.TranslateLikeCriteria(True), False)
        End If
        MakeQueryLimit = QueryLimit
    End Function

    '---------------------------------------------------------------------------------
    ' procedure : MakeQueryOrderByForReport
    ' purpose   : Create the Order By Field
    '---------------------------------------------------------------------------------
    Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
        Dim ABResult As New GBasic.GGenericCollection(Of String)
        Dim QueryOrderBy As String = String.Empty
        Select Case colOrder
            Case CCODE
                QueryOrderBy = "{PaylaterNoLinear.Code}"
            Case CLABEL
                QueryOrderBy = "{PaylaterNoLinear.Label}"
            Case Else
                QueryOrderBy = "{PaylaterNoLinear.CompanyCode}"
        End Select
        QueryOrderBy = QueryOrderBy & IIf(descOrder, "-", "+")
        ABResult.Add(QueryOrderBy, Nothing, Nothing, Nothing)
        ' Unlike the SQL version, the Code tie-breaker is added only when the primary key is not
        ' already Code, so sorting by code gives a single sort field.
        If (colOrder <> CCODE) Then
            ABResult.Add("{PaylaterNoLinear.Code}+", Nothing, Nothing, Nothing)
        End If
        Return ABResult
    End Function

    '---------------------------------------------------------------------------------
    ' procedure : MakeQueryLimitForReport
    ' purpose   : return the limitation statement of a request for report
    '---------------------------------------------------------------------------------
    '
    Private Function MakeQueryLimitForReport() As String
        Dim QueryLimit As String = String.Empty
        ' Unlike MakeQueryLimit, this always starts with the company condition, because the report
        ' has no base query of its own.
        QueryLimit = "{PaylaterNoLinear.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        If Trim(GComboContract.Text) <> "" Then
            Dim PayLabel As New GBasic.GBString(GComboContract.Text)
            QueryLimit = QueryLimit & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateCRLimitation(True, _
                                                                          "{PaylaterNoLinear.Code}", _
                                                                          PayLabel.TranslateLikeCRCriteria(True), False)
        End If
        MakeQueryLimitForReport = QueryLimit
    End Function

    ' Count the request
    Private Function CountReq() As Integer
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim rowsaffected As Integer
        ' Uses the same WHERE as MakeReq, without ORDER BY, so the count matches the rows the grid
        ' shows.
        Dim Req As String = "SELECT COUNT(Code) as Nbr"
        Req = Req & " FROM PaylaterNoLinear"
        Req = Req & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Req = Req & MakeQueryLimit()
        If (UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req, rs, rowsaffected)) Then
            CountReq = CInt(rs.rdoColumns("Nbr").Value)
            rs.Close()
        Else
            ' A failed count query shows zero rows rather than raising an error.
            CountReq = 0
        End If
    End Function

    Private Sub frmPaylaterNoLinearContractList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel
        ' Saves the position on close as well as on deactivate, so reopening the form returns to
        ' the same row.
        GGlobal.SaveCurRows(CStr(239), CShort(MyList.RowCount), CStr(TL.Bookmark))

        ' Cancel is read and written back unchanged, so this handler never stops the close.
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmPaylaterNoLinearContractList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GGlobal.mdiMainForm.MyStatusBar.State((CShort(1)), "")
    End Sub

    Private Sub GComboContract_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboContract.Enter
        ' While the combo has focus, Enter runs the list with the typed filter. Leaving the combo
        ' gives Enter back to Open.
        AcceptButton = CommandList
    End Sub

    Private Sub GComboContract_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboContract.Leave
        AcceptButton = cmdOpen
    End Sub

    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' Double-click opens only when Open is enabled, that is, with visible rows and at most one
        ' row selected.
        If (cmdOpen.Enabled) Then
            cmdOpen.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Returns the first open mdiPaylaterNoLinearContract whose trimmed code and company both
    ''' match, or Nothing. The type is tested by name before the cast, so other MDI children are
    ''' never cast.
    ''' </summary>
    Public Function IsOpen(ByVal companyCode As String, ByVal code As String) As Object
        For Each Frm As Form In GGlobal.mdiMainForm.MDIs
            If (TypeName(Frm) = "mdiPaylaterNoLinearContract" AndAlso _
                (Trim(CType(Frm, mdiPaylaterNoLinearContract).PaylaterNoLinearContractCode) = Trim(code) And _
                Trim(CType(Frm, mdiPaylaterNoLinearContract).PaylaterNoLinearContractCompanyCode) = Trim(companyCode))) Then
                Return Frm
            End If
        Next
        Return Nothing
    End Function

    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' This method enforce the respect of rows selection arrangement.
        If (MyList.SelBookmarks.Count < MyList.RowCount) Then
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If

        UpdateContext()
    End Sub


    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Cursor = Cursors.WaitCursor
        ' Clicking the sorted column again flips the direction. A new column always starts
        ' ascending. For example, clicking Label twice gives "Label DESC".
        If e.ColIndex = colOrder Then
            descOrder = Not (descOrder)
        Else
            descOrder = False
        End If
        colOrder = CShort(e.ColIndex)

        ' The request is rebuilt with the new order before refreshing. RefreshList then tries to
        ' return to the saved bookmark.
        MyList.Req = MakeReq()
        RefreshList()
        Cursor = Cursors.Default
    End Sub

    Private Sub LoadCombo()
        Dim Req As String

        Req = "SELECT Code, CompanyCode, Label "
        Req = Req + "FROM PaylaterNoLinear "
        Req = Req + " WHERE CompanyCode " + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        ' Unlike the grid, the combo ignores the current filter and sort and always lists every
        ' contract of the company, ordered by code.
        Req = Req + " ORDER BY Code, CompanyCode"

        Me.GComboContract.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), Req, "Code", "CompanyCode", "Label"))
    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyCode As Short = e.KeyCode
        ' The modifier flags of KeyData sit above bit 16, so dividing by &H10000 leaves them. No
        ' modifier gives 0, and Ctrl alone gives 2, so Ctrl+A (&H20041) yields 2.
        Dim Shift As Short = e.KeyData \ &H10000
        ' Delete with no modifier acts like the Delete button, but only when UpdateContext has
        ' enabled it.
        If cmdDelete.Enabled And (Shift = 0) And (KeyCode = System.Windows.Forms.Keys.Delete) Then
            cmdDelete.PerformClick()
        ElseIf Shift = 2 And KeyCode = Keys.A And TL.VisibleRows > 0 Then
            ' Ctrl+A moves to the first row and then selects every row. UpdateContext runs
            ' afterwards because a multi-row selection disables Open and Copy.
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If
    End Sub
End Class
