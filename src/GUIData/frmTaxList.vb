' Shows the current company configuration's taxes in a grid and lets the user open, create, delete
' and print them. Load binds the grid to the query from MakeReq, and the first Activated call
' fills it through RefreshList and sets the buttons with UpdateContext. Header clicks rebuild the
' query from the shared colOrder and descOrder, so the chosen sort outlives this form instance.
' Open and New hand over to an mdiTax window and close the list; IsOpen finds tax windows that are
' already open. The grid position is saved under the key "60" on Deactivate, Closing and Delete,
' and RefreshList restores it.
Option Strict Off
Option Explicit On
#Region "UpgradeSupport1025"
    Imports VB = Microsoft.VisualBasic
#End Region
Friend Class frmTaxList
    Inherits System.Windows.Forms.Form
    Dim MyForm As New GUI.GForm
    ''' <summary>
    ''' MyList wraps the grid and holds its query, row count and selected bookmarks; TL is the raw
    ''' grid, assigned only in Load.
    ''' </summary>
    Dim MyList As New GUI.GTDBGrid
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' UpdateContext does nothing until Load sets this, because it reads TL, which is still Nothing
    ''' before then.
    ''' </summary>
    Private formLoaded As Boolean = False ' True when form is fully loaded

    Private ReportSort As String

    ''' <summary>
    ''' Loaded in LoadMessage; RefreshList shows it after the row count in the status bar.
    ''' </summary>
    Private StatusMessage As String
    ''' <summary>
    ''' Item numbers passed to FindMessage for the grid caption, window title and status text.
    ''' </summary>
    Private Enum ELabel
        EColCode = 0
        EColLabel = 1
        ETitle = 2
        EStatus = 3

    End Enum

    ' Columns definition.
    Private Const CCODE As Short = 0
    ''' <summary>
    ''' Column positions must match the field order in MakeReq's SELECT; colOrder compares them with
    ''' the clicked header index.
    ''' </summary>
    Private Const CCOMPANY As Short = 1
    Private Const CLABEL As Short = 2

    ''' <summary>
    ''' Item numbers passed to FindMessage for the report's title and column headings.
    ''' </summary>
    Private Enum ETax
        ERTitle = 0
        EREdit = 1
        EPGRCode = 3
        EPGRLabel = 4
        EPGRStartDate = 5
        EPGRRate = 6
    End Enum

    ''' <summary>
    ''' Set once in Load from the cashier permission "SGDTaxUpd"; it gates New and Delete.
    ''' </summary>
    Private AllowUpd As Boolean

    ''' <summary>
    ''' Open needs rows and at most one selected row. Delete needs the permission, rows, a current
    ''' tax not open in an mdiTax window and OwnTax over the selection; only the current row is
    ''' checked for being open here.
    ''' </summary>
    Private Sub UpdateContext()

        'Purpose : Set Menu - Toolbar and ShortCutMenu Accesssibility

        'Inputs  : None
        'Ouputs  : None

        If Not formLoaded Then Exit Sub

        cmdOpen.Enabled = (MyList.RowCount > 0) And (MyList.SelBookmarks.Count < 2)
        cmdNew.Enabled = AllowUpd
        cmdDelete.Enabled = AllowUpd And (MyList.RowCount > 0) And (Me.IsOpen(TL.Columns.Item(CCOMPANY).Text, TL.Columns.Item(CCODE).Text) Is Nothing) And OwnTax()
        cmdPrint.Enabled = (MyList.RowCount > 0)

    End Sub

    ''' <summary>
    ''' Admins always pass. Otherwise every selected tax must exist, belong to the active company
    ''' and have an empty ExternalRef; the first failure returns False. With no selected bookmarks
    ''' the loop never runs and the result is True.
    ''' </summary>
    Private Function OwnTax() As Boolean
        Dim AnEnum As IEnumerator
        Dim bm As Object

        If GGlobal.UI.Cashier.IsAdmin() Then

            OwnTax = True

        Else
            Dim Tax As New GData.GTax
            Dim TaxCode As New GBasic.GBString
            Dim CompanyCode As New GBasic.GBString

            AnEnum = MyList.SelBookmarks.GetEnumerator
            Do While AnEnum.MoveNext
                bm = AnEnum.Current
                TaxCode.Value = TL.Columns.Item(CCODE).CellText(CInt(bm))
                CompanyCode.Value = TL.Columns.Item(CCOMPANY).CellText(CInt(bm))

                If Not GDataGDGlobal_definst.GD.FindTax(CompanyCode, TaxCode, Tax) Then
                    OwnTax = False
                    Exit Function
                Else
                    If GGlobal.UI.Company.Code.Value <> Tax.CompanyCode.Value Then
                        OwnTax = False
                        Exit Function
                    End If

                    If Not String.IsNullOrEmpty(Tax.ExternalRef.Value) Then
                        OwnTax = False
                        Exit Function
                    End If
                End If
            Loop

            OwnTax = True

        End If
    End Function

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Deletes each selected tax after a Yes to the confirmation. Taxes open in an mdiTax window
    ''' are skipped silently, and the loop stops at the first lookup or delete failure and shows
    ''' GD.Error. Found starts True, so an empty selection or one where every tax is skipped shows
    ''' no error.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim AnEnum As IEnumerator
        Dim bm As Object
        Dim MyTax As New GData.GTax
        Dim Found As Boolean
        Dim TaxCode As New GBasic.GBString
        Dim CompanyCode As New GBasic.GBString
        Dim MyMessageBox As New GUI.GMessageBox
        Dim MyError As New GUI.GErrorMessage

        Found = True

        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            AnEnum = MyList.SelBookmarks.GetEnumerator
            Do While AnEnum.MoveNext
                bm = AnEnum.Current

                TaxCode.Value = TL.Columns.Item(CCODE).CellText(CInt(bm))
                CompanyCode.Value = TL.Columns.Item(CCOMPANY).CellText(CInt(bm))
                If Me.IsOpen(CompanyCode.Value, TaxCode.Value) Is Nothing Then

                    Found = GDataGDGlobal_definst.GD.FindTax(CompanyCode, TaxCode, MyTax)
                    If Found Then
                        Found = MyTax.Delete(True)
                    End If
                    If Not Found Then Exit Do
                End If

            Loop
            If Not Found Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If
            ' Stores the current bookmark before the reload so RefreshList can return to about the
            ' same row.
            GGlobal.ChangeCurRows(CStr(60), CStr(TL.Bookmark))
            RefreshList()
            UpdateContext()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub
    ''' <summary>
    ''' Opens a blank tax window in create mode; the list closes itself.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim mdiFrmTax As New mdiTax

        mdiFrmTax.Create = True
        mdiFrmTax.Show()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Uses the current row. If that tax already has a window, it is restored and focused instead
    ''' of opening a second one; the list closes in both cases.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim MyForm As System.Windows.Forms.Form
        Dim mdiFrmTax As mdiTax

        MyForm = Me.IsOpen(TL.Columns.Item(CCOMPANY).Text, TL.Columns.Item(CCODE).Text)

        If Not MyForm Is Nothing Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MyForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            MyForm.Focus()
            Me.Close()
        Else
            mdiFrmTax = New mdiTax

            mdiFrmTax.TaxCode.Value = TL.Columns.Item(CCODE).Text
            mdiFrmTax.TaxCompanyCode.Value = TL.Columns.Item(CCOMPANY).Text
            mdiFrmTax.Create = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
            mdiFrmTax.Show()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Report headings come from message group 118 and pass through VBtoCR before being quoted into
    ''' formulas. Rows are filtered by the same company condition as the grid, and the grid's sort
    ''' comes first, with period start date ascending second.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

        Dim Path As String = Nothing
        Dim ReportForm As New GUI.GReportDoc
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ReportForm.WindowTitle = GGlobal.MMessage.FindMessage(118, ETax.ERTitle)

        ReportForm.ReportTitle = GGlobal.MMessage.FindMessage(118, ETax.ERTitle)
        ReportForm.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(118, ETax.EREdit)) & " " & CStr(Now) & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        ReportForm.Formulas(1) = "FHRCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(118, ETax.EPGRCode)) & "'"
        ReportForm.Formulas(2) = "FHRLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(118, ETax.EPGRLabel)) & "'"
        ReportForm.Formulas(3) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
        ReportForm.Formulas(4) = "FHRStartDate='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(118, ETax.EPGRStartDate)) & "'"
        ReportForm.Formulas(5) = "FHRRate='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(118, ETax.EPGRRate)) & "'"
        ReportForm.Formulas(6) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR() & " (" & GGlobal.UI.Company.Code.VBtoCR() & ")'"

        ReportForm.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString() & ";TRUE"
        ' Uses the same company condition as MakeReq and CountReq so the report holds the rows the
        ' grid shows.
        ReportForm.SelectionFormula = "{Tax.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

        ' Sort goes here.
        Select Case colOrder
            ' As in MakeReq, the company column and any other index fall under Case Else.
            Case CCODE
                ReportForm.SortFields(0) = "{Tax.Code}" & IIf(descOrder, "-", "+")

            Case CLABEL
                ReportForm.SortFields(0) = "{Tax.Label}" & IIf(descOrder, "-", "+")

            Case Else
                ReportForm.SortFields(0) = "{Tax.CompanyCode}" & IIf(descOrder, "-", "+")

        End Select
        ReportForm.SortFields(1) = "{TaxPeriod.StartDate}" & "+"

        ' The report file name is read from configuration and joined to G7Path.
        GGlobal.Config.ReadString("TaxList", "Report", "", Path, False)
        ReportForm.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & Path
        ReportForm.WindowState = System.Windows.Forms.FormWindowState.Maximized
        ReportForm.Destination = GUI.GReportViewer.DestinationEnum.rptPreview
        ReportForm.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        ReportForm.Action = 1

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub frmTaxList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' The static flag is True only on the first activation, so the list is filled once and
        ' later activations return at once.
        Static DoneOnce As Boolean = True : If DoneOnce Then DoneOnce = False Else Exit Sub

        'Purpose : Fill the list - Set Menu - Toolbar and ShortCutMenu Accesssibility

        'Inputs  : None
        'Ouputs  : None

        On Error Resume Next

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        RefreshList()
        UpdateContext()
        cmdOpen.Focus()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


    ''' <summary>
    ''' Reloads the grid. A RowCount of -1 means the count is unknown, so CountReq supplies it. With
    ''' no saved position the grid goes to the first row; otherwise it moves by the saved bookmark.
    ''' If that move raises an error, for example because the saved row was deleted, the handler
    ''' steps back one row. Exit Sub keeps the handler from running after a successful move.
    ''' </summary>
    Private Sub RefreshList()
        MyList.Refresh()

        ' Count actual number of rows.
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If

        ' Update message area.
        GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)

        If MyList.RowCount > 0 Then
            If GGlobal.GetCurRows(CStr(60)) = "" Then
                TL.MoveFirst()
            Else
                On Error GoTo Error_Handler
                TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(60))))
                Exit Sub
