''' <summary>
''' Lists the cash-desk models of the active company in a True DBGrid and lets the user filter by
''' code, sort, open, create, copy, delete and print them. Load wires the grid through the GTDBGrid
''' wrapper and builds the SQL with MakeReq. The grid is first filled on the first Activated event,
''' and RefreshList brings back the saved row position. The sort column and direction are shared
''' fields, so they carry over when the form is reopened. MakeReq also sets the report sort string,
''' so it must run before printing. UpdateContext enables the buttons from the permission flag, the
''' row count, the selection and any open model windows.
''' </summary>
Friend Class frmCashDeskModelList
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Helper that centres this form on screen once its Frm is set in Load.
	''' </summary>
	Dim MyForm As New GUI.GForm
	''' <summary>
	''' Wrapper that owns the grid's SQL request, row count and multi-row selection; TL is the same
	''' grid object, reached directly.
	''' </summary>
	Dim MyList As New GUI.GTDBGrid
    Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' Localized suffix shown after the row count in the first status-bar panel, loaded in
    ''' LoadMessage.
    ''' </summary>
    Dim StatusMessage As String

    ''' <summary>
    ''' Report choices; the values must match the number that frmPrintList returns in Text_Renamed,
    ''' since cmdPrint_Click parses that text and compares it with these.
    ''' </summary>
    Private Enum ERList
        ERLCashDeskModel = 0
        ERLCashDeskModelPaper = 1
    End Enum
    '------------------------------------------------------------------------------------------------
    ' Name : ELabel
    '        ECashDeskModelList
    '
    ' Description : All of enums: label and print
    '------------------------------------------------------------------------------------------------
    Private Enum ELabel
        ''' <summary>
        ''' Message ids in message group 80, used for the grid captions, window title, status text
        ''' and frame labels.
        ''' </summary>
        EColCode = 0
        EColLabel = 1
        ETitle = 2
        EStatus = 3
        ELFrame = 10
        ELCashDeskModel = 11
    End Enum
    ''' <summary>
    ''' Message ids in message group 115, used for the report titles and column headings; the paper
    ''' report uses the ids from 13 up.
    ''' </summary>
    Private Enum ECashDeskModelList
        ERTitle = 0
        EREdit = 1
        EPGRCode = 3
        EPGRLabel = 4
        EPGActivity = 5
        EPGAccount = 6
        EPGCompanyName = 7
        EPGPriceGroup = 8
        EPGGroup = 9
        EPGYesValid = 10
        EPGNoValid = 11
        EPGContractCustomer = 12
        ERTitlePaper = 13
        ERStockDate = 14
        ERLastNum = 15
        ERQty = 16
        ERStartNum = 17
    End Enum
	'------------------------------------------------------------------------------------------------
	' Name : CColumn
	'
	' Description : Constante of Columns in the TDBgrid
	'------------------------------------------------------------------------------------------------
	Private Const CCODE As Short = 0
	''' <summary>
	''' Also compared with the clicked header's ColIndex, so these must stay equal to the grid's
	''' column positions.
	''' </summary>
	Private Const CLABEL As Short = 1

	'------------------------------------------------------------------------------------------------
	' Name : colOrder
	'
	' Description : Order on the TDBGrid
	'------------------------------------------------------------------------------------------------
	Private Shared colOrder As Short = 0
	Private Shared descOrder As Boolean = False

	''' <summary>
	''' Set once in Load from the cashier's right to update models; it gates New, Copy and Delete.
	''' </summary>
	Private AllowUpd As Boolean
	''' <summary>
	''' Crystal-style sort field with a leading + or -, written by MakeReq and read only when
	''' printing.
	''' </summary>
	Private ReportSort As String

	''' <summary>
	''' Stays False until Load has finished, so UpdateContext does nothing while TL may not be
	''' assigned yet.
	''' </summary>
	Private formLoaded As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Recomputes which buttons can be used; each grid event and each list action calls it.
    ''' </summary>
    Private Sub UpdateContext()

        If formLoaded = True Then

            ' Delete checks only the current row for an open model window, but the delete loop
            ' also skips each selected model that is open.
            cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns.Item(CCODE).Text) Is Nothing
            cmdNew.Enabled = AllowUpd
            ' Open and Copy work on one model, so they are disabled once two or more rows are
            ' selected.
            cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
            cmdPrint.Enabled = TL.VisibleRows > 0
            cmdNewCopy.Enabled = AllowUpd And TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2

        End If

    End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub

    ''' <summary>
    ''' Deletes every selected model that has no window open and no external reference, along with
    ''' its local INI file. The first failed find or delete stops the loop and shows GD.Error.
    ''' Afterwards it keeps the grid position, refreshes the list and reloads the combo.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        Dim PathCTL As String
        Dim CashDeskModel As New GData.GCashDeskModel
        Dim CashDeskModelCode As New GBasic.GBString
        Dim CTL As New GBasic.GBasicFile
        Dim i As Object
        Dim rep As Boolean


        'Initialization
        rep = True

        ' Ask to the user
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Set a local Path Ctl
            PathCTL = GB.GLocalPath & "\LocalINI\" & GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.Company.Code.Value & "\CashDeskModel\"

            ' Second browsing for delete all software key and file
            For Each i In MyList.SelBookmarks
                'Get the software key for the SelBookmarks line
                CashDeskModelCode.Value = TL.Columns.Item(CCODE).CellText(i)

                ' Enter the database

                ' Verify if the CashDeskModel is open
                If IsOpen(CashDeskModelCode.Value) Is Nothing Then

                    ' Find the CashDeskModel for delete
                    rep = GD.FindCashDeskModel(GGlobal.UI.Company.Code, CashDeskModelCode, CashDeskModel)

                    If rep = True Then

                        ' If no external calling
                        If String.IsNullOrEmpty(CashDeskModel.ExternalRef.Value) Then

                            ' Delete CashDeskModel
                            rep = CashDeskModel.Delete(True)

                            If rep = True Then
                                ' Delete the ctl file
                                CTL.Path = PathCTL & Trim(CashDeskModel.Code.Value) & ".INI"
                                CTL.Delete()
                            End If

                        Else

                            GD.Error.InitWithString(GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDeleteImpossible), GBasic.GDeclaration.EErrorLevel.ENone, "", "", CashDeskModel.Code.Value & " " & CashDeskModel.Label.Value)
                            GUI.GErrorMessage.Display(GD.Error)

                        End If
                    End If

                    ' rep is False only when the find or delete failed, which sends the loop to
                    ' the single error display below.
                    If rep = False Then GoTo 100

                End If

            Next i
