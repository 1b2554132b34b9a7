' Lists the payment types of the current company configuration in a True DBGrid, using a SQL
' string built by MakeReq and run through the GTDBGrid wrapper. Load wires the grid, captions and
' update permission, and each activation refreshes the rows. Header clicks change the shared sort
' column and direction, which both the grid query and the printed report read. UpdateContext
' re-evaluates the buttons after loading, refreshing, deleting and grid selection or row changes.
' Open and New hand off to an mdiPaymentType window and close this list. The grid position is
' saved under the key "58" when the form is deactivated or closed, and restored on refresh.
Option Strict Off
Option Explicit On
Imports C1.Win.C1TrueDBGrid.C1TrueDBGrid
Imports GUI.GDeclaration

Friend Class frmPaymentTypeList
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Shared, so the sort direction outlives this form instance and a reopened list keeps it;
	''' HeadClick toggles it, and MakeReq and the report read it.
	''' </summary>
	Private Shared descOrder As Boolean = False
	Private MyForm        As New GUI.GForm
	Private MyList        As New GUI.GTDBGrid
	Private TL            As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Keeps UpdateContext from touching the grid and buttons until Load has configured TL.
	''' </summary>
	Private formLoaded    As Boolean = False
	Private StatusMessage As String

    ''' <summary>
    ''' Grid column indexes; CORDER is 0, matching the initial colOrder, so the first sort is by
    ''' DisplayOrder.
    ''' </summary>
    Private Const CCODE As Short = 2
    Private Const CLABEL As Short = 4
    Private Const CORDER As Short = 0
    Private Const CTAPE As Short = 1
    Private Const CCOMPANY As Short = 3

    Private Enum ELabel
        EColCode = 0
        EColLabel = 1
        ETitle = 2
        EStatus = 3
        ELGlobal = 9
        EColorder = 10
        EColTape = 11
    End Enum

    ''' <summary>
    ''' Shared index of the last clicked header column; any index other than the C constants sorts
    ''' by DisplayOrder.
    ''' </summary>
    Private Shared colOrder As Short = 0
    ''' <summary>
    ''' Message numbers within message group 113, used for the printed report's labels.
    ''' </summary>
    Private Enum EProductType
        ERTitle = 0
        EREdit = 1
        EPGROrder = 3
        EPGRCode = 4
        EPGRLabel = 5
        EPGRTape = 6
        EPGRCurrency = 7
        EPGRPrincipal = 8
        EPGRDefault = 9
        EPGRSelect = 10
        EPGRYes = 11
        EPGRNo = 12
        EPGRCashDrawer = 13
    End Enum
    ''' <summary>
    ''' Set once in Load from the cashier's update permission; it gates both New and Delete.
    ''' </summary>
    Private AllowUpd As Boolean

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Private Sub UpdateContext()

		If formLoaded Then
			' Open needs rows and at most one selected row, because it acts on the current row
			' only.
			cmdOpen.Enabled = MyList.RowCount > 0 And MyList.SelBookmarks.Count < 2
			cmdNew.Enabled = AllowUpd
			' VB And does not short-circuit, so OwnPaymentType and its per-row lookups run even
			' when the other terms are already False; only the current row is checked against open
			' editors.
			cmdDelete.Enabled = AllowUpd And MyList.RowCount > 0 And IsOpen(TL.Columns(CCODE).Text, TL.Columns(CCOMPANY).Text) Is Nothing And OwnPaymentType
			cmdPrint.Enabled = MyList.RowCount > 0
		End If
	End Sub

    ''' <summary>
    ''' Admins always pass; otherwise every selected row must be found, belong to the current
    ''' company and have an empty ExternalRef, and the first failure returns False; an empty
    ''' selection returns True.
    ''' </summary>
    Private Function OwnPaymentType() As Boolean

        Dim VarMark As Object

        If GGlobal.UI.Cashier.IsAdmin Then
            OwnPaymentType = True
            Exit Function
        End If

        Dim MyPaymentType As New GData.GPaymentType
        Dim PaymentTypeCode As New GBasic.GBString
        Dim PaymentTypeCompanyCode As New GBasic.GBString

        For Each VarMark In MyList.SelBookmarks

            ' Get PaymentType identifier
            PaymentTypeCode.Value = TL.Columns(CCODE).CellText(VarMark)
            PaymentTypeCompanyCode.Value = TL.Columns(CCOMPANY).CellText(VarMark)
            ' A row that cannot be looked up counts as not owned, which disables Delete.
            If Not GDataGDGlobal_definst.GD.FindPaymentType(PaymentTypeCompanyCode, _
            PaymentTypeCode, MyPaymentType) Then
                'Error ! and quit
                OwnPaymentType = False
                Exit Function
            End If
            If GGlobal.UI.Company.Code.Value <> MyPaymentType.CompanyCode.Value Then
                OwnPaymentType = False
                Exit Function
            End If
            If Not String.IsNullOrEmpty(MyPaymentType.ExternalRef.Value) Then
                OwnPaymentType = False
                Exit Function
            End If
        Next

        OwnPaymentType = True

    End Function

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub

	''' <summary>
	''' Deletes the selected rows after confirmation, silently skipping any row whose editor is
	''' open, and stops at the first failed lookup or delete; rows deleted before the failure stay
	''' deleted.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyPaymentType As New GData.GPaymentType
		Dim OK As Boolean
		Dim PaymentTypeCode As New GBasic.GBString
		Dim PaymentTypeCompanyCode As New GBasic.GBString
		Dim VarMark As Object
		Dim MyGMessageBox As New GUI.GMessageBox
		Dim GCErrorMessage As New GUI.GErrorMessage
		OK = True
        With GCErrorMessage
            ' Only a Yes answer proceeds; any other answer leaves the list unchanged.
            If MyGMessageBox.Display(CType(0, ETypeMessageBox)) = MsgBoxResult.Yes Then
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                For Each VarMark In MyList.SelBookmarks
                    PaymentTypeCode.Value = TL.Columns(CCODE).CellText(VarMark)
                    PaymentTypeCompanyCode.Value = TL.Columns(CCOMPANY).CellText(VarMark)
                    If IsOpen(PaymentTypeCode.Value, PaymentTypeCompanyCode.Value) Is Nothing Then
                        OK = GDataGDGlobal_definst.GD.FindPaymentType(PaymentTypeCompanyCode, PaymentTypeCode, MyPaymentType)
                        If OK Then
                            OK = MyPaymentType.Delete(True)
                        End If
                        ' Leaves OK False so the error from GD is shown after the loop.
                        If Not OK Then Exit For
                    End If
                Next VarMark
                If Not OK Then
                    .Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
                End If
                ' The current bookmark is stored before the refresh so RefreshList can reposition
                ' near it; the refresh also runs after a failure so deleted rows vanish.
                GGlobal.ChangeCurRows(CStr(58), TL.Bookmark)
                RefreshList()
                UpdateContext()
                Cursor = System.Windows.Forms.Cursors.Default
            End If
        End With
	End Sub

	''' <summary>
	''' Opens the editor in create mode and closes the list, which must be reopened to see the new
	''' row.
	''' </summary>
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		Dim MyMDI As New mdiPaymentType
		MyMDI.Create = True
		MyMDI.Show()
		Close()
	End Sub

	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Dim MyMDI As mdiPaymentType
		Dim MyForm As System.Windows.Forms.Form

		' An editor already showing this code and company is restored and focused instead of
		' opening a second one.
		MyForm = CType(IsOpen(TL.Columns(CCODE).Text, TL.Columns(CCOMPANY).Text), System.Windows.Forms.Form)
		If Not MyForm Is Nothing Then
			Cursor = System.Windows.Forms.Cursors.Default
			MyForm.WindowState = System.Windows.Forms.FormWindowState.Normal
			MyForm.Focus()
			Close()
		Else
			MyMDI = New mdiPaymentType
			MyMDI.PaymentTypeCC.Code = TL.Columns(CCODE).Text
			MyMDI.PaymentTypeCC.CompanyCode = TL.Columns(CCOMPANY).Text
			MyMDI.Create = False
			Cursor = System.Windows.Forms.Cursors.Default
			MyMDI.Show()
			Close()
		End If
	End Sub

	''' <summary>
	''' Prints the list with labels from message group 113, each passed through VBtoCR and quoted as
	''' a report formula string; the report filters by company and sorts the same way as the grid.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		Dim File As String = Nothing
		Dim MyGReportDoc As New GUI.GReportDoc
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		MyGReportDoc.WindowTitle = GGlobal.MMessage.FindMessage(113, 0)
		MyGReportDoc.ReportTitle = GGlobal.MMessage.FindMessage(113, 0)
		'FORMULAS
		' ================================
		'FRH = FORMULE REPORT HEADER
		' ================================
        With MyGReportDoc
            .Formulas(0) = "FRHNow='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, 1)) & " " & CStr(Now) & " - " & GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
            .Formulas(1) = "FHROrder='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGROrder)) & "'"
            .Formulas(2) = "FHRCode='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRCode)) & "'"
            .Formulas(3) = "FHRLabel='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRLabel)) & "'"
            .Formulas(4) = "FHRTape='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRTape)) & "'"
            .Formulas(5) = "FHRCurrency='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRCurrency)) & "'"
            .Formulas(6) = "FHRPrincipal='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRPrincipal)) & "'"
            .Formulas(7) = "FHRDefault='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRDefault)) & "'"
            .Formulas(8) = "FHRSelectCurrency='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRSelect)) & "'"
            .Formulas(9) = "FPFCopyRight='" & GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
            .Formulas(10) = "Yes='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRYes)) & "'"
            .Formulas(11) = "No='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRNo)) & "'"
            .Formulas(12) = "FRHCashDrawer='" & GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(113, EProductType.EPGRCashDrawer)) & "'"
            '---------------------------------------------------------------------------------
            ' Add REPORT PARAMETER
            '---------------------------------------------------------------------------------
            .ParameterFields(0) = "PIsOtherConfigSuppliers;" + GGlobal.UI.Company.IsOtherConfigSuppliers.ToString + ";TRUE"
            '=================================
            'Selection Formulae Selection
            '=================================
            GGlobal.Config.ReadString("PaymentTypeList", "Report", "", File, False)
            ' The report file name comes from configuration and is resolved under G7Path.
            .ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & File
            .WindowState = System.Windows.Forms.FormWindowState.Maximized
            .Destination = GUI.GReportViewer.DestinationEnum.crptToWindow
            ' Uses the same company condition as MakeReq, so the report holds the same rows as the
            ' grid.
            .SelectionFormula = "{PaymentType.CompanyCode}" + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
            ' Mirrors the grid sort, but there is no CTAPE case, so a sort on the tape column
            ' prints in DisplayOrder order.
            Select Case colOrder
                Case CCOMPANY
                    .SortFields(0) = "{PaymentType.CompanyCode}" & IIf(descOrder, "-", "+")
                Case CLABEL
                    .SortFields(0) = "{PaymentType.Label}" & IIf(descOrder, "-", "+")
                Case CCODE
                    .SortFields(0) = "{PaymentType.Code}" & IIf(descOrder, "-", "+")
                Case Else
                    .SortFields(0) = "{PaymentType.DisplayOrder}" & IIf(descOrder, "-", "+")
            End Select
            ' The report opens its own database connection with the application's DSN and the
            ' user's credentials.
            .Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
            .Action = 1
        End With
		Cursor = System.Windows.Forms.Cursors.Default

	End Sub

	Private Sub frmPaymentTypeList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Re-entrancy guard: while the body runs, Entered is False and nested Activated events
		' exit at once; it starts True, so every activation refreshes.
		Static Entered As Boolean = True
		If Not Entered Then Exit Sub
		Entered = False
		' Errors during the refresh are ignored so that Entered is always reset to True at the
		' end.
		On Error Resume Next
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")

		RefreshList()
		UpdateContext()
		cmdOpen.Focus()
		Cursor = System.Windows.Forms.Cursors.Default
		Entered = True
	End Sub

	''' <summary>
	''' Reloads the grid, shows the row count in the status bar and moves to the saved position.
	''' </summary>
	Private Sub RefreshList()

		MyList.Refresh()
		' A count of -1 means the wrapper could not count the rows, so CountReq supplies the
		' number.
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq
		End If
		GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)
		If MyList.RowCount > 0 Then
			If GGlobal.GetCurRows(CStr(58)) = "" Then
				TL.MoveFirst()
			Else
				On Error GoTo L0
				' Moves from the current row by the saved value; a non-numeric or out-of-range
				' value raises an error and falls to L0.
				TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(58))))
				' Keeps the successful path from running the L0 handler.
				Exit Sub
