' Lists the currencies of the active company configuration in a multi-select grid and lets the
' user open, create, delete or print them. Load binds the grid and its query; the first Activated
' call fills it through RefreshList, and every grid or button event ends in UpdateContext to
' re-enable the commands. The sort column and direction are Shared, so they persist across
' instances and feed both the grid query (MakeReq) and the report sort
' (MakeQueryOrderByForReport). The current row is saved under key 55 on Deactivate and Closing,
' and RefreshList restores it. Open and New hand off to an mdiCurrency window and close this list.
Option Strict Off
Option Explicit On
Friend Class frmCurrencyList
    Inherits System.Windows.Forms.Form
    Private MyForm As New GUI.GForm
    Private MyList As New GUI.GTDBGrid
    ''' <summary>
    ''' Set in Load to the same grid object as MyList.List; anything touching it must run after
    ''' Load, which is why UpdateContext checks formLoaded.
    ''' </summary>
    Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Private StatusMessage As String
    ''' <summary>
    ''' Grid column positions. Load binds each one to its data field by name and hides column CCODE
    ''' (0).
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CLABEL As Short = 3
    Private Const CCODEA As Short = 1
    Private Const CCOMPANY As Short = 2
    Private AllowUpd As Boolean
    ''' <summary>
    ''' Shared, so a sort chosen by header click survives closing and reopening the form. colOrder 3
    ''' (CLABEL) sorts by Label and any other value by CodeAlpha; the default is CodeAlpha
    ''' ascending.
    ''' </summary>
    Private Shared colOrder As Short = 1
    Private Shared descOrder As Boolean = False
    ''' <summary>
    ''' Grid events can fire before Load has assigned TL; until this is True, UpdateContext does
    ''' nothing.
    ''' </summary>
    Private formLoaded As Boolean = False


    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


	''' <summary>
	''' Recomputes button states from the current row and the selection. Delete needs the update
	''' right, at least one row, a current row not already open in an mdiCurrency window, and
	''' OwnCurrency over the whole selection. Open needs fewer than two selected rows. Because And
	''' does not short-circuit, IsOpen and OwnCurrency run on every call even when AllowUpd is
	''' False.
	''' </summary>
	Private Sub UpdateContext()
        If formLoaded Then
            cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns(CCODE).Text, TL.Columns(CCOMPANY).Text) Is Nothing And OwnCurrency()
            cmdNew.Enabled = AllowUpd
            cmdPrint.Enabled = TL.VisibleRows > 0
            cmdOpen.Enabled = TL.VisibleRows > 0 And MyList.SelBookmarks.Count < 2
        End If
	End Sub


    ''' <summary>
    ''' Admins always pass. Otherwise each selected row must be found by FindCurrency, belong to the
    ''' active company code and have an empty ExternalRef; the first row that fails returns False.
    ''' An empty selection returns True.
    ''' </summary>
    Private Function OwnCurrency() As Boolean
        ' Check if user is Admin.
        If GGlobal.UI.Cashier.IsAdmin Then
            OwnCurrency = True
            Exit Function
        End If
        Dim MyCurrency As New GData.GCurrency
        Dim Code As New GBasic.GBString
        Dim Company As New GBasic.GBString
        ' Exists one currency that user not owns?
        For Each bkm As Object In MyList.SelBookmarks
            ' Bookmarks come back as Object and are converted to row indexes for CellText.
            Code.Value = TL.Columns(CCODE).CellText(CInt(bkm))
            Company.Value = TL.Columns(CCOMPANY).CellText(CInt(bkm))
            If Not GD.FindCurrency(Company, Code, MyCurrency) Then
                OwnCurrency = False
                Exit Function
            End If
            ' Is currency of Company?
            If GGlobal.UI.Company.Code.Value <> MyCurrency.CompanyCode.Value Then
                OwnCurrency = False
                Exit Function
            End If
            ' Has currency an external reference?
            If Not String.IsNullOrEmpty(MyCurrency.ExternalRef.Value) Then
                OwnCurrency = False
                Exit Function
            End If
        Next
        OwnCurrency = True
    End Function

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		Me.Close()
		
	End Sub


	''' <summary>
	''' After confirmation, deletes each selected currency whose window is not open. Rows with an
	''' open window are skipped without a message, and the loop stops at the first lookup or delete
	''' failure. Afterwards the grid is refreshed and the buttons re-evaluated whether or not an
	''' error occurred.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim MyCurrency As New GData.GCurrency
        Dim Status As Boolean
        Dim Code As New GBasic.GBString
        Dim Company As New GBasic.GBString
		
        ' Starting True means no error box appears when every selected row was skipped because its
        ' window was open.
        Status = True
		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then
			
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
			
            For Each bkm As Object In MyList.SelBookmarks
                Code.Value = TL.Columns(CCODE).CellText(CInt(bkm))
                Company.Value = TL.Columns(CCOMPANY).CellText(CInt(bkm))

                If IsOpen(Code.Value, Company.Value) Is Nothing Then
                    Status = GD.FindCurrency(Company, Code, MyCurrency)
				    If Status Then Status = MyCurrency.Delete(True)
                    If Not Status Then Exit For
                End If
            Next
			
			If Not Status Then
				
				Call GUI.GErrorMessage.Display(GD.Error, True, "", "", Nothing)
				
			End If
			
			' Passes the current bookmark under key 55, the same key RefreshList reads with
			' GetCurRows, before rebuilding the list.
			Call GGlobal.ChangeCurRows(CStr(55), CStr(TL.Bookmark)) 
            Call RefreshList()
            Call UpdateContext()
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		End If
		
	End Sub


	''' <summary>
	''' Opens an editor in create mode and closes the list; Closing still saves the list position.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim MDICurrencyNew As New mdiCurrency
		
		MDICurrencyNew.Create = True
		MDICurrencyNew.Show()
		
		Me.Close()
		
	End Sub


	''' <summary>
	''' Works on the current row only. An already-open window for the same code and company is
	''' restored and focused instead of creating a duplicate. Either way the list form closes.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		
		Dim MDICurrencyName As System.Windows.Forms.Form
		Dim MDICurrencyNew As mdiCurrency
		
		MDICurrencyName = Me.IsOpen(TL.Columns(CCODE).Text, TL.Columns(CCOMPANY).Text)
		
		If Not MDICurrencyName Is Nothing Then
			
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			MDICurrencyName.WindowState = System.Windows.Forms.FormWindowState.Normal
			MDICurrencyName.Focus()
			
			Me.Close()
			
			Exit Sub
			
		End If

        MDICurrencyNew = New mdiCurrency
        MDICurrencyNew.CurrencyCodes.Code = TL.Columns(CCODE).Text
		MDICurrencyNew.CurrencyCodes.CompanyCode = TL.Columns(CCOMPANY).Text
		MDICurrencyNew.Create = False
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		MDICurrencyNew.Show()
		
		Me.Close()
		
	End Sub


	''' <summary>
	''' Builds the report: formulas carry localized headings from message group 132, escaped through
	''' VBtoCR inside single quotes. The selection formula uses the same company filter as MakeReq,
	''' and the sort comes from the shared sort state, so the printout matches the grid's rows and
	''' order.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		
        Dim Index As Short
		Dim InfFilName As String
		Dim MyDoc As New GUI.GReportDoc
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		MyDoc.WindowTitle = GGlobal.MMessage.FindMessage(132, 0)
		MyDoc.ReportTitle = GGlobal.MMessage.FindMessage(132, 0)
		MyDoc.Formulas(0) = "FRHNow='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 1)) & " " & CStr(Now) & " - " & GBasic.GBGlobal.GB.VBtoCR(GBasic.GBGlobal.GB.ActiveSeasonLabel) & "'"
		MyDoc.Formulas(1) = "FHRCode='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 3)) & "'"
		MyDoc.Formulas(2) = "FHRLabel='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 4)) & "'"
        MyDoc.Formulas(3) = "FPFCopyRight='" & GBasic.GBGlobal.GB.VBtoCR(GGPLApplication_definst.GetCopyright) & "'"
        MyDoc.Formulas(4) = "FHRFormat='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 5)) & "'"
        MyDoc.Formulas(5) = "FHRType='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 6)) & "'"
        MyDoc.Formulas(6) = "FHRPrecision='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 7)) & "'"
        MyDoc.Formulas(7) = "FHRCurrency='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 8)) & "'"
        MyDoc.Formulas(8) = "FHRCash='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 9)) & "'"
        MyDoc.Formulas(9) = "FHRBusiness='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 10)) & "'"
        MyDoc.Formulas(10) = "FHRRound='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 11)) & "'"
        MyDoc.Formulas(11) = "FHRRoundRule='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 12)) & "'"
        MyDoc.Formulas(12) = "In='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 13)) & "'"
        MyDoc.Formulas(13) = "Out='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 14)) & "'"
        MyDoc.Formulas(14) = "Next='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 15)) & "'"
        MyDoc.Formulas(15) = "Greather='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 16)) & "'"
        MyDoc.Formulas(16) = "Less='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(132, 17)) & "'"
        MyDoc.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString & ";TRUE"

        ' The report file name is read from configuration and resolved relative to G7Path.
        Config.ReadString("TCurrencyList", "Report", "", InfFilName, False)
        MyDoc.ReportFileName = GBasic.GBGlobal.GB.G7Path + "\" + InfFilName
        MyDoc.SelectionFormula = "{TCurrency.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

        ' Fills SortFields from index 0 in collection order; MakeQueryOrderByForReport currently
        ' yields one entry.
        Index = 0
        For Each s As String In MakeQueryOrderByForReport()
            MyDoc.SortFields(Index) = s
            Index += 1
        Next

        MyDoc.WindowState = System.Windows.Forms.FormWindowState.Maximized
		MyDoc.Destination = GUI.GReportViewer.DestinationEnum.ToVideo
        MyDoc.Connect = "DSN=" & GD.DSN & ";UID=" & GBasic.GBGlobal.GB.UserName & ";PWD=" & GBasic.GBGlobal.GB.Password & ";"
		MyDoc.Action = 1
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Static makes DoFocus per instance, so the initial refresh and focus happen only on the first
	''' activation. Later activations keep the grid as it is. Errors in this block are ignored by On
	''' Error Resume Next.
	''' </summary>
	Private Sub frmCurrencyList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		Static DoFocus As Boolean = True
		
		If Not DoFocus Then Exit Sub
		
		DoFocus = False
		
		On Error Resume Next
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
        Call RefreshList()
        Call UpdateContext()
		
		cmdOpen.Focus()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Re-runs the grid query. A RowCount of -1 is treated as unknown and replaced by CountReq, and
	''' the count is shown in status bar slot 1 followed by StatusMessage. With rows present, the
	''' grid goes to the first row when nothing is saved under key 55. Otherwise it moves relative
	''' to bookmark 0 by the saved value, so a saved "12" gives MoveRelative(0, 12).
	''' </summary>
	Private Sub RefreshList()
		
		MyList.Refresh()

        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
        End If

        GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)
		
		If MyList.RowCount > 0 Then
            If GGlobal.GetCurRows(CStr(55)) = "" Then
				
				TL.MoveFirst()
				
			Else
				
				On Error GoTo RestoreFirst
				
                TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(55))))

                Exit Sub

