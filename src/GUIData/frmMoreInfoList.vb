' Lists the MoreInfo records visible to the current company in a multi-select grid, and lets the
' user open, create, delete or print them. Load binds the grid to the query from MakeReq, and the
' first Activated pass fills it through RefreshList, which asks CountReq for the count when the
' grid wrapper reports -1 rows. The Shared colOrder and descOrder fields carry the sort from one
' instance of the form to the next. Header clicks change them, which rebuilds the grid query, and
' printing turns them into the report's sort fields. UpdateContext works out which buttons are
' enabled after each selection change, refresh or delete, and does nothing until Load sets
' formLoaded.
Option Strict Off
Option Explicit On 

Friend Class frmMoreInfoList
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Helper bound to this form in Load; here it is only used to center the window.
	''' </summary>
	Dim MyForm As New GUI.GForm
	''' <summary>
	''' Wraps the grid: it holds the SQL in Req, the row count and the selected bookmarks that
	''' delete, the ownership check and the Open button all read.
	''' </summary>
	Dim MyList As New GUI.GTDBGrid
	''' <summary>
	''' The same grid as MyList.List, assigned in Load; every column access goes through it, so it
	''' is Nothing until Load runs.
	''' </summary>
	Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	''' <summary>
	''' Grid events can fire while Load is still setting up columns; UpdateContext returns early
	''' until this is set at the end of Load.
	''' </summary>
	Dim formLoaded As Boolean = False
	''' <summary>
	''' Suffix for the status bar, set by LoadMessage and appended to the row count in RefreshList.
	''' </summary>
	Dim StatusMessage As String
	''' <summary>
	''' Shared, so the sort column last chosen in any instance is reused when the list is opened
	''' again; it holds one of the column constants below.
	''' </summary>
	Private Shared colOrder As Short = 0 'Par défaut on trie la première colonne
    ''' <summary>
    ''' Also Shared; True makes both MakeReq and MakeQueryOrderByForReport sort the chosen column in
    ''' descending order.
    ''' </summary>
    Private Shared descOrder As Boolean = False
	Dim ReportSort As String
    ''' <summary>
    ''' Grid column indices. They follow the field order of the SELECT in MakeReq and the DataField
    ''' bindings in Load, and they are also the values stored in colOrder.
    ''' </summary>
    Private Const CCODE As Short = 0
    Private Const CCOMPANY As Short = 1
    Private Const CLABEL As Short = 2
    Private Const CISYS As Short = 3
    ''' <summary>
    ''' Result of the SGDMoreInfoUpd rights check in Load; it gates both New and Delete.
    ''' </summary>
    Dim AllowUpd As Boolean
	
    ''' <summary>
    ''' The members count from 0 to 3, the same numbers LoadMessage passes as the second argument
    ''' for the label, title and status texts.
    ''' </summary>
    Private Enum ELabel
        EColCode = 0
        EColLabel
        ETitle
        EStatus
    End Enum
	
    ''' <summary>
    ''' The explicit assignments leave 2 and 7 unused, so EPGRMin is 8 and the list runs up to
    ''' EPGRPersonal = 34; cmdPrint_Click passes the same numbers as literals, for example 32 with
    ''' FHRRegExpr and 34 with FHRPersonal.
    ''' </summary>
    Private Enum EMoreInfo
        ERTitle = 0
        EREdit
        EPGRCode = 3
        EPGRLabel
        EPGRInfoListCode = 5
        EPGRFormat
        EPGRMin = 8
        EPGRMax
        EPGRMultiLine
        EPGRFree
        EPGRType
        EPGRProcessType
        EPGRYes
        EPGRNo
        EPGRNumeric
        EPGRText
        EPGRControl
        EPGRNoControl
        EPGROther
        EPGRVisible
        EPGRInfoSys
        EPGRDefaultValue
        EPGRDay
        EPGRPeriod
        EPGRList
        EPGRPerformance
        EPGRDate
        EPGRDateTime
        EPGRBoolean
        EPGRPhoto
        EPGRRegExpr
        EPGRAdditionalInfo
        EPGRPersonal
    End Enum

