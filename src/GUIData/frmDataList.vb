Option Strict Off
Option Explicit On
''' <summary>
''' What the lists of this part that GGlobal.ShowFormList opens have in common: the rows of Table
''' of the company and its configuration suppliers (code, company code, label and, when KeyField
''' is set, one more key), filtered by code, with buttons to create, copy, open and delete. Each
''' list says which table, which rights, and which forms create and edit its rows.
''' </summary>
Friend Class frmDataList
	Inherits System.Windows.Forms.Form

	Protected Const CCODE As Short = 0
	Protected Const CCOMPANY As Short = 1
	Protected Const CLABEL As Short = 2
	Protected Const CKEY As Short = 3

	Protected MyList As New GUI.GTDBGrid
	Protected TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Protected AllowUpd As Boolean
	Private formLoaded As Boolean

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

#Region "What each list says"
	''' <summary>The table the rows come from.</summary>
	Protected Overridable ReadOnly Property Table() As String
		Get
			Return ""
		End Get
	End Property

	''' <summary>A fourth column that belongs to the key of a row (minimum unit, type), or "".</summary>
	Protected Overridable ReadOnly Property KeyField() As String
		Get
			Return ""
		End Get
	End Property

	''' <summary>More conditions on the rows, starting with " AND ".</summary>
	Protected Overridable ReadOnly Property Where() As String
		Get
			Return ""
		End Get
	End Property

	''' <summary>The database of the table.</summary>
	Protected Overridable ReadOnly Property DSN() As String
		Get
			Return UpgradeSupport.GDataGDGlobal_definst.GD.DSN
		End Get
	End Property

	''' <summary>The right that creating, changing and deleting rows needs.</summary>
	Protected Overridable ReadOnly Property UpdRight() As String
		Get
			Return ""
		End Get
	End Property

	''' <summary>The message group of the list's title (message 0).</summary>
	Protected Overridable ReadOnly Property Domain() As EUIDataDomain
		Get
			Return EUIDataDomain.EUIDDData
		End Get
	End Property

	''' <summary>
	''' The form that creates a row, a copy of the current one with Copy; Nothing when the list has
	''' none. A dialog is shown once the list has closed, an editor in the main window.
	''' </summary>
	Protected Overridable Function NewForm(ByVal Copy As Boolean) As System.Windows.Forms.Form
		Return Nothing
	End Function

	''' <summary>The editor of the current row.</summary>
	Protected Overridable Function OpenForm() As System.Windows.Forms.Form
		Return Nothing
	End Function

	''' <summary>Deletes one row; False (with GD.Error set) when it could not.</summary>
	Protected Overridable Function DeleteRow(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Key As String) As Boolean
		Return False
	End Function
#End Region

	''' <summary>The text of a column of the current row.</summary>
	Protected Function Cell(ByVal Col As Short) As String
		Return Trim(TL.Columns(Col).Text)
	End Function

	Private Function MakeReq() As String
		Dim Req As String = "SELECT Code, CompanyCode, Label"
		If KeyField <> "" Then Req = Req & ", " & KeyField
		Req = Req & " FROM " & Table
		Req = Req & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		Req = Req & Where
		If Trim(mskFilter.Text) <> "" Then
			Dim Filter As New GBasic.GBString(Trim(mskFilter.Text))
			Req = Req & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Code", Filter.TranslateLikeCriteria(True), False)
		End If
		Req = Req & " ORDER BY Code, CompanyCode"
		If KeyField <> "" Then Req = Req & ", " & KeyField
		Return Req
	End Function

	Private Sub frmDataList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		AllowUpd = UpdRight <> "" AndAlso GGlobal.UI.Cashier.Allow(UpdRight)

		MyList.List = TDBGrid1
		TL = MyList.List
		MyList.MultipleSelect = True
		MyList.Req = MakeReq()
		MyList.Init(DSN, 3, 0.3)
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CCOMPANY).DataField = "CompanyCode"
		TL.Columns(CLABEL).DataField = "Label"
		' The key column is hidden but is still read by Open and Delete.
		If KeyField <> "" Then
			TL.Columns(CKEY).DataField = KeyField
			TL.Splits(0).DisplayColumns(CKEY).Visible = False
		End If
		' The company column matters only when the rows of supplier configurations are shown.
		If Not GGlobal.UI.Company.IsOtherConfigSuppliers Then
			TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
		End If

		With UpgradeSupport.GUIGUIGlobal_definst.GU.Translator
			Me.Text = GGlobal.MMessage.FindMessage(Domain, 0) & " - " & .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUObjectList)
			TL.Columns(CCODE).Caption = .GetCleanMessage(.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode))
			TL.Columns(CCOMPANY).Caption = .GetCleanMessage(.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode))
			TL.Columns(CLABEL).Caption = .GetCleanMessage(.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColLabel))
			lblFilter.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
			cmdList.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
			cmdNew.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
			cmdOpen.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
			cmdDelete.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
			cmdClose.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
		End With

		' Message 1 of the list's group names the copy.
		cmdNewCopy.Text = GGlobal.MMessage.FindMessage(Domain, 1)

		formLoaded = True
		UpdateContext()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub UpdateContext()
		If Not formLoaded Then Exit Sub
		Dim OneRow As Boolean = MyList.RowCount > 0 And MyList.SelBookmarks.Count < 2
		cmdNew.Enabled = AllowUpd
		cmdNewCopy.Enabled = AllowUpd And OneRow
		cmdOpen.Enabled = OneRow
		cmdDelete.Enabled = AllowUpd And MyList.RowCount > 0
		GGlobal.mdiMainForm.MyStatusBar.State(GUI.GDeclaration.EStatusInfo.RowCount, CStr(MyList.RowCount))
	End Sub

	Private Sub RefreshList()
		MyList.Req = MakeReq()
		MyList.Refresh()
		UpdateContext()
	End Sub

	Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdList.Click
		RefreshList()
	End Sub

	Private Sub ShowNew(ByVal Copy As Boolean)
		Dim f As System.Windows.Forms.Form = NewForm(Copy)
		If f Is Nothing Then Exit Sub
		If f.IsMdiChild Then
			f.Show()
		Else
			' A dialog opens once this list has closed (GGlobal.ShowFormList).
			GGlobal.FormToShow = f
			GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
		End If
		Me.Close()
	End Sub

	Private Sub cmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		ShowNew(False)
	End Sub

	Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click
		ShowNew(True)
	End Sub

	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Dim f As System.Windows.Forms.Form = OpenForm()
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If f Is Nothing Then
			GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
			Exit Sub
		End If
		f.Show()
		Me.Close()
	End Sub

	Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim Ok As Boolean = True
		If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) <> MsgBoxResult.Yes Then Exit Sub
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' The first failure stops; rows deleted before it stay deleted.
		For Each Bookmark As Object In MyList.SelBookmarks
			Dim Key As String = ""
			If KeyField <> "" Then Key = Trim(TL.Columns(CKEY).CellText(Bookmark))
			Ok = DeleteRow(New GBasic.GBString(Trim(TL.Columns(CCOMPANY).CellText(Bookmark))), New GBasic.GBString(Trim(TL.Columns(CCODE).CellText(Bookmark))), Key)
			If Not Ok Then Exit For
		Next
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If Not Ok Then GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
		RefreshList()
	End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub

	Private Sub TDBGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.DoubleClick
		If cmdOpen.Enabled Then cmdOpen.PerformClick()
	End Sub

	Private Sub TDBGrid1_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TDBGrid1.Click
		UpdateContext()
	End Sub
End Class