L0:
				TL.MovePrevious()
			End If
		End If
	End Sub

	Private Sub frmPaymentTypeList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate

		' Stores the row count and bookmark so RefreshList can restore the position when the list
		' is shown again.
		GGlobal.SaveCurRows(CStr(58), CShort(MyList.RowCount), TL.Bookmark)
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")

	End Sub

	Private Sub frmPaymentTypeList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		MyForm.Frm = Me
		MyForm.CenterScreen()
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDPaymentTypeUpd")
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		' ====================================
		' CONFIGURE GRID
		' ===================================
		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.MultipleSelect = True
        ' The query comes from the shared sort state, so a new list instance keeps the last chosen
        ' order.
        MyList.Req = MakeReq()
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 5, 0.15)
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CLABEL).DataField = "Label"
        TL.Columns(CORDER).DataField = "DisplayOrder"
        TL.Columns(CTAPE).DataField = "CT"
        TL.Columns(CCOMPANY).DataField = "CompanyCode"
        ' The company column shows only for IsOtherConfigSuppliers, and the order column is hidden
        ' when IsNewCashDesk is set.
        TL.Splits(0).DisplayColumns(CCOMPANY).Visible = GGlobal.UI.Company.IsOtherConfigSuppliers()
        TL.Splits(0).DisplayColumns(CORDER).Visible = Not GBasic.GGBasic.IsNewCashDesk
        LoadIcon()
        LoadMessage()

		formLoaded = True
		UpdateContext()
		' The designer size becomes the minimum, so the form can grow but not shrink below it.
		MinimumSize = Size
		Cursor = System.Windows.Forms.Cursors.Default

	End Sub

    Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-Payment")
    End Sub
    Private Sub LoadMessage()

        ' COLUMNS HEADING
        ' =====================================
		TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode))
		TL.Columns(CCOMPANY).Caption = GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode))
        TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(58, 1)
        TL.Columns(CTAPE).Caption = GGlobal.MMessage.FindMessage(58, 11)
        TL.Columns(CORDER).Caption = GGlobal.MMessage.FindMessage(58, 10)
		'FORM TITLE
		Text = GGlobal.MMessage.FindMessage(58, 2)
		StatusMessage = GGlobal.MMessage.FindMessage(58, 3)
		' BUTTONS
		'=================================
		cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOpen)
		cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)
		cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
		cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUPrint)
		cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUClose)

    End Sub

    ''' <summary>
    ''' Builds the grid query from two SELECTs joined by UNION: rows with a nonzero Tape get it as
    ''' text through GChr for the database type, rows with Tape = 0 get a blank, so both branches
    ''' give CT as text. For example, colOrder 2 with descOrder True ends the query with "ORDER BY
    ''' Code DESC".
    ''' </summary>
    Private Shadows Function MakeReq() As String

        Dim Req As String

        Req = "SELECT DisplayOrder," & GBasicGBGlobal_definst.GB.SQLConverter.GChr(GDataGDGlobal_definst.GD.BaseType, "Tape")
        Req = Req & " as CT, Code,CompanyCode, Label"
        Req = Req & " FROM PaymentType WHERE Tape <> 0"
        ' Both halves carry the company filter; if it were missing from either, other companies'
        ' rows would appear.
        Req = Req & " AND CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Req = Req & " UNION SELECT DisplayOrder,' ' as CT, Code,CompanyCode, Label"
        Req = Req & " FROM PaymentType WHERE Tape = 0"
        Req = Req & " AND CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Req = Req & " ORDER BY "
        Select Case colOrder
            Case CCOMPANY
                Req = Req & "CompanyCode"
            Case CCODE
                Req = Req & "Code"
            Case CLABEL
                Req = Req & "Label"
            Case CTAPE
                Req = Req & "CT"
            Case Else
                Req = Req & "DisplayOrder"
        End Select
        Req = Req & IIf(descOrder, " DESC", " ASC")
        MakeReq = Req
    End Function

        ''' <summary>
        ''' Counts the company's PaymentType rows with the same company condition as MakeReq, but
        ''' without the Tape split; it returns 0 if the query fails, and closes the result set only
        ''' after reading it.
        ''' </summary>
        Private Function CountReq() As Integer
            Dim Myrs As GBasic.GMDBResultSet = Nothing
            Dim Req As String
            'count

            Req = " Select count(*) as Nbr "
            Req = Req + " from PaymentType "
            Req = Req + " WHERE CompanyCode" + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
            If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req, Myrs, 0) Then
                CountReq = CInt(Myrs.rdoColumns("Nbr").Value)
                Myrs.Close()
            Else
                CountReq = 0
            End If

        End Function

    ''' <summary>
    ''' Saves the grid position as Deactivate does, and passes the Cancel flag back unchanged.
    ''' </summary>
    Private Sub frmPaymentTypeList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel

		GGlobal.SaveCurRows(CStr(58), CShort(MyList.RowCount), TL.Bookmark)

        eventArgs.Cancel = Cancel
    End Sub
    Private Sub frmPaymentTypeList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

		' Clears the row-count text that RefreshList put in the status bar.
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")

    End Sub

    Private Sub TDBGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick

		' Double-click follows the same rules as the Open button, so it does nothing when Open is
		' disabled.
		If cmdOpen.Enabled Then
			cmdOpen_Click(cmdOpen, New System.EventArgs())
		End If
	End Sub

	''' <summary>
	''' Scans the MDI children for an mdiPaymentType, matching by type name and by trimmed code and
	''' company so padded values still match; returns that form, or Nothing when no editor shows the
	''' row.
	''' </summary>
	Private Function IsOpen(ByVal Code As String, ByVal CompanyCode As String) As Object

		Dim MyForm As Object
		For	Each MyForm In GGlobal.mdiMainForm.MDIs
			If TypeName(MyForm) = "mdiPaymentType" Then
                If Trim(CType(MyForm, mdiPaymentType).PaymentTypeCC.Code) = Trim(Code) And Trim(CType(MyForm, mdiPaymentType).PaymentTypeCC.CompanyCode) = Trim(CompanyCode) Then
                    IsOpen = MyForm
                    Exit Function
                End If
			End If
		Next MyForm
		IsOpen = Nothing
	End Function

	Private Sub TDBGrid1_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

			' Adds the new current row to the selection unless every row is already selected, so
			' moving through the grid keeps the current row selected.
			If MyList.SelBookmarks.Count < MyList.RowCount Then
				MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
			End If
			UpdateContext()

	End Sub

	Private Sub TDBGrid1_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
			UpdateContext()
	End Sub

	''' <summary>
	''' Clicking the sorted column again flips the direction, and clicking another column starts
	''' ascending; for example, clicking Code twice gives ASC and then DESC. The query is then
	''' rebuilt and reloaded.
	''' </summary>
	Private Sub TDBGrid1_HeadClick(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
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

	Private Sub TDBGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
		Dim KeyCode As Short = e.KeyCode
		' Moves the modifier bits of KeyData down: Shift gives 1, Ctrl gives 2 and Alt gives 4, so
		' 0 means no modifier and 2 means Ctrl alone.
		Dim Shift As Short = CShort(e.KeyData \ &H10000)
		' A plain Delete key acts like the Delete button, and only when that button is enabled.
		If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
			cmdDelete.PerformClick()
		Else
			' Ctrl+A selects every row when the grid shows at least one, then updates the buttons
			' for the multiple selection.
			If Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
				TL.MoveFirst()
				MyList.SelectAllRows()
				UpdateContext()
			End If
		End If
	End Sub

End Class