100:
            ' For an error deleting CashDeskModel
            If rep = False Then
                GUI.GErrorMessage.Display(GD.Error)
            End If

            ' Stores the current bookmark under key "80", the same key that RefreshList reads to
            ' set the position again.
            ChangeCurRows(CStr(80), CStr(TL.Bookmark))
            RefreshList()
            UpdateContext()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' Runs even when the user answers No, so the filter combo is rebuilt after every delete
        ' attempt.
        LoadCombo()

    End Sub

    ''' <summary>
    ''' Does not show the new-model form itself: it puts the form in GGlobal.FormToShow with
    ''' ShowAction EShowNew and then closes this list.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        'Create a New CashDeskModel

        GGlobal.FormToShow = New frmNewCashDeskModel With {.Copy = False}
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        Close()

    End Sub

    ''' <summary>
    ''' Same hand-off as CmdNew_Click, but Copy is set and the current row's code is given as the
    ''' model to copy from.
    ''' </summary>
    Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
        'Create New CashDeskModel From selected one

        Dim frmNew As New frmNewCashDeskModel
        frmNew.Copy = True
        frmNew.CashDeskModelCode.Value = TL.Columns.Item(CCODE).Text
        GGlobal.FormToShow = frmNew
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        Close()

    End Sub

    ''' <summary>
    ''' If the current row's model already has a window, that window is restored to Normal size.
    ''' Otherwise a new mdiCashDeskModel is shown for that code. This list closes either way.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

        Dim open As System.Windows.Forms.Form
        Dim frm As mdiCashDeskModel

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        open = Me.IsOpen(TL.Columns.Item(CCODE).Text)

        If Not open Is Nothing Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            open.WindowState = System.Windows.Forms.FormWindowState.Normal
            Me.Close()
            Exit Sub
        End If

        'Open window for work on selected CashDeskModel
        frm = New mdiCashDeskModel
        frm.CashDeskModelCode.Value = TL.Columns.Item(CCODE).Text
        Me.Cursor = System.Windows.Forms.Cursors.Default
        frm.Show()

        Me.Close()

    End Sub

    ''' <summary>
    ''' Prints the model list or the paper list. On a new cash desk the dialog is skipped and list 0
    ''' goes to a window. Otherwise frmPrintList picks the list number and destination, and a blank
    ''' or non-integer reply cancels. Any number other than 0 or 1 leaves the titles, formulas and
    ''' report file unset.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

        Dim report As String = ""
        Dim MyReport As New GUI.GReportDoc


        Dim EList As Integer
        Dim EDest As GUI.GReportViewer.DestinationEnum
        Dim frm As frmPrintList

        If GBasic.GGBasic.IsNewCashDesk Then
            EList = 0
            EDest = GUI.GReportViewer.DestinationEnum.Window
        Else

            frm = New frmPrintList
            frm.BButtons = True

            PrintList = EPrintReport.EPRCashDeskModelList
            frm.ShowDialog()
            frm.Dispose()

            If frm.Text_Renamed = "" Then Exit Sub
            If Not Integer.TryParse(frm.Text_Renamed, EList) Then Exit Sub

            EDest = frm.destination

        End If
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Report formulas are quoted strings; VBtoCR is applied to each message placed in them.
        If EList = ERList.ERLCashDeskModel Then

            Dim MyMessage As String

            MyMessage = MMessage.FindMessage(115, ECashDeskModelList.ERTitle)

            ' Adds the "selection criteria" text to the title whenever a combo entry is selected.
            If GCombo.SelectedIndex <> -1 Then _
            MyMessage = MyMessage & " " & GB.VBtoCR(GU.Translator.GetCleanMessage(GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSelectionCriteria)))

            MyReport.WindowTitle = MyMessage
            MyReport.ReportTitle = MyMessage

            MyReport.Formulas(0) = "FRHNow='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EREdit)) & " " & Now & " - " & GB.VBtoCR(GB.ActiveSeasonLabel) & "'"
            MyReport.Formulas(1) = "FHRCode='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGRCode)) & "'"
            MyReport.Formulas(2) = "FHRLabel='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGRLabel)) & "'"
            MyReport.Formulas(3) = "FPFCopyRight='" & GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
            MyReport.Formulas(4) = "FHRActivity='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGActivity)) & "'"
            MyReport.Formulas(5) = "FHRAccount='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGAccount)) & "'"
            MyReport.Formulas(6) = "FHRCompanyName='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGCompanyName)) & "'"
            MyReport.Formulas(7) = "FHRContractCustomer='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGContractCustomer)) & "'"
            MyReport.Formulas(8) = "FHRPriceGroup='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGPriceGroup)) & "'"
            MyReport.Formulas(9) = "FHRGroup='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGGroup)) & "'"
            MyReport.Formulas(10) = "YesValid='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGYesValid)) & "'"
            MyReport.Formulas(11) = "NoValid='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EPGNoValid)) & "'"

            ' PSelection carries the combo text, or * when the combo is blank.
            If (Trim(GCombo.Text) <> "") Then
                MyReport.ParameterFields(1) = "PSelection;" & GCombo.Text & ";TRUE" 'Selection code
            Else
                MyReport.ParameterFields(1) = "PSelection;*;TRUE" 'Selection *
            End If

            ' ReportSort comes from the last MakeReq, so the printout follows the grid's current
            ' sort, for example -{CashDeskModel.Label} after a second click on the Label header.
            MyReport.SortFields(0) = ReportSort
            MyReport.ParameterFields(0) = "PCompanyCode;" & GGlobal.UI.Company.Code.Value & ";TRUE" 'CompanyCode

            ' The report file name is read from the CashDeskModelList section of the configuration
            ' and is relative to G7Path.
            Config.ReadString("CashDeskModelList", "Report", "", report, False)
            MyReport.ReportFileName = GB.G7Path & "\" & report

        ElseIf EList = ERList.ERLCashDeskModelPaper Then

            Dim MyMessage As String

            MyMessage = MMessage.FindMessage(115, ECashDeskModelList.ERTitlePaper)

            If GCombo.SelectedIndex <> -1 Then _
            MyMessage = MyMessage & " " & GB.VBtoCR(GU.Translator.GetCleanMessage(GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUSelectionCriteria)))

            MyReport.WindowTitle = MyMessage
            MyReport.ReportTitle = MyMessage

            MyReport.Formulas(0) = "FRHNow='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.EREdit)) & " " & Now & " - " & GB.VBtoCR(GB.ActiveSeasonLabel) & "'"
            MyReport.Formulas(1) = "FPFCopyRight='" & GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
            MyReport.Formulas(2) = "FHRStockDate='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.ERStockDate)) & "'"
            MyReport.Formulas(3) = "FHRLastNum='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.ERLastNum)) & "'"
            MyReport.Formulas(4) = "FHRQty='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.ERQty)) & "'"
            MyReport.Formulas(5) = "FHRStartNum='" & GB.VBtoCR(MMessage.FindMessage(115, ECashDeskModelList.ERStartNum)) & "'"

            Config.ReadString("CashDeskModelPaperList", "Report", "", report, False)
            MyReport.ReportFileName = GB.G7Path & "\" & report

        End If

        ' The report connects through the same DSN as the grid, with the current user's
        ' credentials.
        MyReport.Connect = "DSN=" & GD.DSN & ";UID=" & GB.UserName & ";PWD=" & GB.Password & ";"

        MyReport.WindowState = System.Windows.Forms.FormWindowState.Maximized

        MyReport.Destination = EDest

        GGlobal.UI.InitialiseMailDataForReport(MyReport, GB.GPath & "\CashDeskModelList.pdf")

        ' Set last, after every property the report uses has been assigned.
        MyReport.Action = 1

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears the combo's bound value and runs the list again, so MakeReq adds no code filter.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click

        GCombo.BoundText = ""
        CommandList_Click(CommandList, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Rebuilds the request with the current combo filter and sort, then refreshes the grid. When
    ''' the wrapper reports -1 rows, the count is taken from CountReq.
    ''' </summary>
    Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click

        MyList.Req = MakeReq()

        MyList.Refresh()

        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If

        mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)

        UpdateContext()

    End Sub

    Private Sub frmCashDeskModelList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        ' Static, so the grid is filled and focused only on the first activation of this instance;
        ' Load does not fill it.
        Static firstTime As Boolean = True

        If firstTime = True Then

            firstTime = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            RefreshList()
            UpdateContext()

            cmdOpen.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Refreshes the grid, shows the row count, then moves back to the position stored under key
    ''' "80". When no position is stored it goes to the first row. If moving fails, the error
    ''' handler moves to the previous row.
    ''' </summary>
    Private Sub RefreshList()

        MyList.Refresh()

        'The Number rows
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If

        mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)

        If MyList.RowCount > 0 Then
            If GetCurRows(CStr(80)) = "" Then
                TL.MoveFirst()
            Else

                On Error GoTo Deplacement
                ' The stored value is used as a row offset from the current row; Exit Sub keeps
                ' the success path from also running MovePrevious.
                TL.MoveRelative(0, CInt(GetCurRows(CStr(80))))
                Exit Sub