''' <summary>
''' Derives the four action buttons from the user's rights, the grid and the selection. Delete needs
''' the update right, at least one visible row, no open editor for the current row, and OwnMoreInfo
''' to hold. Open needs a row and fewer than two selected bookmarks, so selecting several rows
''' disables it, and double-click with it.
''' </summary>
Private Sub UpdateContext()

  If Not formLoaded Then Return

With MyList
        ' VB And does not short-circuit, so IsOpen and OwnMoreInfo run on every call, including
        ' one lookup per selected row, even when AllowUpd is False.
        Me.cmdDelete.Enabled = Me.AllowUpd And (Me.TL.VisibleRows > 0) And (Me.IsOpen(TL.Columns(1).Text, TL.Columns(0).Text) Is Nothing) And Me.OwnMoreInfo()
        Me.cmdNew.Enabled = Me.AllowUpd
	  Me.cmdOpen.Enabled = (Me.TL.VisibleRows > 0) And (.SelBookmarks.Count < 2)
	  Me.cmdPrint.Enabled = (Me.TL.VisibleRows > 0)
End With

End Sub
	
	''' <summary>
	''' True only when every selected row may be deleted by this user. Admins pass at once. For
	''' anyone else, each row must be found, belong to the current company and have an empty
	''' ExternalRef. An empty selection returns True.
	''' </summary>
	Private Function OwnMoreInfo() As Boolean

        If (GGlobal.UI.Cashier.IsAdmin) Then Return True

		Dim MoreInfo As New GData.GMoreInfo
		Dim TLCode As New GBasic.GBString
		Dim CompanyCode As New GBasic.GBString

        For Each vTLCode As Object In Me.MyList.SelBookmarks
            ' Column 0 holds Code and column 1 holds CompanyCode, read at each bookmark rather
            ' than at the current row.
            TLCode.Value = Me.TL.Columns.Item(0).CellText(vTLCode)
            CompanyCode.Value = Me.TL.Columns.Item(1).CellText(vTLCode)
            ' The first failing row decides the result; the same MoreInfo instance is refilled for
            ' each row.
            If (Not UpgradeSupport.GDataGDGlobal_definst.GD.FindMoreInfo(CompanyCode, TLCode, MoreInfo)) Then Return False
            If (GGlobal.UI.Company.Code.Value <> MoreInfo.CompanyCode.Value) Then Return False
            If (String.IsNullOrEmpty(MoreInfo.ExternalRef.Value) = False) Then Return False
        Next

        Return True

    End Function

	
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
	
''' <summary>
''' Deletes each selected row after confirmation, then reloads the list. A row with an editor window
''' open is skipped without an error and stays in the list. The loop stops at the first failed
''' lookup or delete, so later rows are left as they are, and the error held by GD is shown once.
''' </summary>
Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
  Dim MoreInfo As New GData.GMoreInfo
  Dim Ok As Boolean
  Dim TLCode As New GBasic.GBString
  Dim CompanyCode As New GBasic.GBString

  Ok = True

  If GUI.GMessageBox.Display(0) = MsgBoxResult.Yes Then

    Cursor = System.Windows.Forms.Cursors.WaitCursor

    For Each vTLCode As Object In Me.MyList.SelBookmarks
      TLCode.Value = Me.TL.Columns.Item(0).CellText(vTLCode)
      CompanyCode.Value = Me.TL.Columns.Item(1).CellText(vTLCode)
      If Me.IsOpen(CompanyCode.Value, TLCode.Value) Is Nothing Then
        Ok = UpgradeSupport.GDataGDGlobal_definst.GD.FindMoreInfo(CompanyCode, TLCode, MoreInfo)
        ' Delete runs only when the lookup succeeded; either failure leaves Ok False for the error
        ' display below.
        If Ok Then Ok = MoreInfo.Delete(True)
        If Not Ok Then Exit For
      End If
    Next

    If Not Ok Then
      GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
    End If

    ' Records the current bookmark for this list area before the reload.
    GGlobal.ChangeCurRows(GGlobal.EDArea.EDListMoreInfo, Me.TL.Bookmark)

    Call Me.RefreshList()

    Call UpdateContext()

    Cursor = System.Windows.Forms.Cursors.Default

  End If

