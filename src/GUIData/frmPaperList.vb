' Lists the paper records of the current company configuration in a multi-select grid and lets the
' user open, create, delete or print them. Load binds the grid to the query from MakeReq, the
' first Activated call fills it through RefreshList, and each selection change goes through
' UpdateContext to enable the buttons. Open and New hand off to an mdiPaper window and close this
' list, while IsOpen finds a window already showing a code and company so it is reused and not
' deleted. The sort column and direction are Shared, so a header click changes the grid query, the
' report sort and the order seen by later instances. The current row is saved on deactivate,
' delete and close and restored by RefreshList.
Imports GUI

Friend Class frmPaperList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MyList holds the grid's query, rows and selection; TL is the same grid, reached directly
    ''' once Load assigns it.
    ''' </summary>
    Dim MyForm As New GUI.GForm
    Dim MyList As New GUI.GTDBGrid
    Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' TL is Nothing until Load assigns it, so UpdateContext does nothing until this flag is set at
    ''' the end of Load.
    ''' </summary>
    Dim formLoaded As Boolean = False ' True if form is loaded

    Dim StatusMessage As String
    ''' <summary>
    ''' Written by MakeReq as the SQL form of the current sort, for example "Paper.Label DESC"; the
    ''' report takes its sort fields from MakeQueryOrderByForReport instead.
    ''' </summary>
    Dim ReportSort As String

    ''' <summary>
    ''' Indexes into the paper list message file, read by LoadMessage.
    ''' </summary>
    Private Enum ELabel
        EColCode
        EColLabel
        ETitle
        EStatus
    End Enum

    ''' <summary>
    ''' Indexes into the paper report message file used by cmdPrint; index 2 is skipped, so EPGRCode
    ''' is 3 and the members count up to EPGRLastNbr at 14.
    ''' </summary>
    Private Enum EPaper
        ERTitle = 0
        EREdit
        EPGRCode = 3
        EPGRLabel
        EPGRStock
        EPGRQuantity
        EPGRYes
        EPGRNo
        EPGRSeqNum
        EPGRPrice
        EPGRCashdeskFill
        EPGRFillingDate
        EPGR1stNbr
        EPGRLastNbr ' 14
    End Enum

    ''' <summary>
    ''' Grid column indexes; they follow the SELECT order in MakeReq (Code, CompanyCode, Label) and
    ''' the header index stored in colOrder.
    ''' </summary>
    Const CCODE As Short = 0
    Const CCOMPANY As Short = 1
    Const CLABEL As Short = 2
    ''' <summary>
    ''' Set once in Load from the cashier's "SGDPaperUpd" right; it gates New and Delete.
    ''' </summary>
    Dim AllowUpd As Boolean

    ''' <summary>
    ''' Shared, so the sort picked by a header click outlives this form: 0 sorts by Code, 1 by
    ''' CompanyCode, 2 by Label.
    ''' </summary>
    Private Shared colOrder As Short = 0
    Private Shared descOrder As Boolean = False

    ''' <summary>
    ''' Delete needs the update right, at least one row, no mdiPaper window open on the current row,
    ''' and every selected paper owned by the current company. VB And does not short-circuit, so
    ''' IsOpen and OwnPaper run on every call even when AllowUpd is False. Open needs exactly one
    ''' selected row.
    ''' </summary>
    Private Sub UpdateContext()
        If formLoaded Then
            cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And _
                (IsOpen(TL.Columns.Item(CCOMPANY).Text, TL.Columns.Item(CCODE).Text) Is Nothing) And OwnPaper()
            cmdNew.Enabled = AllowUpd
            cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count = 1
            cmdPrint.Enabled = (TL.VisibleRows > 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when nothing is selected. A paper that is not found, or is found under a
    ''' different company, stops the loop with False.
    ''' </summary>
    Private Function OwnPaper() As Boolean
        Dim A As Boolean = True
        Dim PaperRecord As New GData.GPaper
        Dim Paper As New GBasic.GBString
        Dim CompanyCode As New GBasic.GBString
        ' Each selected bookmark is read through CellText; the same GBString objects are refilled
        ' on each pass.
        For Each row As Object In MyList.SelBookmarks
            'Lecture du paper.
            Paper.Value = TL.Columns.Item(CCODE).CellText(row)
            CompanyCode.Value = TL.Columns.Item(CCOMPANY).CellText(row)
            A = GDataGDGlobal_definst.GD.FindPaper(CompanyCode, Paper, PaperRecord)
            If Not A Then Exit For
            ' Compares the company stored on the record, not the grid cell; for example a
            ' selection holding a paper of another company returns False at that row and Delete
            ' stays disabled.
            If A And UI.Company.Code.Value <> PaperRecord.CompanyCode.Value Then
                A = False
                Exit For
            End If
        Next row
        Return A
    End Function

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes every selected paper after confirmation, stopping at the first failure, then reloads
    ''' the list and restores a nearby row.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        'Demande de confirmation de suppression
        Dim PaperRecord As New GData.GPaper
        Dim A As Boolean
        Dim Paper As GBasic.GBString
        Paper = New GBasic.GBString
        Dim CompanyCode As New GBasic.GBString
        A = True
        Dim MyMsg As New GUI.GMessageBox
        Dim Err As New GUI.GErrorMessage
        ' Only a Yes answer to the confirmation box deletes anything; otherwise the list is left
        ' untouched.
        If MyMsg.Display(0) = MsgBoxResult.Yes Then
            Dim row As Object
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' Suppression des values
            For Each row In MyList.SelBookmarks
                Paper.Value = TL.Columns.Item(CCODE).CellText(row)
                CompanyCode.Value = TL.Columns.Item(CCOMPANY).CellText(row)
                ' A paper shown in an open mdiPaper window is skipped without error and A keeps
                ' its previous value, so a selection of only open papers reports no failure.
                If (IsOpen(CompanyCode.Value, Paper.Value) Is Nothing) Then
                    ' Lecture du Paper.
                    A = GDataGDGlobal_definst.GD.FindPaper(CompanyCode, Paper, PaperRecord)
                    If A Then
                        ' Delete runs only when FindPaper found the record; A then holds that
                        ' deletion's outcome.
                        A = PaperRecord.Delete(True)
                    End If
                    ' Papers deleted before the failing one stay deleted; the single error shown
                    ' afterwards comes from GD.Error.
                    If Not A Then Exit For
                End If
            Next row
            If Not A Then
                Err.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If
            ' Stores the current bookmark before RefreshList so the list returns to the same
            ' position rather than the top.
            ChangeCurRows(EGGUIDypeForm.ETFPaperList, CType(TL.Bookmark, String))    ' Le currentLigne devient le ligne courante
            RefreshList()
            UpdateContext()
            Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Opens an empty mdiPaper in create mode and closes the list; the list is rebuilt when it is
    ''' opened again.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim Y As New mdiPaper
        Y.Create = True
        Y.Show()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uses the current row's cells (Columns.Text), which UpdateContext guarantees is the only
    ''' selected row.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim W As System.Windows.Forms.Form
        Dim X As mdiPaper
        ' An existing window for the same paper is restored and focused instead of opening a
        ' second one.
        W = IsOpen(TL.Columns.Item(CCOMPANY).Text, TL.Columns.Item(CCODE).Text)
        If Not (W Is Nothing) Then
            ' Ouverture renvoie la feuille déjà existante si elle existe déjà
            Cursor = System.Windows.Forms.Cursors.Default
            W.WindowState = System.Windows.Forms.FormWindowState.Normal
            W.Focus()
            Me.Close()
        Else
            X = New mdiPaper
            X.PaperCode.Value = TL.Columns.Item(CCODE).Text
            X.PaperCompanyCode.Value = TL.Columns.Item(CCOMPANY).Text
            X.Create = False
            Cursor = System.Windows.Forms.Cursors.Default
            X.Show()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds and shows the paper report with captions from the report message file and the same
    ''' company filter and sort as the grid.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim ReportFile As String
        Dim Item As String
        Dim W As GUI.GReportDoc
        W = New GUI.GReportDoc

        Dim CToReadSort As Short
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        W.WindowTitle = MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.ERTitle)
        W.ReportTitle = MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.ERTitle)
        With W
            ' Each formula has the form Name='text'; every text passes through VBtoCR before being
            ' quoted. Formula 0 combines the edit caption, the current time and the active season
            ' label.
            .Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EREdit)) & " " & Now() & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
            .Formulas(1) = "FPHCode='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRCode)) & "'"
            .Formulas(2) = "FPHLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRLabel)) & "'"
            .Formulas(3) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
            .Formulas(4) = "FPHStock='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRStock)) & "'"
            .Formulas(5) = "FPHQuantity='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRQuantity)) & "'"
            .Formulas(6) = "FYes='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRYes)) & " '"
            .Formulas(7) = "FNo='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRNo)) & " '"
            .Formulas(8) = "Sequential='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRSeqNum)) & " '"
            .Formulas(9) = "Price_title='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRPrice)) & " '"
            .Formulas(10) = "CashDesk_Stock='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRCashdeskFill)) & " '"
            .Formulas(11) = "Date='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRFillingDate)) & " '"
            .Formulas(12) = "First='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGR1stNbr)) & " '"
            .Formulas(13) = "Last='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRLastNbr)) & " '"
            .Formulas(14) = "Quantity='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRQuantity)) & " '"
            .Formulas(15) = "Stock='" & GBasicGBGlobal_definst.GB.VBtoCR(MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperReport, EPaper.EPGRStock)) & " '"
            ' The company name followed by its code in brackets, for example "Name (C1)".
            .Formulas(16) = "FRHCompany='" & UI.Company.Name.VBtoCR() & " (" & UI.Company.Code.VBtoCR() & ")" & "'"
            ' The parameter string is name;value;TRUE, here carrying the company's
            ' IsOtherConfigSuppliers flag.
            .ParameterFields(0) = "PIsOtherConfigSuppliers;" & UI.Company.IsOtherConfigSuppliers.ToString() & ";TRUE"
            ' Same company condition as MakeReq, so the report holds the rows the grid lists.
            .SelectionFormula = "{Paper.CompanyCode} " & UI.Company.ConfigCodeToSQLEgal(True)

            CToReadSort = 0

            ' Sort fields are filled from index 0 in the order MakeQueryOrderByForReport returns
            ' them.
            For Each Item In MakeQueryOrderByForReport()
                .SortFields(CToReadSort) = Item
                CToReadSort = CToReadSort + 1
            Next

            'Selon la lecture dans le fichier config
            Config.ReadString("PaperList", "Report", "", ReportFile, False)
            .ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & ReportFile

            .WindowState = System.Windows.Forms.FormWindowState.Maximized
            .Destination = CType(0, GReportViewer.DestinationEnum)

            ' The connection is set first for the "Stock" subreport and then, with
            ' SubreportToChange cleared, for the main report; both use the data DSN with the
            ' session user name and password.
            .SubreportToChange = "Stock"
            .Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";" & "UID=" & GBasicGBGlobal_definst.GB.UserName & ";" & "PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
            .SubreportToChange = ""
            .Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";" & "UID=" & GBasicGBGlobal_definst.GB.UserName & ";" & "PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
            .Action = 1
        End With
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub frmPaperList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Static is kept per form instance, so the list is filled only on this form's first
        ' activation; later activations keep the loaded rows.
        Static mFirstTime As Boolean = True

        If mFirstTime Then
            mFirstTime = False
            ' An error while filling the list is shown to the user; the buttons are still set.
            Try
                Cursor = System.Windows.Forms.Cursors.WaitCursor

                ' Errors raised while loading are shown in a message box; Finally still sets the
                ' buttons and focus.
                RefreshList()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Finally
                UpdateContext()

                'Passage du focus au bouton de validation.
                cmdOpen.Focus()

                Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reloads the grid rows, shows the count in the status bar and moves to the saved row.
    ''' </summary>
    Private Sub RefreshList()
        MyList.Refresh()

        ' A RowCount of -1 means the count is not yet known, so CountReq supplies it from the
        ' database.
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If
        ' Status bar panel 1 shows the count then the message, for example "12 " followed by
        ' StatusMessage.
        mdiMainForm.MyStatusBar.State(1, (MyList.RowCount & " " + StatusMessage))
        ' With no rows there is nothing to position on and the grid is left as is.
        If MyList.RowCount <= 0 Then
            Exit Sub
        End If

        ' Positionnement sur le current ligne
        If GetCurRows(EGGUIDypeForm.ETFPaperList) = "" Then
            TL.MoveFirst()
        Else
            ' A saved value that does not convert to Integer, or a row that no longer exists after
            ' a delete, jumps to L0 and the grid moves back one row instead.
            On Error GoTo L0
            TL.MoveRelative(0, CType(GetCurRows(EGGUIDypeForm.ETFPaperList), Integer))
            Exit Sub
L0:
            TL.MovePrevious()
        End If

    End Sub

    Private Sub frmPaperList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate
        ' Saves row count and bookmark so RefreshList can return here, and clears the status bar
        ' that other forms share.
        SaveCurRows(EGGUIDypeForm.ETFPaperList, MyList.RowCount, CType(TL.Bookmark, String)) ' Sauvegarde du tableau courant
        mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    ''' <summary>
    ''' Order matters: the grid must be assigned to MyList before TL is taken from it, and Req must
    ''' be set before Init fills the grid.
    ''' </summary>
    Private Sub frmPaperList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        MyForm.CenterScreen()  'on affiche la feuille au millieu de la feuille mère
        AllowUpd = UI.Cashier.Allow("SGDPaperUpd")

        Cursor = System.Windows.Forms.Cursors.WaitCursor
        MyList.List = Me.TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = True
        MyList.Req = (MakeReq())
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.3)            ' remplissage du tableau

        TL.RecordSelectors = True
        TL.AllowRowSelect = True

        ' DataField names must match the column names in MakeReq's SELECT.
        TL.Columns.Item(CCODE).DataField = "Code"
        TL.Columns.Item(CCOMPANY).DataField = "CompanyCode"
        TL.Columns.Item(CLABEL).DataField = "Label"

        ' The company column is hidden unless the company works with other configuration
        ' suppliers, where several companies' papers can appear.
        If Not UI.Company.IsOtherConfigSuppliers Then
            TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
        End If

        LoadMessage()    'affectation des messages
        ' Set only after the grid is bound so UpdateContext can read TL.
        formLoaded = True
        UpdateContext()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Code and company captions come from the global messages; the label caption, title and status
    ''' text from the paper list message file.
    ''' </summary>
    Private Sub LoadMessage()
        TL.Columns.Item(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColCode)
        TL.Columns.Item(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUColCompanyCode)
        TL.Columns.Item(CLABEL).Caption = MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperList, ELabel.EColLabel)

        Text = MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperList, ELabel.ETitle)
        StatusMessage = MMessage.FindMessage(EGGUIDypeMessageFiles.EMFPaperList, ELabel.EStatus)
        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
    End Sub

    ''' <summary>
    ''' Example: colOrder 2 with descOrder True gives "... ORDER BY Paper.Label DESC ,Paper.Code
    ''' ASC" and ReportSort "Paper.Label DESC"; any other index falls back to Code.
    ''' </summary>
    Private Function MakeReq() As String
        MakeReq = "SELECT Code, CompanyCode, Label"
        MakeReq = MakeReq & " FROM Paper"
        'Selon la config { }
        MakeReq = MakeReq & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)

        MakeReq = MakeReq & " ORDER BY "
        Select Case colOrder
            Case 1
                MakeReq = MakeReq & "Paper.CompanyCode"
                ReportSort = "Paper.CompanyCode"
            Case 2
                MakeReq = MakeReq & "Paper.Label"
                ReportSort = "Paper.Label"
            Case Else
                MakeReq = MakeReq & "Paper.Code"
                ReportSort = "Paper.Code"
        End Select

        MakeReq = MakeReq & IIf(descOrder, " DESC", " ASC")
        ' Code is always added as a tie-break so rows with equal company or label keep a stable
        ' order.
        MakeReq = MakeReq & " ,Paper.Code ASC"
        ReportSort = ReportSort & IIf(descOrder, " DESC", " ASC")
    End Function

    ''' <summary>
    ''' Report sort fields use "+" for ascending and "-" for descending; for example colOrder 1 with
    ''' descOrder True returns "{Paper.CompanyCode}-" then "{Paper.Code}+".
    ''' </summary>
    Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
        Dim Items As New GBasic.GGenericCollection(Of String)
        Select Case colOrder
            Case 1
                Items.Add("{Paper.CompanyCode}" & IIf(descOrder, "-", "+"), Nothing, Nothing, Nothing)
            Case 2
                Items.Add("{Paper.Label}" & IIf(descOrder, "-", "+"), Nothing, Nothing, Nothing)
            Case Else
                Items.Add("{Paper.Code}" & IIf(descOrder, "-", "+"), Nothing, Nothing, Nothing)
        End Select

        ' When sorting by Code there is no second field, since the first one already is Code.
        If colOrder <> 0 Then
            Items.Add("{Paper.Code}+", Nothing, Nothing, Nothing)
        End If
        Return Items
    End Function

    ''' <summary>
    ''' Counts the papers under the same company condition as MakeReq; returns 0 when the query
    ''' fails.
    ''' </summary>
    Private Function CountReq() As Integer
        Dim Req As String
        Dim Result As GBasic.GMDBResultSet = Nothing

        CountReq = 0
        'Selon la config { }
        Req = "SELECT count(*) as Nbr FROM Paper "
        Req = Req & " WHERE CompanyCode " & UI.Company.ConfigCodeToSQLEgal(True)

        If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req, Result, 0) Then
            ' Result is read and closed only when the query succeeded.
            CountReq = CType(Result.rdoColumns("Nbr").Value, Integer)
            Result.Close()
        End If
    End Function

    Private Sub frmPaperList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim Cancel As Short = eventArgs.Cancel

        ' Saving the position here lets the next instance of the list reopen on the same row.
        SaveCurRows(EGGUIDypeForm.ETFPaperList, MyList.RowCount, CType(TL.Bookmark, String)) ' Sauvegarde du tableau courant

        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmPaperList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    ''' <summary>
    ''' Double-click opens only when cmdOpen is enabled, that is with exactly one row selected.
    ''' </summary>
    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick

        If cmdOpen.Enabled Then
            cmdOpen.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Scans the MDI child windows for an mdiPaper whose code and company match after trimming, so
    ''' "P1  " matches "P1"; returns that window or Nothing.
    ''' </summary>
    Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object
        Dim F As Object

        For Each F In mdiMainForm.MDIs
            If (TypeName(F) = "mdiPaper") Then
                If (Trim(CType(F, mdiPaper).PaperCode.Value) = Trim(Code)) And (Trim(CType(F, mdiPaper).PaperCompanyCode.Value) = Trim(CompanyCode)) Then
                    Return F
                End If
            End If
        Next F
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the row moved to into the selection while the selection holds fewer bookmarks than
    ''' there are rows, so keyboard movement keeps the current row selected.
    ''' </summary>
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Clicking the sorted column toggles the direction; another column starts ascending. Example:
    ''' two clicks on Label give Label DESC. The query is rebuilt before RefreshList reloads it.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        If e.ColIndex = colOrder Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If
        colOrder = e.ColIndex
        MyList.Req = MakeReq()
        RefreshList()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim ControlState As Short
        Dim Key As Short

        Key = e.KeyCode
        ' Dividing KeyData by &H10000 leaves the modifier bits: 1 for Shift, 2 for Control, 4 for
        ' Alt.
        ControlState = e.KeyData \ &H10000

        ' Delete without modifiers acts only when the Delete button is enabled, so it keeps the
        ' same rules.
        If cmdDelete.Enabled And ControlState = 0 And Key = Keys.Delete Then
            cmdDelete.PerformClick()
        ElseIf (ControlState = 2 And Key = Keys.A And TL.VisibleRows > 0) Then
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If
    End Sub

End Class