Deplacement:
                TL.MovePrevious()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Saves the row count and bookmark under key "80" and clears the status-bar text while another
    ''' window is active.
    ''' </summary>
    Private Sub frmCashDeskModelList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate

        SaveCurRows(CStr(80), MyList.RowCount, CStr(TL.Bookmark))
        mdiMainForm.MyStatusBar.State(1, "")

    End Sub

    ''' <summary>
    ''' Order matters here. The grid is linked and given its request before Init. Columns are bound
    ''' to fields after Init. formLoaded is set only at the end, so that UpdateContext can then run.
    ''' </summary>
    Private Sub frmCashDeskModelList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        MyForm.Frm = Me
        MyForm.CenterScreen()

        AllowUpd = GGlobal.UI.Cashier.Allow("SGDCashDeskModelUpd")

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Initiate MyList
        MyList.List = TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = True
        MyList.Req = MakeReq()
        ' Init receives the grid's DSN; the meaning of the numeric arguments is not shown here.
        MyList.Init(GD.DSN, 2, 0.32)

        TL.Columns.Item(CCODE).DataField = "Code"
        TL.Columns.Item(CLABEL).DataField = "Label"

        'Load messages
        LoadMessage()
        LoadCombo()

        formLoaded = True

        UpdateContext()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    '------------------------------------------------------------------------------------------------
    ' Name : LoadMessage ()
    '
    ' Input : none
    ' Output : none
    '------------------------------------------------------------------------------------------------
    Private Sub LoadMessage()

        TL.Columns.Item(CCODE).Caption = MMessage.FindMessage(80, ELabel.EColCode)
        TL.Columns.Item(CLABEL).Caption = MMessage.FindMessage(80, ELabel.EColLabel)
        Me.Text = MMessage.FindMessage(80, ELabel.ETitle)
        StatusMessage = MMessage.FindMessage(80, ELabel.EStatus)

        cmdOpen.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdNewCopy.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)

        Frame.Text = MMessage.FindMessage(80, ELabel.ELFrame)
        LabelUser.Text = MMessage.FindMessage(80, ELabel.ELCashDeskModel)

        CommandList.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdClear.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)

    End Sub
    '------------------------------------------------------------------------------------------------
    ' Name : MakeReq ()
    '
    ' Inputs : none
    '
    ' Ouputs : none
    ' Return value : String
    '
    ' Calling : MyList.Code.Bound_Column all combo must have this value for key !
    '
    ' Description :
    '   This function assemble the SQL request.
    '
    '------------------------------------------------------------------------------------------------
    Private Function MakeReq() As String ' Return the SQL request
        '------------------------------------------------------------------------------------------------

        Dim sqlReq As String
        Dim wantedCashDeskModelCode As New GBasic.GBString


        '------------------------------------------------------------------------------------------------

        ' Select
        sqlReq = "SELECT Code, Label"
        ' Table
        sqlReq = sqlReq & " FROM CashDeskModel"
        ' Condition
        sqlReq = sqlReq & " WHERE CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal

        ' The test uses BoundText, but the pattern is taken from the combo's displayed text after
        ' TranslateLikeCriteria.
        If Trim(GCombo.BoundText) <> "" Then
            wantedCashDeskModelCode.Value = GCombo.Text
            sqlReq = sqlReq & " AND " & GB.CreateSQLLimitation(True, "Code", wantedCashDeskModelCode.TranslateLikeCriteria(True), False)

        End If

        ' Order
        sqlReq = sqlReq & " ORDER BY "

        ' Any column index other than CLABEL falls back to sorting by Code.
        Select Case colOrder
            Case CLABEL
                sqlReq = sqlReq & "Label"
                ReportSort = "{CashDeskModel.Label}"
            Case Else
                sqlReq = sqlReq & "Code"
                ReportSort = "{CashDeskModel.Code}"
        End Select

        'If Order is descending
        sqlReq = sqlReq & IIf(descOrder, " DESC", " ASC")
        If descOrder Then
            ReportSort = "-" & ReportSort
        Else
            ReportSort = "+" & ReportSort
        End If

        MakeReq = sqlReq

    End Function
    '------------------------------------------------------------------------------------------------
    ' Name : CountReq ()
    '
    ' Inputs : none
    '
    ' Ouputs : none
    ' Return value : Integer
    '
    ' Description :
    '   This function assemble the SQL request to count the number of result.
    '
    '------------------------------------------------------------------------------------------------
    Private Function CountReq() As Integer

        Dim sqlReq As String
        Dim rs As GBasic.GMDBResultSet = Nothing


        sqlReq = "SELECT count(*) as Nbr"
        ' Table
        sqlReq = sqlReq & " FROM CashDeskModel"
        ' Condition
        sqlReq = sqlReq & " WHERE CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal

        If GD.ExecuteQueryWithResultNoNbr(sqlReq, rs) Then
            CountReq = rs.rdoColumns("Nbr").Value
        Else
            CountReq = 0
        End If

    End Function

    ''' <summary>
    ''' Saves the grid position and row count before closing, so the next instance can go back to
    ''' the same row.
    ''' </summary>
    Private Sub frmCashDeskModelList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel

        SaveCurRows(CStr(80), MyList.RowCount, CStr(TL.Bookmark))

        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmCashDeskModelList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        mdiMainForm.MyStatusBar.State(1, "")

    End Sub

    ''' <summary>
    ''' While the combo has focus, Enter runs the list; on leaving it, Enter opens the current model
    ''' again.
    ''' </summary>
    Private Sub GCombo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCombo.Enter

        Me.AcceptButton = CommandList

    End Sub

    Private Sub GCombo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCombo.Leave

        Me.AcceptButton = cmdOpen

    End Sub

    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick

        ' Goes through the Open button only when it is enabled, so a double-click does nothing
        ' while several rows are selected.
        If cmdOpen.Enabled Then cmdOpen.PerformClick()

    End Sub

    ''' <summary>
    ''' Scans the main window's MDI children for an mdiCashDeskModel whose trimmed code equals the
    ''' trimmed argument. It returns the first match, or Nothing when there is none.
    ''' </summary>
    Private Function IsOpen(ByVal Code As String) As Windows.Forms.Form

        Dim Frm As System.Windows.Forms.Form
        Dim Open As Boolean = False

        For Each Frm In GGlobal.mdiMainForm.MDIs
            If Not TypeName(Frm) = "mdiCashDeskModel" Then GoTo Ignore
            If Not Trim(CType(Frm, mdiCashDeskModel).CashDeskModelCode.Value) = Trim(Code) Then GoTo Ignore
            IsOpen = Frm
            Open = True
            Exit For