End Sub
	
    ''' <summary>
    ''' Opens an empty mdiMoreInfo in create mode, then closes this list.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        Dim NewCompany As New mdiMoreInfo

        NewCompany.Create = True
        NewCompany.Show()

        Me.Close()

    End Sub
	
    ''' <summary>
    ''' Acts on the current row, not on the whole selection. If an mdiMoreInfo for the same company
    ''' and code is already open, that window is restored and focused instead of opening a second
    ''' copy. The list closes in both cases.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim frm As System.Windows.Forms.Form

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        frm = Me.IsOpen(TL.Columns(1).Text, TL.Columns(0).Text)

        If Not frm Is Nothing Then
            Cursor = System.Windows.Forms.Cursors.Default
            frm.WindowState = System.Windows.Forms.FormWindowState.Normal
            frm.Focus()
            Me.Close()
        Else
            Dim mdiNew As New mdiMoreInfo

            mdiNew.MoreInfoCode.Value = TL.Columns(0).Text
            mdiNew.MoreInfoCompanyCode.Value = TL.Columns(1).Text
            mdiNew.Create = False
            Cursor = System.Windows.Forms.Cursors.Default
            mdiNew.Show()

            Me.Close()
        End If

    End Sub

''' <summary>
''' Builds and launches the printed list. SubreportToChange selects which report the following
''' Formulas and Connect assignments target: first the AdditionalInfo subreport, then the main
''' report (empty name), which is why the Formulas indices restart at 0. Each translated label is
''' passed through VBtoCR and wrapped in single quotes to form a string formula.
''' </summary>
Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
  Dim sFileName As String = Nothing
  Dim ReportDoc As New GUI.GReportDoc

  Cursor = System.Windows.Forms.Cursors.WaitCursor

  ReportDoc.WindowTitle = GGlobal.MMessage.FindMessage(135, 0)
  ReportDoc.ReportTitle = ReportDoc.WindowTitle

  ReportDoc.SubreportToChange = "AdditionalInfo"
  ReportDoc.Formulas(0) = "FHRInfoListCode='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 5)) & "'"
  ReportDoc.Formulas(1) = "FHRFree='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 11)) & "'"
  ReportDoc.Formulas(2) = "FHRFormat='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 6)) & "'"
  ReportDoc.Formulas(3) = "FHRRegExpr='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 32)) & "'"
  ReportDoc.Formulas(4) = "FHRMultiLine='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 10)) & "'"
  ReportDoc.Formulas(5) = "Yes='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 14)) & "'"
  ReportDoc.Formulas(6) = "No='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 15)) & "'"

  ReportDoc.SubreportToChange = ""
  ' Header text: a translated prefix, the current date and time from Now, then the active season
  ' label.
  ReportDoc.Formulas(0) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 1)) & " " & Now() & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"
  ReportDoc.Formulas(1) = "FHRCode='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 3)) & "'"
  ReportDoc.Formulas(2) = "FHRLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 4)) & "'"
  ReportDoc.Formulas(3) = "FPFCopyRight='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GGPLApplication_definst.GetCopyright()) & "'"
  ReportDoc.Formulas(4) = "FHRMin='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 8)) & "'"
  ReportDoc.Formulas(5) = "FHRMax='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 9)) & "'"
  ReportDoc.Formulas(6) = "FHRType='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 12)) & "'"
  ReportDoc.Formulas(7) = "FHRProcessType='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 13)) & "'"
  ReportDoc.Formulas(8) = "Yes='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 14)) & "'"
  ReportDoc.Formulas(9) = "No='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 15)) & "'"
  ReportDoc.Formulas(10) = "Type_Numeric='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 16)) & "'"
  ReportDoc.Formulas(11) = "Type_Text='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 17)) & "'"
  ReportDoc.Formulas(12) = "Type_List='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 26)) & "'"
  ReportDoc.Formulas(13) = "Type_Performance='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 27)) & "'"
  ReportDoc.Formulas(14) = "Type_Date='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 28)) & "'"
  ReportDoc.Formulas(15) = "Type_DateTime='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 29)) & "'"
  ReportDoc.Formulas(16) = "Type_Boolean='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 30)) & "'"
  ReportDoc.Formulas(17) = "Type_Photo='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 31)) & "'"
  ReportDoc.Formulas(18) = "Control='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 18)) & "'"
  ReportDoc.Formulas(19) = "NoControl='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 19)) & "'"
  ReportDoc.Formulas(20) = "Type_Other='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 20)) & "'"
  ReportDoc.Formulas(21) = "FHRVisible='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 21)) & "'"
  ReportDoc.Formulas(22) = "FHRInfoSys='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 22)) & "'"
  ReportDoc.Formulas(23) = "FHRDefaultValue='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 23)) & "'"
  ReportDoc.Formulas(24) = "ControlDay='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 24)) & "'"
  ReportDoc.Formulas(25) = "ControlPeriod='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 25)) & "'"
  ' Company name and code go through their own VBtoCR; a name N and a code C give 'N (C)'.
  ReportDoc.Formulas(26) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")" & "'"
  ReportDoc.Formulas(27) = "FHRPersonal='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(135, 34)) & "'"
  ' Passes the company's IsOtherConfigSuppliers flag as a "name;value;TRUE" parameter string.
  ReportDoc.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers().ToString() & ";TRUE"

  ' Uses the same company filter as MakeReq and CountReq, so the report covers the same rows as
  ' the grid.
  ReportDoc.SelectionFormula = "{MoreInfo.CompanyCode} " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)

  ' Sort fields come from the shared sort state, so the report follows the grid's current sort
  ' column and direction.
  Dim index As Short = 0
  For Each v As String In MakeQueryOrderByForReport()
    ReportDoc.SortFields(index) = v
    index += 1
  Next

  ' The report file name is read from configuration and joined to G7Path with a backslash; an
  ' empty entry leaves only the folder plus the separator.
  GGlobal.Config.ReadString("MoreInfoList", "Report", "", sFileName, False)
  ReportDoc.ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & sFileName

  ReportDoc.WindowState = System.Windows.Forms.FormWindowState.Maximized
  ReportDoc.Destination = 0
  ' The connection is set on the subreport and again on the main report, switching
  ' SubreportToChange between the two assignments.
  ReportDoc.SubreportToChange = "AdditionalInfo"
  ReportDoc.Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"

  ReportDoc.SubreportToChange = ""
  ReportDoc.Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
  ReportDoc.Action = 1

  Cursor = System.Windows.Forms.Cursors.Default

