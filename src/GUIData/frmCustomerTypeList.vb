''' <summary>
''' Lists the customer types of the current company configuration in a multi-select grid and offers
''' Open, New, Delete, Print and Close commands. Load builds the SQL query and binds the grid, and
''' the first activation loads the rows and restores the saved current row. UpdateContext is re-run
''' after every selection change to enable the commands. The sort column and direction are Shared,
''' so they persist across instances; a header click changes them and rebuilds both the grid query
''' and the report sort fields. Open and New show an mdiCustomerType editor and close this list, and
''' IsOpen finds an existing editor so a type being edited is reused rather than opened again or
''' deleted.
''' </summary>
Friend Class frmCustomerTypeList
  Inherits System.Windows.Forms.Form
	Private MyForm As New GUI.GForm

  Private MyList As New GUI.GTDBGrid
  Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Private formLoaded As Boolean = False

  ''' <summary>
  ''' Grid column indexes, matching the column order of the SELECT in MakeReq; column CCOMPANY is
  ''' hidden unless the company uses other configuration suppliers.
  ''' </summary>
  Private Const CCODE As Short = 0
  Private Const CCOMPANY As Short = 1
  Private Const CLABEL As Short = 2
  ''' <summary>
  ''' Shared, so a new list opens with the last chosen sort; the default 0 sorts by Code ascending.
  ''' </summary>
  Private Shared colOrder As Short = 0
  Private Shared descOrder As Boolean = False
  Private ReportSort As String
	Private StatusMessage As String

	Private Enum ELabel
		EColCode
		EColLabel
		ETitle
		EStatus
	End Enum
	Private Enum ECustomerType
		ERTitle
		EREdit
		EPGRCode = 3
		EPGRLabel
	End Enum


  ''' <summary>
  ''' Set once in Load from the cashier's SGDCustomerTypeUpd permission; gates New and Delete.
  ''' </summary>
  Private AllowUpd As Boolean


  Private Sub UpdateContext()

    ' TL is only assigned in Load, so grid events raised before Load finishes are ignored here.
    If formLoaded Then
      ' IsOpen checks only the current row here, while CmdDelete_Click checks each selected row.
      ' OwnCustomerType checks the whole selection.
      cmdDelete.Enabled = AllowUpd _
                          And TL.VisibleRows > 0 _
                          And IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing _
                          And OwnCustomerType()

      cmdNew.Enabled = AllowUpd

      ' Open acts on a single row, so it is disabled once two or more rows are selected.
      cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2)

      cmdPrint.Enabled = TL.VisibleRows > 0

    End If

  End Sub
  ''' <summary>
  ''' Admins own every type. For anyone else, each selected row is looked up and the result is False
  ''' if a row is not found, has a different company code than the active company, or has a
  ''' non-empty ExternalRef. An empty selection yields True.
  ''' </summary>
  Private Function OwnCustomerType() As Boolean

    Dim MCode As GData.GCustomerType
    Dim sCode As GBasic.GBString
    Dim sCompanyCode As GBasic.GBString

    If GGlobal.UI.Cashier.IsAdmin() Then

      OwnCustomerType = True

    Else

      MCode = New GData.GCustomerType

      sCode = New GBasic.GBString
      sCompanyCode = New GBasic.GBString

      With MyList

        Dim Bookmark As Object
        For Each Bookmark In .SelBookmarks

          sCode.Value = TL.Columns(CCODE).CellText(Bookmark)
          sCompanyCode.Value = TL.Columns(CCOMPANY).CellText(Bookmark)

          If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindCustomerType(sCompanyCode, sCode, MCode) Then
            OwnCustomerType = False
            Exit Function
          End If

          If GGlobal.UI.Company.Code.Value <> MCode.CompanyCode.Value Then
            OwnCustomerType = False
            Exit Function
          End If

          If Not String.IsNullOrEmpty(MCode.ExternalRef.Value) Then
            OwnCustomerType = False
            Exit Function
          End If

        Next

      End With

      OwnCustomerType = True
    End If

  End Function
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub
	''' <summary>
	''' Asks for confirmation, then deletes each selected type that has no open editor. It stops at
	''' the first failed lookup or delete and shows GD.Error. Rows skipped because they are open
	''' raise no error, since ForSure starts True.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click


		Dim MyCustomerType As New GData.GCustomerType

		Dim ForSure As Boolean
		Dim sCode As GBasic.GBString
		Dim sCompanyCode As GBasic.GBString

		sCode = New GBasic.GBString
		sCompanyCode = New GBasic.GBString

		ForSure = True

		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then

			Me.Cursor = Cursors.WaitCursor

			With MyList

				Dim Bookmark As Object

				For Each Bookmark In .SelBookmarks
					sCode.Value = TL.Columns(CCODE).CellText(Bookmark)
					sCompanyCode.Value = TL.Columns(CCOMPANY).CellText(Bookmark)

					If IsOpen(sCompanyCode.Value, sCode.Value) Is Nothing Then
						ForSure = UpgradeSupport.GDataGDGlobal_definst.GD.FindCustomerType(sCompanyCode, sCode, MyCustomerType)
						If ForSure Then
							ForSure = MyCustomerType.Delete(True)
						End If
						If Not ForSure Then
							Exit For
						End If
					End If
				Next

			End With


			If Not ForSure Then
				GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
			End If

			' Slot 3 is the key this form uses with GGlobal's row store, read back by RefreshList
			' through GetCurRows(3).
			GGlobal.ChangeCurRows(3, TL.Bookmark)
			RefreshList()
			UpdateContext()


			Me.Cursor = Cursors.Default

		End If


	End Sub
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click

		Dim X As New mdiCustomerType
		X.Create = True
		X.Show()
    Me.Close()

  End Sub
	''' <summary>
	''' Reuses an editor already showing the current row's company and code by restoring and
	''' focusing it. Otherwise it opens a new editor in edit mode. The list closes in both cases.
	''' </summary>
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

		Dim ChildForm As System.Windows.Forms.Form

		ChildForm = IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text)
		If ChildForm IsNot Nothing Then

			Me.Cursor = System.Windows.Forms.Cursors.Default

			ChildForm.WindowState = System.Windows.Forms.FormWindowState.Normal
			ChildForm.Focus()

			Me.Close()
			Exit Sub

		End If

		Dim X As New mdiCustomerType
		X.CustomerTypeCode.Value = TL.Columns(CCODE).Text
		X.CustomerTypeCompanyCode.Value = TL.Columns(CCOMPANY).Text

		X.Create = False

		Me.Cursor = Cursors.Default
		X.Show()

		Me.Close()

	End Sub
	''' <summary>
	''' Fills the report header formulas from message group 111, text passed through VBtoCR inside
	''' single quotes. It also sets the supplier parameter, and Action = 1 runs the report to a
	''' maximized window.
	''' </summary>
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

		Dim FileName As String = vbNullString

		Dim RecordSet As New GUI.GReportDoc


		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		RecordSet.WindowTitle = GGlobal.MMessage.FindMessage(111, 0)
		RecordSet.ReportTitle = GGlobal.MMessage.FindMessage(111, 0)

		RecordSet.Formulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(111, 1)) & " " & Now & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
		RecordSet.Formulas(1) = "FHRCode='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(111, 3)) & "'"
		RecordSet.Formulas(2) = "FHRLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(111, 4)) & "'"
		RecordSet.Formulas(3) = "FPFCopyRight='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GGPLApplication_definst.GetCopyright()) & "'"

		RecordSet.Formulas(4) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")'"

		RecordSet.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString & ";TRUE"

		' Same company filter as the WHERE clause in MakeReq and CountReq, so the report holds the
		' same rows as the grid.
		RecordSet.SelectionFormula = "{CustomerType.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

		Dim i As Short = 0
		' For example, sorting by Label descending gives SortFields(0) = "{CustomerType.Label}-"
		' and SortFields(1) = "{CustomerType.Code}+".
		For Each Sort As String In MakeQueryOrderByForReport()
			RecordSet.SortFields(i) = Sort
			i = i + 1
		Next

		' The report file name is read from the CustomerTypeList / Report configuration entry and
		' joined to G7Path.
		GGlobal.Config.ReadString("CustomerTypeList", "Report", "", FileName)

		RecordSet.ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & FileName

		RecordSet.WindowState = System.Windows.Forms.FormWindowState.Maximized
		RecordSet.Destination = GUI.GReportViewer.DestinationEnum.crptToWindow
		RecordSet.Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
		RecordSet.Action = 1

		Me.Cursor = System.Windows.Forms.Cursors.Default

	End Sub
	Private Sub frmCustomerTypeList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		' Static, so only the first activation of this instance loads the list; later activations
		' leave the grid untouched. On Error Resume Next applies to the rest of this handler.
		Static fActivating As Boolean = True

		If fActivating Then

			fActivating = False
			On Error Resume Next

			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

			RefreshList()

			UpdateContext()
			cmdOpen.Focus()


			Me.Cursor = System.Windows.Forms.Cursors.Default


		End If

	End Sub

	''' <summary>
	''' Re-runs MyList.Req, counts rows with CountReq when the grid reports -1, and shows the count
	''' in status panel 1. It then positions on the saved row of slot 3, or on the first row when
	''' nothing is saved.
	''' </summary>
	Private Sub RefreshList()

		MyList.Refresh()
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If
		GGlobal.mdiMainForm.MyStatusBar.State(1, MyList.RowCount & " " & StatusMessage)

		If MyList.RowCount > 0 Then

			If GGlobal.GetCurRows(3) = "" Then
				TL.MoveFirst()
			Else
				' If moving to the saved bookmark fails, for example because that row was deleted,
				' control jumps to PasBM and moves one row back instead. Exit Sub keeps the
				' success path from falling into it.
				On Error GoTo PasBM
				TL.MoveRelative(0, GGlobal.GetCurRows(3))
				Exit Sub
PasBM:
				TL.MovePrevious()
			End If

		End If


	End Sub
	''' <summary>
	''' Saves the row count and bookmark and clears the status panel, so reactivation or a new
	''' instance can restore the position.
	''' </summary>
	Private Sub frmCustomerTypeList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate

		GGlobal.SaveCurRows(3, MyList.RowCount, TL.Bookmark)
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")

	End Sub
	''' <summary>
	''' The order matters: the grid is bound and Req set before Init, DataFields are assigned after
	''' Init, and formLoaded is set only after captions are loaded so that UpdateContext can use TL.
	''' </summary>
	Private Sub frmCustomerTypeList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		MyForm.Frm = Me
		MyForm.CenterScreen()

		AllowUpd = GGlobal.UI.Cashier.Allow("SGDCustomerTypeUpd")

		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.MultipleSelect = True

		MyList.Req = MakeReq()
		MyList.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN, 3, 0.3)

		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CCOMPANY).DataField = "CompanyCode"
		TL.Columns(CLABEL).DataField = "Label"

		If Not GGlobal.UI.Company.IsOtherConfigSuppliers Then
			TL.Splits(0).DisplayColumns(1).Visible = False
		End If

    LoadIcon()
		LoadMessage()
		formLoaded = True
		UpdateContext()

		' The designed size becomes the minimum size, so the user can only enlarge the window.
		MinimumSize = Size

		Me.Cursor = System.Windows.Forms.Cursors.Default


	End Sub
  Private Sub LoadIcon()
    Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-ConsumerCategory")
  End Sub
  Private Sub LoadMessage()
    TL.Columns(ELabel.EColCode).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
    TL.Columns(ELabel.EColLabel).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel)
    TL.Columns(ELabel.ETitle).Caption = GGlobal.MMessage.FindMessage(3, 1)
    Me.Text = GGlobal.MMessage.FindMessage(3, 2)
    StatusMessage = GGlobal.MMessage.FindMessage(3, 3)


    cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
    cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
    cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
    cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
    cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)

  End Sub
  ''' <summary>
  ''' Builds the grid query and the matching ReportSort string. Code is always appended as a
  ''' secondary key. For example, colOrder = CLABEL with descOrder False gives "ORDER BY Label ASC
  ''' ,CustomerType.Code ASC" and ReportSort "CustomerType.Label ASC". Any column index other than
  ''' CCODE or CLABEL sorts by CompanyCode.
  ''' </summary>
  Private Function MakeReq() As String

    Dim SQLQuery As String

    SQLQuery = "SELECT Code, CompanyCode, Label"

    SQLQuery = SQLQuery & " FROM CustomerType"

    SQLQuery = SQLQuery & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)


    SQLQuery = SQLQuery & " ORDER BY "

    Select Case colOrder
      Case CCODE
        SQLQuery &= "Code"
        ReportSort = "CustomerType.Code"
      Case CLABEL
        SQLQuery &= "Label"
        ReportSort = "CustomerType.Label"
      Case Else
        SQLQuery &= "CompanyCode"
        ReportSort = "CustomerType.CompanyCode"
    End Select

    SQLQuery &= IIf(descOrder, " DESC", " ASC")
    SQLQuery &= " ,CustomerType.Code ASC"
    ReportSort &= IIf(descOrder, " DESC", " ASC")

    MakeReq = SQLQuery


  End Function
  ''' <summary>
  ''' Report counterpart of MakeReq, using braced field names with + or - for direction. Code is
  ''' added as a secondary field only when the primary field is not Code.
  ''' </summary>
  Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)

    Dim lstQueryOrderBy As New GBasic.GGenericCollection(Of String)
    Dim queryOrderBy As String = String.Empty

    Select Case colOrder
      Case CCODE : queryOrderBy = "{CustomerType.Code}"
      Case CLABEL : queryOrderBy = "{CustomerType.Label}"
      Case Else : queryOrderBy = "{CustomerType.CompanyCode}"
    End Select
    queryOrderBy &= IIf(descOrder, "-", "+")
    lstQueryOrderBy.Add(queryOrderBy)

    If colOrder <> CCODE Then
      lstQueryOrderBy.Add("{CustomerType.Code}" & "+")
    End If

    Return lstQueryOrderBy

  End Function
  ''' <summary>
  ''' Counts the rows matching the grid's company filter. It returns 0 when the query fails.
  ''' </summary>
  Private Function CountReq() As Integer

    Dim MyRs As GBasic.GMDBResultSet
    Dim SQLQuery As String
    MyRs = Nothing

    SQLQuery = "SELECT count(*) as Nbr"

    SQLQuery = SQLQuery & " FROM CustomerType"

    SQLQuery = SQLQuery & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)


    If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(SQLQuery, MyRs) Then
      CountReq = MyRs.rdoColumns("Nbr").Value
      MyRs.Close()
    Else
      CountReq = 0
    End If

  End Function
  ''' <summary>
  ''' Saves the position as Deactivate does. Cancel is read and written back unchanged, so closing
  ''' is never cancelled here.
  ''' </summary>
  Private Sub frmCustomerTypeList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    Dim Cancel As Short = eventArgs.Cancel

    GGlobal.SaveCurRows(3, MyList.RowCount, TL.Bookmark)

    eventArgs.Cancel = Cancel

  End Sub
	Private Sub frmCustomerTypeList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

		GGlobal.mdiMainForm.MyStatusBar.State(1, "")

	End Sub
	Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick

		If cmdOpen.Enabled Then
			cmdOpen.PerformClick()
		End If

	End Sub
  ''' <summary>
  ''' Scans the MDI children for an mdiCustomerType whose trimmed code and company code equal the
  ''' given ones. It returns that form, or Nothing if there is none.
  ''' </summary>
  Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object

		For Each Form As System.Windows.Forms.Form In GGlobal.mdiMainForm.MDIs

			If TypeName(Form) = "mdiCustomerType" Then
				If Trim(CType(Form, mdiCustomerType).CustomerTypeCode.Value) = Trim(Code) And Trim(CType(Form, mdiCustomerType).CustomerTypeCompanyCode.Value) = Trim(CompanyCode) Then
					IsOpen = Form
					Exit Function
				End If
			End If
		Next
		IsOpen = Nothing

	End Function
	Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

		' Adds the new current row to the selection while it holds fewer entries than there are
		' rows, so the row moved to counts as selected for Open and Delete.
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(TL.Bookmark)
		End If

		UpdateContext()

	End Sub
	Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange

		UpdateContext()

	End Sub

	''' <summary>
	''' Clicking the current sort column toggles its direction, and a different column starts
	''' ascending. For example, two clicks on Label give Label DESC. The query is rebuilt before
	''' refreshing.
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
	Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown

		Dim KeyCode As Short = e.KeyCode
		' The modifier bits sit above bit 16 of KeyData, so Shift = 1, Ctrl = 2, Alt = 4. Delete
		' acts only with no modifier, and Shift = 2 means Ctrl+A alone selects all rows.
		Dim Shift As Short = e.KeyData \ &H10000

		If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
			cmdDelete.PerformClick()
		ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
			TL.MoveFirst()
			MyList.SelectAllRows()
			UpdateContext()
		End If

	End Sub
End Class