Error_Handler:
                TL.MovePrevious()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves row count and bookmark so the position survives switching windows, and clears the
    ''' status text this form set.
    ''' </summary>
    Private Sub frmTaxList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate

        'Purpose : Save selected line

        'Inputs  : None
        'Ouputs  : None
        GGlobal.SaveCurRows(CStr(60), CShort(MyList.RowCount), CStr(TL.Bookmark))

        GGlobal.mdiMainForm.MyStatusBar.State(1, "")

    End Sub


    ' Fill up TL structure for this form
    Private Sub frmTaxList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        ' Frm must be set before CenterScreen can place the form.
        MyForm.Frm = Me
        MyForm.CenterScreen()

        ' Here you put the code to apply to open this form.
        ' This code is usually written for a new MDI window.

        AllowUpd = GGlobal.UI.Cashier.Allow("SGDTaxUpd")


        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Create your own grid in TDBGrid variable name

        MyList.List = Me.TDBGrid1
        ' From here TL is valid; UpdateContext and RefreshList depend on it.
        TL = MyList.List

        ' Set multiple select.
        MyList.MultipleSelect = True

        ' Request must correspond to column definition.
        MyList.Req = MakeReq()

        ' Column 0 must correspond to Bookmark of the request.
        ' DSN must correspond to your database: format is Odbc32 directory.
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.3)

        ' Binds each column to a field name returned by MakeReq's SELECT.
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CCOMPANY).DataField = "CompanyCode"
        TL.Columns(CLABEL).DataField = "Label"
        ' The company column stays in the grid even when hidden, because OwnTax, Delete and Open
        ' read CCOMPANY from it.
        If Not GGlobal.UI.Company.IsOtherConfigSuppliers() Then
            TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
        End If


        LoadMessage()

        ' Set only after the grid and captions exist, so the UpdateContext call below has effect.
        formLoaded = True

        ' Prepare context (overwrite where necessary)
        UpdateContext()

        ' Minimal size of form.
        Me.MinimumSize = Me.Size

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


    ''' <summary>
    ''' Column and button captions come from the global translator; label, title and status text
    ''' come from message group 60. Close shows the Cancel text.
    ''' </summary>
    Private Sub LoadMessage()

        TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        TL.Columns(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(60, ELabel.EColLabel)

        Me.Text = GGlobal.MMessage.FindMessage(60, ELabel.ETitle)
        StatusMessage = GGlobal.MMessage.FindMessage(60, ELabel.EStatus)

        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

    End Sub

    ''' <summary>
    ''' Builds the list query. For example, colOrder = CLABEL with descOrder True gives "... WHERE
    ''' CompanyCode &lt;company condition&gt; ORDER BY Label DESC, Tax.Code ASC". The trailing Code
    ''' ASC orders rows that share a Label or CompanyCode.
    ''' </summary>
    Private Function MakeReq() As String

        'Purpose : SQL request creation for the list

        Dim sSQL As String

        sSQL = "SELECT Code, CompanyCode, Label"
        sSQL = sSQL & " FROM Tax"

        sSQL = sSQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

        sSQL = sSQL & " ORDER BY "

        Select Case colOrder
            Case CCODE
                sSQL = sSQL & "Code"
                ReportSort = "Tax.Code"

            Case CLABEL
                sSQL = sSQL & "Label"
                ReportSort = "Tax.Label"

            Case Else
                sSQL = sSQL & "CompanyCode"
                ReportSort = "Tax.CompanyCode"

        End Select

        sSQL = sSQL & IIf(descOrder, " DESC", " ASC")
        sSQL = sSQL & ", Tax.Code ASC"
        ReportSort = ReportSort & IIf(descOrder, " DESC", " ASC")

        MakeReq = sSQL

    End Function

    ''' <summary>
    ''' Counts with the same WHERE as MakeReq so the count matches the grid; it returns 0 when the
    ''' query fails.
    ''' </summary>
    Private Function CountReq() As Integer

        Dim RDOQuery As GBasic.GMDBResultSet
        Dim StrSql As String
        Dim lErr As Integer

        RDOQuery = Nothing

        StrSql = "SELECT count(*) as Nbr "
        StrSql = StrSql & " FROM Tax "

        StrSql = StrSql & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

        If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(StrSql, RDOQuery, lErr) Then
            CountReq = CInt(RDOQuery.rdoColumns("Nbr").Value)
        Else
            CountReq = 0
        End If

        Return CountReq

    End Function

    Private Sub frmTaxList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancel is read and written back unchanged, so closing is never blocked; only the
        ' position is saved.
        Dim Cancel As Short = eventArgs.Cancel

        GGlobal.SaveCurRows(CStr(60), CShort(MyList.RowCount), CStr(TL.Bookmark))
        eventArgs.Cancel = Cancel

    End Sub

    Private Sub frmTaxList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        GGlobal.mdiMainForm.MyStatusBar.State(1, "")


    End Sub

    ''' <summary>
    ''' Double-click acts only when Open is enabled, so nothing happens on an empty grid or with
    ''' several rows selected.
    ''' </summary>
    Private Sub TDBGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick

        If cmdOpen.Enabled Then
            cmdOpen_Click(cmdOpen, New System.EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Scans MDI children whose type name is "mdiTax" and compares trimmed tax and company codes.
    ''' It returns the first match or Nothing.
    ''' </summary>
    Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object
        Dim Anenum As IEnumerator
        Dim MyForm As System.Windows.Forms.Form

        Anenum = GGlobal.mdiMainForm.MDIs.GetEnumerator

        While Anenum.MoveNext
            MyForm = Anenum.Current
            If TypeName(MyForm) = "mdiTax" Then
                If Trim(CType(MyForm, GUIData.mdiTax).TaxCode.Value) = Trim(Code) And Trim(CType(MyForm, GUIData.mdiTax).TaxCompanyCode.Value) = Trim(CompanyCode) Then
                    Return MyForm
                End If
            End If
        End While

        Return Nothing
    End Function

    Private Sub TDBGrid1_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        ' Adds the current row to the selection unless every row is already selected, so moving
        ' through the grid keeps the current row selected.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If

        UpdateContext()

    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange

        UpdateContext()

    End Sub

    ''' <summary>
    ''' Shared, so the sort chosen in one instance applies the next time the list opens.
    ''' </summary>
    Private Shared colOrder As Short = 0
    Private Shared descOrder As Boolean = False

    ''' <summary>
    ''' Clicking the sorted column reverses the direction, and a new column starts ascending. At
    ''' start colOrder is 0 and ascending, so a first click on Code switches to descending.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If e.ColIndex = colOrder Then
            descOrder = Not (descOrder)
        Else
            descOrder = False
        End If
        colOrder = CShort(e.ColIndex)

        MyList.Req = MakeReq()
        RefreshList()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown

        Dim KeyCode As Short = CShort(e.KeyCode)
        ' Dividing KeyData by &H10000 leaves the modifier bits: 0 for no modifier and 2 for
        ' Control alone.
        Dim ShiftKey As Short = CShort(e.KeyData \ &H10000)

        ' Delete with no modifier runs the Delete button only when it is enabled; Ctrl+A selects
        ' every row when any are visible.
        If (cmdDelete.Enabled) And (ShiftKey = 0) And (KeyCode = System.Windows.Forms.Keys.Delete) Then
            cmdDelete.PerformClick()
        ElseIf (ShiftKey = 2) And (KeyCode = System.Windows.Forms.Keys.A) And (TL.VisibleRows > 0) Then
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If

    End Sub



End Class