End Sub
	
''' <summary>
''' The Static flag lets the body run only on the first activation, so the list is loaded once and
''' later activations leave the grid as it is. On Error Resume Next keeps the remaining steps
''' running if one of them fails.
''' </summary>
Private Sub frmMoreInfoList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
  Static Not_Already_Activated As Boolean = True
  If Not_Already_Activated Then
    Not_Already_Activated = False
  Else
    Exit Sub
  End If

  On Error Resume Next

  Cursor = System.Windows.Forms.Cursors.WaitCursor

  Call RefreshList()

  Call UpdateContext()

  cmdOpen.Focus()

  Cursor = System.Windows.Forms.Cursors.Default

End Sub

  ''' <summary>
  ''' Reloads the grid and restores the stored position. When the wrapper reports -1 as its row
  ''' count, CountReq supplies the number, so the status bar and the test below use a real count.
  ''' </summary>
  Private Sub RefreshList()
    MyList.Refresh()

    If MyList.RowCount = -1 Then
      MyList.RowCount = CountReq()
    End If

    GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)

    If MyList.RowCount > 0 Then
      ' With no stored position, the grid starts at the first row.
      If GGlobal.GetCurRows(GGlobal.EDArea.EDListMoreInfo) = "" Then
        TL.MoveFirst()
      Else
        ' If moving to the stored bookmark fails, control jumps to the handler, which steps back
        ' one row; Exit Sub keeps the handler from running after a successful move.
        On Error GoTo MyErrorHandler
        TL.MoveRelative(0, CInt(GGlobal.GetCurRows(GGlobal.EDArea.EDListMoreInfo)))
        Exit Sub
MyErrorHandler:
        TL.MovePrevious()
      End If
    End If
  End Sub
	
    ''' <summary>
    ''' Saves the row count and bookmark for this list area so the position can be restored later,
    ''' and clears the status bar slot that RefreshList fills.
    ''' </summary>
    Private Sub frmMoreInfoList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
        GGlobal.SaveCurRows(GGlobal.EDArea.EDListMoreInfo, CShort(MyList.RowCount), Me.TL.Bookmark)
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
    End Sub
	
''' <summary>
''' Order matters here: the wrapper gets its query before Init, the columns are bound after Init
''' sets up four of them, and formLoaded is set only after the captions are loaded.
''' </summary>
Private Sub frmMoreInfoList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        MyForm.CenterScreen()

        AllowUpd = GGlobal.UI.Cashier.Allow("SGDMoreInfoUpd")

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        MyList.List = TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = True

        MyList.Req = Me.MakeReq

        MyList.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN, 4, 0.1) 'Nombre de colonnes

        ' The DataField names match the column names selected in MakeReq.
        Me.TL.Columns.Item(CCODE).DataField = "Code"
        Me.TL.Splits.Item(0).DisplayColumns.Item(CCODE).Width = 80

        Me.TL.Columns.Item(CCOMPANY).DataField = "CompanyCode"
        Me.TL.Splits.Item(0).DisplayColumns.Item(CCOMPANY).Width = 80

        Me.TL.Columns.Item(CLABEL).DataField = "Label"
        Me.TL.Splits.Item(0).DisplayColumns.Item(CLABEL).Width = 300

        Me.TL.Columns.Item(CISYS).DataField = "InfoSys"
        Me.TL.Splits.Item(0).DisplayColumns.Item(CISYS).Width = 50

        ' Without other config suppliers, the company column is hidden and the label column gets
        ' the extra width.
        If GGlobal.UI.Company.IsOtherConfigSuppliers() = False Then
            Me.TL.Splits.Item(0).DisplayColumns.Item(CLABEL).Width = 400
            Me.TL.Splits.Item(0).DisplayColumns.Item(CCOMPANY).Visible = False
        End If

  ' InfoSys is shown through value items: True shows a fixed text and False a blank cell.
  ' Translate makes the grid display these texts instead of the raw booleans.
  Dim vi As C1.Win.C1TrueDBGrid.ValueItem
  vi = New C1.Win.C1TrueDBGrid.ValueItem
  vi.Value = True
  vi.DisplayValue = "FABRIKAM"
  Me.TL.Columns(CISYS).ValueItems.Values.Add(vi)
  vi = New C1.Win.C1TrueDBGrid.ValueItem
  vi.Value = False
  vi.DisplayValue = ""
  Me.TL.Columns(CISYS).ValueItems.Values.Add(vi)
  Me.TL.Columns(CISYS).ValueItems.Translate = True
  Me.TL.Columns(CISYS).ValueItems.Presentation = C1.Win.C1TrueDBGrid.PresentationEnum.Normal
  Me.TL.Splits.Item(0).ExtendRightColumn = True

  Call LoadIcon()

        Call LoadMessage()

        formLoaded = True
        Call UpdateContext()

  ' The size at load becomes the smallest size the window can be resized to.
  Me.MinimumSize = Me.Size

        Cursor = System.Windows.Forms.Cursors.Default

End Sub
	
  Private Sub LoadIcon()
    Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-Attribute")
  End Sub

  ''' <summary>
  ''' Sets the column captions, window title, status suffix and button texts from the translation
  ''' tables; the InfoSys column header is left blank.
  ''' </summary>
  Private Sub LoadMessage()
    TL.Columns.Item(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
    TL.Columns.Item(CCOMPANY).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
    TL.Columns.Item(CLABEL).Caption = GGlobal.MMessage.FindMessage(27, 1) 'Libellé
    TL.Columns.Item(CISYS).Caption = ""
    Me.Text = GGlobal.MMessage.FindMessage(27, 2) 'Liste des informations complémentaires
    StatusMessage = GGlobal.MMessage.FindMessage(27, 3) 'informations complémentaires


    cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
    cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
    cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
    cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
    cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)

  End Sub

''' <summary>
''' Builds the grid query with the current company filter. It orders by the column in colOrder, then
''' by Code ascending to break ties. For example, colOrder = CLABEL with descOrder True gives "ORDER
''' BY Label DESC ,MoreInfo.Code ASC". Any value not listed, CCODE included, sorts by Code.
''' </summary>
Private Function MakeReq() As String
  Dim WhereCompanyCode As New GBasic.GBBoolean
  Dim Req As String
  WhereCompanyCode.Value = True

  Req = "SELECT Code, CompanyCode, Label, InfoSys"
  Req = Req & " FROM MoreInfo"
  Req = Req & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
  Req = Req & " ORDER BY "
  Select Case colOrder
    Case CLABEL
      Req = Req & "Label"
      ReportSort = "MoreInfo.Label"
    Case CISYS
      Req = Req & "InfoSys"
      ReportSort = "MoreInfo.Code"
    Case CCOMPANY
      Req = Req & "CompanyCode"
      ReportSort = "MoreInfo.CompanyCode"
    Case Else
      Req = Req & "Code"
      ReportSort = "MoreInfo.Code"
  End Select

  Req = Req & IIf(descOrder, " DESC", " ASC")
  Req = Req & " ,MoreInfo.Code ASC"
  ReportSort = ReportSort & IIf(descOrder, " DESC", " ASC")


  MakeReq = Req

