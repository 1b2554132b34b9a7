' Lists advert records in a multi-select grid and lets the user filter them by code, sort them by
' clicking a column header, and open, create, delete or print them. Every query is limited by the
' company condition from ConfigCodeToSQLEgal. MakeReq builds the grid's SQL from the combo filter
' (MakeQueryLimit) and the shared sort state (MakeQueryOrderBy). RefreshList reruns that SQL, asks
' CountReq for the row count when the grid reports -1, and restores the row position saved under
' key "148". UpdateContext recomputes which buttons are available after loads, selection changes
' and refreshes, and does nothing until Load sets formLoaded. Printing rebuilds the same filter
' and sort in report syntax, so the report follows the grid.
Imports GUI.GDeclaration
Friend Class frmAdvertList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid column indexes; they must match the DataField assignments in Load (0 Code, 1
    ''' CompanyCode, 2 Label).
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CCOMPANY As Short = 1
    Private Const CLABEL As Short = 2

    ''' <summary>
    ''' Message indexes in group 148. EColCode (0) is also compared with colOrder in
    ''' MakeQueryOrderByForReport, where it matches CCODE.
    ''' </summary>
    Private Enum ELabel
        ETitle = 2 ' Define the top title index
        EColCode = 0 ' Point out the code column
        EColLabel = 1 ' Point out the label column
        EStatus = 3
        ELFrame = 9
        ELAdvertising = 10
    End Enum
    ''' <summary>
    ''' Message indexes in group 150, used for the print report's titles and headers; EREdit takes
    ''' the implicit value 1.
    ''' </summary>
    Private Enum EAdvert
        ERTitle = 0           ' Title of the window
        EREdit
        EPGRCode = 3
        EPGRLabel = 4
        EPGRStartDate = 5
        EPGRMessage = 6
    End Enum


    Private MyForm As New GUI.GForm
    Private MyList As New GUI.GTDBGrid

    ''' <summary>
    ''' The grid that MyList wraps, assigned in Load; every column and bookmark access goes through
    ''' it.
    ''' </summary>
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Private StatusMessage As String

    ''' <summary>
    ''' Shared, so the sort column and direction carry over to later instances of this form in the
    ''' same process.
    ''' </summary>
    Private Shared colOrder As Short = 0
    Private Shared descOrder As Boolean = False

    Private AllowUpd As Boolean

    ''' <summary>
    ''' Guards UpdateContext, because grid events can fire before Load has assigned TL.
    ''' </summary>
    Private formLoaded As Boolean = False

    Private Sub UpdateContext()

        If formLoaded Then
            ' Delete needs update permission, at least one row, no editor window open on the
            ' current row's advert (IsOpen takes company, then code), and OwnAdvert true for every
            ' selected row.
            cmdDelete.Enabled = AllowUpd And (TL.VisibleRows > 0) And (IsOpen(TL.Columns(1).Text, TL.Columns(0).Text) Is Nothing) And OwnAdvert()
            cmdNew.Enabled = AllowUpd
            ' Open is disabled once two or more rows are selected, since it acts only on the
            ' current row.
            cmdOpen.Enabled = (TL.VisibleRows > 0) And (Not MyList.SelBookmarks.Count >= 2)
            cmdPrint.Enabled = ((TL.VisibleRows > 0))
        End If

    End Sub

    ''' <summary>
    ''' Admins always pass. Otherwise each selected bookmark must resolve through FindAdvert to an
    ''' advert of the current company with an empty ExternalRef, and the first failure returns
    ''' False. An empty selection skips the loop and returns True.
    ''' </summary>
    Private Function OwnAdvert() As Boolean

        If GGlobal.UI.Cashier.IsAdmin() Then
            OwnAdvert = True
            Exit Function
        End If

        Dim lAdvert As New GData.GAdvert
        Dim lCode As New GBasic.GBString
        Dim lCompanyCode As New GBasic.GBString

        For Each lTrf As Object In MyList.SelBookmarks
            lCode.Value = TL.Columns(CCODE).CellText(CInt(lTrf))
            lCompanyCode.Value = TL.Columns(CCOMPANY).CellText(CInt(lTrf))
            If Not GDataGDGlobal_definst.GD.FindAdvert(lCompanyCode, lCode, lAdvert) Then
                OwnAdvert = False
                Exit Function
            End If
            If (GGlobal.UI.Company.Code.Value <> lAdvert.CompanyCode.Value) Then
                OwnAdvert = False
                Exit Function
            End If

            If Not String.IsNullOrEmpty(lAdvert.ExternalRef.Value) Then
                OwnAdvert = False
                Exit Function
            End If
        Next
        OwnAdvert = True
    End Function

    Private Sub cmdClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' After confirmation, deletes each selected advert that has no open editor window and stops at
    ''' the first lookup or delete failure. Adverts that are open are skipped without a message.
    ''' </summary>
    Private Sub CmdDelete_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdDelete.Click
        Dim lTrf As Object
        Dim lAdvert As New GData.GAdvert()
        Dim Ok As Boolean
        Dim lCode As New GBasic.GBString
        Dim lCompanyCode As New GBasic.GBString

        Ok = True

        Dim lMsgBox As New GUI.GMessageBox
        Dim lErrMsg As New GUI.GErrorMessage

        Dim m As ETypeMessageBox
        If GUI.GMessageBox.Display(m) = MsgBoxResult.Yes Then

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            For Each lTrf In Me.MyList.SelBookmarks
                lCode.Value = TL.Columns(CCODE).CellText(CInt(lTrf))
                lCompanyCode.Value = TL.Columns(CCOMPANY).CellText(CInt(lTrf))
                If IsOpen(lCompanyCode.Value, lCode.Value) Is Nothing Then
                    Ok = GDataGDGlobal_definst.GD.FindAdvert(lCompanyCode, lCode, lAdvert)
                    ' Delete is attempted only when FindAdvert found the record, so Ok reports
                    ' whichever step failed first.
                    If Ok Then Ok = lAdvert.Delete(True)

                    If Not Ok Then Exit For
                End If
            Next lTrf

            If Not Ok Then
                GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            Else
                ' Saves the current bookmark before RefreshList so that the refresh can reposition
                ' near it.
                GGlobal.ChangeCurRows("148", CStr(Me.TL.Bookmark))
                RefreshList()
                UpdateContext()
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If


        ' Runs whether or not the user confirmed, so the filter combo is always reloaded.
        LoadCombo()

    End Sub

    ''' <summary>
    ''' Opens an empty editor in create mode and closes the list.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdNew.Click
        Dim lfrm As New mdiAdvert
        lfrm.Create = True
        lfrm.Show()
        Me.Close()
    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOpen.Click
        ' If an editor already shows the current row's advert, that window is restored and
        ' focused. Otherwise a new editor is opened in edit mode on the row's code and company.
        Dim frm As System.Windows.Forms.Form = CType(IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text), System.Windows.Forms.Form)
        If Not (frm Is Nothing) Then
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            frm.WindowState = System.Windows.Forms.FormWindowState.Normal
            frm.Focus()
        Else
            Dim lfrm As New mdiAdvert
            lfrm.AdvertCode.Value = TL.Columns(CCODE).Text
            lfrm.AdvertCompanyCode.Value = TL.Columns(CCOMPANY).Text
            lfrm.Create = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
            lfrm.Show()
            Me.Close()
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdPrint.Click


        Dim destFichier As String = Nothing
        Dim lReport As New GUI.GReportDoc

        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        Dim lTitle As String = GGlobal.MMessage.FindMessage(150, EAdvert.ERTitle)

        ' The "filtered" suffix depends on a selected combo item, while MakeQueryLimitForReport
        ' filters on the combo text.
        If Not Me.GCombo.SelectedIndex = -1 Then

            lTitle = lTitle & " " & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUFiltered)))

        End If

        lReport.WindowTitle = lTitle
        lReport.ReportTitle = lTitle
        'REPORT formulas
        lReport.Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(150, EAdvert.EREdit)) & " " & Now & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
        lReport.Formulas(1) = "FHRCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(150, EAdvert.EPGRCode)) & "'"
        lReport.Formulas(2) = "FHRLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(150, EAdvert.EPGRLabel)) & "'"
        lReport.Formulas(3) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
        lReport.Formulas(4) = "FHRStartDate='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(150, EAdvert.EPGRStartDate)) & "'"
        lReport.Formulas(5) = "FHRMessage='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(150, EAdvert.EPGRMessage)) & "'"
        lReport.Formulas(6) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR() & " (" & GGlobal.UI.Company.Code.VBtoCR() & ")'"

        ' Parameter string in the form name;value;TRUE, carrying the company's
        ' IsOtherConfigSuppliers flag.
        lReport.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString & ";TRUE"

        lReport.SelectionFormula = MakeQueryLimitForReport()

        ' Sort fields are filled in collection order: the primary key at index 0, then the
        ' secondary code key if present.
        Dim c As Short = 0
        Dim lStr As String
        For Each lStr In MakeQueryOrderByForReport()
            lReport.SortFields(c) = lStr
            c = CShort(c + 1)
        Next

        ' The report file name is read from configuration section AdvertList, key Report, and
        ' resolved under G7Path.
        GGlobal.Config.ReadString("AdvertList", "Report", "", destFichier, False)
        lReport.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & destFichier

        lReport.WindowState = Windows.Forms.FormWindowState.Maximized
        lReport.Destination = GUI.GReportViewer.DestinationEnum.crptToWindow
        ' The report connects through the same DSN with the current session's user name and
        ' password.
        lReport.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        ' Setting Action to 1 starts output to the destination set above, a maximized window.
        lReport.Action = 1

        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdClear_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdClear.Click
        ' Clearing the text and rerunning the list query removes the code filter.
        Me.GCombo.Text = ""
        CommandList_Click(Me.CommandList, New System.EventArgs())
    End Sub

    Private Sub CommandList_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CommandList.Click
        ' Rebuilds the query from the current filter and sort. A RowCount of -1 means the grid has
        ' no count yet, so CountReq supplies it. Unlike RefreshList, this does not restore the
        ' saved row.
        Me.MyList.Req = MakeReq()
        Me.MyList.Refresh()
        If Me.MyList.RowCount = -1 Then
            Me.MyList.RowCount = CountReq()
        End If
        GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(Me.MyList.RowCount) & " " & Me.StatusMessage)
        UpdateContext()
    End Sub

    Private Sub frmAdvertList_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
        ' The Static flag persists across activations, so the refresh below runs only on the first
        ' activation.
        Static bFirstActivation As Boolean = True
        If bFirstActivation Then
            bFirstActivation = False
        Else
            Exit Sub
        End If
        ' Errors in the refresh are ignored, so the cursor is still restored afterwards.
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Refresh()
        RefreshList()
        UpdateContext()
        Me.cmdOpen.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub RefreshList()
        Me.MyList.Refresh()
        If Me.MyList.RowCount = -1 Then
            Me.MyList.RowCount = CountReq()
        End If
        GGlobal.mdiMainForm.MyStatusBar.State(1, Me.MyList.RowCount & " " & Me.StatusMessage)
        If Me.MyList.RowCount > 0 Then
            ' With no saved position the grid goes to the first row. Otherwise MoveRelative(0,
            ' bookmark) lands on the saved bookmark; for example, a saved "12" gives
            ' MoveRelative(0, 12).
            If GGlobal.GetCurRows("148") = "" Then
                TL.MoveFirst()
            Else
                ' If the saved bookmark no longer exists (for example after a delete), the error
                ' handler moves to the previous row instead.
                On Error GoTo L0
                TL.MoveRelative(0, CInt(GGlobal.GetCurRows("148")))
                Exit Sub
L0:
                TL.MovePrevious()
            End If
        End If
    End Sub

    Private Sub frmAdvertList_Deactivate(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Deactivate
        ' Saves the row count and current bookmark under "148" so that RefreshList can restore the
        ' position later, then clears status slot 1.
        GGlobal.SaveCurRows("148", CShort(Me.MyList.RowCount), CStr(Me.TL.Bookmark))

        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    Private Sub frmAdvertList_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Order matters here: TL is taken from MyList before Init and before the column DataFields
        ' are set, and formLoaded is set only after the combo is filled.
        MyForm.Frm = Me

        MyForm.CenterScreen()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Me.AllowUpd = GGlobal.UI.Cashier.Allow("SGDAdvertUpd")
        Me.MyList.List = Me.TDBGrid1
        Me.TL = Me.MyList.List
        Me.MyList.MultipleSelect = True
        Me.MyList.Req = MakeReq()
        Me.MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.3)
        Me.TL.Columns(0).DataField = "Code"
        Me.TL.Columns(1).DataField = "CompanyCode"
        Me.TL.Columns(2).DataField = "Label"

        ' The company column is shown only when the company uses other-configuration suppliers.
        If Not GGlobal.UI.Company.IsOtherConfigSuppliers() Then
            Me.TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
        End If

        LoadMessage()

        LoadCombo()

        formLoaded = True

        UpdateContext()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Column captions, the window title, the status suffix and the button texts come from message
    ''' group 148 or from the global translator.
    ''' </summary>
    Private Sub LoadMessage()

        Me.TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        Me.TL.Columns(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)

        Me.TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(148, ELabel.EColLabel)

        Me.Text = GGlobal.MMessage.FindMessage(148, ELabel.ETitle)
        Me.StatusMessage = GGlobal.MMessage.FindMessage(148, ELabel.EStatus)

        Me.cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        Me.cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        Me.cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        Me.cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        Me.cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        Me.Frame.Text = GGlobal.MMessage.FindMessage(148, ELabel.ELFrame)
        Me.LabelAdvert.Text = GGlobal.MMessage.FindMessage(148, ELabel.ELAdvertising)
        Me.CommandList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        Me.cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
    End Sub

    ''' <summary>
    ''' Example with no filter, colOrder 0 and ascending order: "SELECT Code, CompanyCode, Label
    ''' FROM Advert WHERE CompanyCode&lt;cond&gt; ORDER BY Advert.Code ASC ,Advert.Code ASC".
    ''' </summary>
    Private Function MakeReq() As String

        Dim lCondFamily As New GBasic.GBString

        Dim lsql As String = "SELECT Code, CompanyCode, Label" & _
        " FROM Advert" & _
        " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True) & _
        MakeQueryLimit() & " ORDER BY " & MakeQueryOrderBy()


        MakeReq = lsql
    End Function

    ''' <summary>
    ''' colOrder 0 sorts by Code, 2 by Label, and any other value by CompanyCode. Code ascending is
    ''' always added as the secondary key. Example: colOrder 2 with descOrder True gives
    ''' "Advert.Label DESC ,Advert.Code ASC".
    ''' </summary>
    Private Function MakeQueryOrderBy() As String
        Dim lStr As String


        Select Case colOrder
            Case 0
                lStr = "Code"
            Case CLABEL
                lStr = "Label"
            Case Else
                lStr = "CompanyCode"
        End Select

        lStr = lStr & IIf(descOrder, " DESC", " ASC")
        'Ordonner par libellé : faire un critère secondaire
        ' sur le code.
        lStr = lStr & " ,Advert.Code ASC"

        ' Only the primary key gets the "Advert." prefix here; the secondary key already carries
        ' it.
        MakeQueryOrderBy = "Advert." & lStr

    End Function
    Private Function MakeQueryLimit() As String
        Dim sqlStr As String = Nothing
        Dim lFilter As New GBasic.GBString
        ' A blank or whitespace-only combo returns Nothing, which concatenates as an empty string,
        ' so the WHERE clause keeps only the company condition.
        If Trim(Me.GCombo.Text) <> "" Then
            lFilter.Value = Me.GCombo.Text
            sqlStr = " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Advert.Code", lFilter.TranslateLikeCriteria(True), False)
        End If
        MakeQueryLimit = sqlStr
    End Function

    ''' <summary>
    ''' Builds the report sort fields as "{Advert.X}" followed by + or -. Code ascending is added
    ''' only when the primary key is not Code. Example: colOrder 1 descending gives
    ''' {Advert.CompanyCode}- then {Advert.Code}+.
    ''' </summary>
    Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
        Dim lReqLimitCol As New GBasic.GGenericCollection(Of String)
        Dim lStr As String = String.Empty

        Select Case colOrder
            Case 0
                lStr = "{Advert.Code}"
            Case CLABEL
                lStr = "{Advert.Label}"
            Case Else
                lStr = "{Advert.CompanyCode}"
        End Select

        lStr = lStr & IIf(descOrder, "-", "+")
        lReqLimitCol.Add(lStr, Nothing, Nothing, Nothing)

        If Not colOrder = ELabel.EColCode Then
            lReqLimitCol.Add("{Advert.Code}+", Nothing, Nothing, Nothing)
        End If

        MakeQueryOrderByForReport = lReqLimitCol
    End Function

    ''' <summary>
    ''' Mirrors the WHERE clause of MakeReq in report syntax: the company condition always, plus the
    ''' code filter when the combo text is not blank.
    ''' </summary>
    Private Function MakeQueryLimitForReport() As String
        Dim sqlStr As String = String.Empty
        Dim lFilter As New GBasic.GBString
        sqlStr = "{Advert.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        If Trim(Me.GCombo.Text) <> "" Then
            lFilter.Value = Me.GCombo.Text
            sqlStr = sqlStr & " AND " & GBasicGBGlobal_definst.GB.CreateCRLimitation(True, "{Advert.Code}", lFilter.TranslateLikeCRCriteria(True), False)
        End If

        MakeQueryLimitForReport = sqlStr
    End Function

    ''' <summary>
    ''' Uses the same WHERE clause as MakeReq without ORDER BY, and returns 0 when the query fails.
    ''' </summary>
    Private Function CountReq() As Integer
        Dim req As String
        Dim RdoScope As GBasic.GMDBResultSet = Nothing ' Used to get the max number of rows

        req = "SELECT count(*) as Nbr"
        req = req & " FROM Advert"
        req = req & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        req = req & MakeQueryLimit()

        If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(req, RdoScope, 0) Then
            CountReq = CInt(RdoScope.rdoColumns("Nbr").Value)
            RdoScope.Close()
        Else
            CountReq = 0
        End If

    End Function
    Private Sub frmAdvertList_Closing(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancel is passed through unchanged. The handler only saves the row position, as
        ' Deactivate does.
        Dim Cancel As Short = CShort(eventArgs.Cancel)

        GGlobal.SaveCurRows("148", CShort(Me.MyList.RowCount), CStr(Me.TL.Bookmark))
        eventArgs.Cancel = CBool(Cancel)

    End Sub
    Private Sub frmAdvertList_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Closed
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    Private Sub GCombo_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles GCombo.Enter
        ' While the combo has focus, Enter runs the list query; GCombo_Leave makes Open the
        ' default button again.
        Me.AcceptButton = CommandList
    End Sub

    ''' <summary>
    ''' Passage par les champs
    ''' </summary>
    Private Sub GCombo_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles GCombo.Leave
        Me.AcceptButton = cmdOpen
    End Sub
    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' A double-click opens the advert only when Open is enabled, so it obeys the same rules as
        ' the button.
        If Me.cmdOpen.Enabled = True Then
            Me.cmdOpen.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Scans the MDI children for an mdiAdvert whose trimmed code and company equal the trimmed
    ''' arguments, and returns the first match or Nothing.
    ''' </summary>
    Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object
        Dim frm As Object

        For Each frm In GGlobal.mdiMainForm.MDIs
            If TypeName(frm) = "mdiAdvert" Then
                If Trim(CType(frm, mdiAdvert).AdvertCode.Value) _
                = Trim(Code) And _
                Trim(CType(frm, mdiAdvert).AdvertCompanyCode.Value) _
                = Trim(CompanyCode) Then
                    IsOpen = frm
                    Exit Function
                End If
            End If
        Next
        IsOpen = Nothing

    End Function
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        ' Adds the current bookmark to the selection while the selection count is below the row
        ' count, then refreshes the buttons.
        If Me.MyList.SelBookmarks.Count < Me.MyList.RowCount Then
            Me.MyList.SelBookmarks.Add(Me.TL.Bookmark, Nothing, Nothing, Nothing)
        End If
        UpdateContext()

    End Sub
    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Clicking the current sort column toggles the direction; clicking another column starts
        ' it ascending.
        If e.ColIndex = colOrder Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If
        colOrder = CShort(e.ColIndex)
        Me.MyList.Req = MakeReq()
        RefreshList()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub LoadCombo()
        ' The combo lists every advert under the company condition, ordered by code then company,
        ' regardless of the current filter.
        Dim req As String = "SELECT Code, CompanyCode, Label "
        req = req & " FROM Advert"
        req = req & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        req = req & " ORDER BY Code, CompanyCode"

        Me.GCombo.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), req, "Code", "CompanyCode", "Label"))

    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim a As Short = CShort(e.KeyCode)
        ' Dividing KeyData by &H10000 leaves only the modifier bits: 0 means no modifier and 2
        ' means Control (Keys.Control is &H20000). Delete alone clicks Delete when it is enabled,
        ' and Ctrl+A moves to the first row and selects all rows.
        Dim s As Short = CShort(e.KeyData \ &H10000)

        If Me.cmdDelete.Enabled And (s = 0) And (a = System.Windows.Forms.Keys.Delete) Then
            Me.cmdDelete.PerformClick()
        ElseIf (s = 2) And (a = System.Windows.Forms.Keys.A) And (Me.TL.VisibleRows > 0) Then
            Me.TL.MoveFirst()
            Me.MyList.SelectAllRows()
            Me.UpdateContext()
        End If

    End Sub
End Class