' Reached only when MoveRelative raises an error, for example when the saved position no longer
' exists after deletes; the grid then steps back one row.
RestoreFirst: 

                TL.MovePrevious()
				
			End If
			
		End If
		
	End Sub
	
	''' <summary>
	''' Saves the row count and bookmark so RefreshList can restore them, and clears status bar slot
	''' 1 for the next form. CShort throws an OverflowException if RowCount exceeds 32767.
	''' </summary>
	Private Sub frmCurrencyList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		
		Call GGlobal.SaveCurRows(CStr(55), CShort(MyList.RowCount), CStr(TL.Bookmark))

        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
		
	End Sub
	
	''' <summary>
	''' Order matters here. TL must be assigned before columns are configured, the query must be set
	''' before Init, and formLoaded must be set before UpdateContext. Edit rights are read once, so
	''' a rights change needs the form reopened. MinimumSize is fixed to the designer size so the
	''' window cannot shrink below it.
	''' </summary>
	Private Sub frmCurrencyList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		MyForm.Frm = Me
		MyForm.CenterScreen()
		
		Me.AllowUpd = GGlobal.UI.Cashier.Allow("SGDCurrencyUpd")
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.MultipleSelect = True
		MyList.Req = MakeReq
        MyList.Init(GD.DSN, 4, 0.4)
		
		TL.Columns(CCODEA).DataField = "CodeAlpha"
		TL.Columns(CLABEL).DataField = "Label"
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CCOMPANY).DataField = "CompanyCode"

		TL.Splits(0).DisplayColumns(0).Visible = False
        ' The company column is shown only when the configuration spans other suppliers; it stays
        ' bound either way because OwnCurrency, Delete and Open read it.
        TL.Splits(0).DisplayColumns(CCOMPANY).Visible = GGlobal.UI.Company.IsOtherConfigSuppliers
			
        LoadMessage()

        formLoaded = True
        Call UpdateContext()

        Me.MinimumSize = Me.Size

		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub

	''' <summary>
	''' Column captions and the title come from message group 55, button texts from the global
	''' translator. StatusMessage is appended to the row count by RefreshList.
	''' </summary>
	Private Sub LoadMessage()
		
		TL.Columns(CCODEA).Caption = GGlobal.MMessage.FindMessage(55, 0)
        TL.Columns(CCOMPANY).Caption = GU.Translator.GetCleanMessage(GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode))
		TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(55, 1)
		Me.Text = GGlobal.MMessage.FindMessage(55, 2)
		StatusMessage = GGlobal.MMessage.FindMessage(55, 3)
        cmdOpen.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdNew.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

	End Sub
	
	
	''' <summary>
	''' The company filter is appended directly after "CompanyCode", so ConfigCodeToSQLEgal must
	''' supply the comparison itself. Example: colOrder 3 with descOrder True ends the query with
	''' "ORDER BY Label DESC".
	''' </summary>
	Private Function MakeReq() As String

        MakeReq = "SELECT Code, CodeAlpha, Label,CompanyCode"
        MakeReq = MakeReq & " FROM TCurrency WHERE CompanyCode" + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        MakeReq = MakeReq & " ORDER BY "

        Select Case colOrder
            Case 3
                MakeReq = MakeReq & "Label"
            Case Else
                MakeReq = MakeReq & "CodeAlpha"
        End Select
        MakeReq += CStr(IIf(descOrder, " DESC", " ASC"))

    End Function


    ''' <summary>
    ''' Make SortField used by report.
    ''' </summary>
    ''' <returns>SortField.</returns>
    ''' <remarks>ID: 68656 Trier l'affichage par colonne cliquée.</remarks>
    Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)

        MakeQueryOrderByForReport = New GBasic.GGenericCollection(Of String)
        Dim SortField As String = String.Empty

        ' Mirrors the column choice in MakeReq so the report order matches the grid, using "+" or
        ' "-" for direction. Label descending gives "{TCurrency.Label}-".
        Select Case colOrder
            Case 3
                SortField = "{TCurrency.Label}"
            Case Else
                SortField = "{TCurrency.CodeAlpha}"
        End Select
        SortField += CStr(IIf(descOrder, "-", "+"))

        MakeQueryOrderByForReport.Add(SortField, Nothing, Nothing, Nothing)

    End Function


	''' <summary>
	''' Counts with the same WHERE clause as MakeReq, so the count matches the grid. A failed query
	''' yields 0, and the result set is closed only when the query succeeds.
	''' </summary>
	Private Function CountReq() As Integer
        Dim MyRs As GBasic.GMDBResultSet = Nothing
        Dim MyReq As String

        MyReq = "SELECT count(*) as Nbr"
        MyReq = MyReq & " FROM TCurrency WHERE CompanyCode" + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Dim Open As Integer

        If GD.ExecuteQueryWithResult(MyReq, MyRs, Open) Then

            CountReq = CInt(MyRs.rdoColumns("Nbr").Value)
            MyRs.Close()
        Else
            CountReq = 0
        End If
    End Function

	''' <summary>
	''' Cancel is read and written back unchanged, so this handler never stops the close; it only
	''' saves the position like Deactivate.
	''' </summary>
	Private Sub frmCurrencyList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim Cancel As Short = eventArgs.Cancel
		
		
		Call GGlobal.SaveCurRows(CStr(55), CShort(MyList.RowCount), CStr(TL.Bookmark))
		
		eventArgs.Cancel = Cancel
		
	End Sub

	Private Sub frmCurrencyList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
		
	End Sub
	
	''' <summary>
	''' Reuses Open only when it is enabled, so a double-click with several rows selected does
	''' nothing.
	''' </summary>
	Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick

		If Me.cmdOpen.Enabled = True Then
			Me.cmdOpen.PerformClick()
		End If
		
	End Sub


    ''' <summary>
    ''' Scans the main form's MDI children for an mdiCurrency whose trimmed code and company both
    ''' match. Returns that form, or Nothing when there is no match.
    ''' </summary>
    Private Function IsOpen(ByVal Code As String, ByVal CompanyCode As String) As Object

        For Each MyObject As Object In GGlobal.mdiMainForm.MDIs
            If TypeName(MyObject) = "mdiCurrency" Then
                If (Trim(CType(MyObject, mdiCurrency).CurrencyCodes.Code) = Trim(Code)) And (Trim(CType(MyObject, mdiCurrency).CurrencyCodes.CompanyCode) = Trim(CompanyCode)) Then
                    Return MyObject
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the newly current row's bookmark to the selection unless every row is already selected,
    ''' then refreshes the buttons.
    ''' </summary>
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If
        Call UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        Call UpdateContext()
    End Sub

    ''' <summary>
    ''' Clicking the current sort column toggles the direction; clicking another column resets to
    ''' ascending. Example: from colOrder 1, clicking column 3 sorts Label ascending, and clicking
    ''' it again sorts descending. The query is rebuilt before the refresh.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = Cursors.WaitCursor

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

    ''' <summary>
    ''' Integer division by &amp;H10000 turns the modifier bits into 1 for Shift, 2 for Control and
    ''' 4 for Alt. Ctrl+A has KeyData &amp;H20041, giving 2, which selects all rows starting from
    ''' the first. Delete with no modifier clicks Delete when it is enabled.
    ''' </summary>
    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If (cmdDelete.Enabled And CBool(Shift = 0) And KeyCode = System.Windows.Forms.Keys.Delete) Then
            cmdDelete.PerformClick()
        ElseIf (CBool(Shift = 2) And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0) Then
            TL.MoveFirst()
            MyList.SelectAllRows()
            Call UpdateContext()
        End If

    End Sub

    ''' <summary>
    ''' Values match the literal message indexes passed to FindMessage(55, n) in LoadMessage.
    ''' </summary>
    Private Enum ELabel As Integer
        EColCode = 0
        EColLabel = 1
        ETitle = 2
        EStatus = 3
    End Enum

    ''' <summary>
    ''' Values match the message indexes in group 132 used for the report formulas in
    ''' cmdPrint_Click; index 2 has no entry.
    ''' </summary>
    Private Enum ETCurrency As Integer
        ERTitle = 0
        EREdit = 1
        EPGRCode = 3
        EPGRLabel = 4
        EPGRFormat = 5
        EPGRType = 6
        EPGRPrecision = 7
        EPGRCurrency = 8
        EPGRCash = 9
        EPGRBusiness = 10
        EPGRRound = 11
        EPGRRoundRule = 12
        EPGRIn = 13
        EPGROut = 14
        EPGRNext = 15
        EPGRGreather = 16
        EPGRLess = 17
    End Enum

End Class