End Function
''' <summary>
''' Returns exactly one report sort field for colOrder, with + for ascending and - for descending;
''' for example, CCOMPANY descending gives {MoreInfo.CompanyCode}-. The InfoSys column falls into
''' Case Else and sorts by Code.
''' </summary>
Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)
    Dim result As New GBasic.GGenericCollection(Of String)


    Select Case colOrder
        Case CCOMPANY
            result.Add("{MoreInfo.CompanyCode}" & IIf(descOrder, "-", "+"), Nothing, Nothing, Nothing)
        Case CCODE
            result.Add("{MoreInfo.Code}" & IIf(descOrder, "-", "+"), Nothing, Nothing, Nothing)
        Case CLABEL
            result.Add("{MoreInfo.Label}" & IIf(descOrder, "-", "+"), Nothing, Nothing, Nothing)
        Case Else
            result.Add("{MoreInfo.Code}" & IIf(descOrder, "-", "+"), Nothing, Nothing, Nothing)
    End Select

    Return result

End Function

  ''' <summary>
  ''' Counts rows with the same WHERE clause as MakeReq; if the query fails, it returns 0 instead of
  ''' raising an error.
  ''' </summary>
  Private Function CountReq() As Integer
    Dim Rs As GBasic.GMDBResultSet = Nothing
    Dim Req As String
    Dim QueryResult As Integer
   
    Req = " SELECT count(*) AS Nbr"
    Req = Req & " FROM MoreInfo"
    Req = Req & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
    If (UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req, Rs, QueryResult)) Then
      CountReq = CInt(Rs.rdoColumns("Nbr").Value)
      Rs.Close()
    Else
      CountReq = 0
    End If
  End Function

    ''' <summary>
    ''' Stores the position as Deactivate does; Cancel is read and written back unchanged, so this
    ''' handler never blocks closing.
    ''' </summary>
    Private Sub frmMoreInfoList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Cancel As Short = eventArgs.Cancel
        Call GGlobal.SaveCurRows(GGlobal.EDArea.EDListMoreInfo, CShort(MyList.RowCount), Me.TL.Bookmark)
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Clears the status bar slot so the row count does not stay visible after the window is gone.
    ''' </summary>
    Private Sub frmMoreInfoList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        'Pour eviter les doubles click quand on ouvre la fiche et on reclique dessus
        If Me.cmdOpen.Enabled = True Then
            Me.cmdOpen.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Scans the main window's MDI children for an mdiMoreInfo whose code and company match once
    ''' both sides are trimmed, and returns the first match or Nothing. Delete uses it to skip
    ''' records being edited, and Open uses it to reuse an existing window.
    ''' </summary>
    Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object
        Dim obj As Object
        For Each obj In GGlobal.mdiMainForm.MDIs
            If TypeName(obj) = "mdiMoreInfo" Then
                If Trim(DirectCast(obj, mdiMoreInfo).MoreInfoCode.Value) = Trim(Code) And Trim(DirectCast(obj, mdiMoreInfo).MoreInfoCompanyCode.Value) = Trim(CompanyCode) Then
                    IsOpen = obj
                    Exit Function
                End If
            End If
        Next
        IsOpen = Nothing
    End Function


    ''' <summary>
    ''' Moving to a row adds it to the selected bookmarks, unless the selection already holds as
    ''' many entries as the grid has rows. This way the current row counts as selected for Delete
    ''' and OwnMoreInfo.
    ''' </summary>
    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
        If Me.MyList.SelBookmarks.Count < Me.MyList.RowCount Then
            Me.MyList.SelBookmarks.Add(Me.TL.Bookmark, Nothing, Nothing, Nothing)
        End If

        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Clicking the current sort column again flips the direction; clicking another column starts
    ''' ascending. Clicking Label, Label, then Code gives Label ASC, Label DESC, then Code ASC. The
    ''' query is rebuilt before RefreshList reloads the grid.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        If e.ColIndex = CShort(colOrder) Then
            descOrder = Not descOrder
        Else
            descOrder = False
        End If
        colOrder = CShort(e.ColIndex)
        MyList.Req = MakeReq()
        Call RefreshList()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim Keys As Short = e.KeyCode
        ' Integer division by &H10000 shifts the modifier flags down: Shift gives 1, Ctrl 2 and
        ' Alt 4, so 0 means no modifier and 2 means Ctrl alone.
        Dim Shift As Short = CShort(e.KeyData \ &H10000)

        ' The Delete key with no modifier acts like the Delete button, and only while that button
        ' is enabled.
        If cmdDelete.Enabled And Shift = 0 And Keys = System.Windows.Forms.Keys.Delete Then
            cmdDelete.PerformClick()
            Exit Sub
        End If

        ' Asc("A"c) is 65, the same value as Keys.A. The grid moves to the first row before
        ' selecting all rows, and UpdateContext runs afterwards because the selection changed.
        If Shift = 2 And Keys = Asc("A"c) Then ' Ctrl+A SelectAll
            If TL.VisibleRows > 0 Then
                TL.MoveFirst()
                MyList.SelectAllRows()
                UpdateContext()
            End If
        End If
    End Sub
End Class