Ignore:
        Next Frm
        If Open = False Then IsOpen = Nothing

    End Function

    Private Sub TDBGrid1_RowColChange1(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        ' Moving to a row adds its bookmark to the selection, unless the selection already holds
        ' RowCount entries.
        If MyList.SelBookmarks.Count < MyList.RowCount Then MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)

        UpdateContext()

    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange

        UpdateContext()

    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips the direction, and clicking another column sorts it
    ''' ascending. Example: sorted by Code ascending, clicking Code gives descending, then clicking
    ''' Label gives Label ascending.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If e.ColIndex = colOrder Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If

        colOrder = e.ColIndex

        MyList.Req = MakeReq()

        RefreshList()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills the filter combo with this company's models, showing "Code Label" and binding the
    ''' trimmed code (CCode).
    ''' </summary>
    Private Sub LoadCombo()

        Dim SQLReq As String

        SQLReq = "SELECT LTRIM(rtrim(Code)) AS CCode,Code+' '+Label AS CodeLabel "
        SQLReq = SQLReq & " FROM CashDeskModel"
        SQLReq = SQLReq & " WHERE CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal
        GCombo.DSN = GD.DSN
        GCombo.SQL = SQLReq
        GCombo.BoundColumn = "CCode"
        GCombo.ListField = "CodeLabel"

    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        '------------------------------------------------------------------------------------------------
        Dim KeyCode As Short = e.KeyCode
        ' Dividing KeyData by &H10000 leaves the modifier bits: 0 is none, 1 Shift, 2 Control, 4
        ' Alt. So Shift = 2 means Control alone.
        Dim Shift As Short = e.KeyData \ &H10000

        If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then 'Key = DELETE
            cmdDelete.PerformClick()
        ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then 'Control + A
            ' Ctrl+A first moves to the first row, then selects every row and updates the buttons,
            ' which disables Open and Copy.
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If

    End Sub

End Class
