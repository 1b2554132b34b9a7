' Lists accounts in a grid, filtered by the current company configuration and by an optional code
' pattern typed or picked in the combo, and lets the user open, create, delete and print them.
' Load connects the grid through MyList, binds the columns, loads captions and the combo, and only
' then sets formLoaded so UpdateContext may run; the first Activated event fills the grid. MakeReq
' builds the SQL from MakeQueryLimit and MakeQueryOrderBy, and RefreshList reruns it, falls back
' to CountReq for the row count, and returns to the row that was saved in GGlobal under EGAlias.
' That row is saved on Closing and Deactivate, and the Delete, List and Clear actions reset it.
' Printing builds a report whose selection and sort expressions mirror the SQL ones.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Friend Class frmAccountList
    Inherits System.Windows.Forms.Form
	
	'Grid Column Number
	Const CCODE As Short = 0
	Const CCOMPANY As Short = 1
	Const CLABEL As Short = 2
	Const CNUM As Short = 3
	
    ''' <summary>
    ''' Set once in Load from the cashier permission "SGDIbanUpd"; UpdateContext uses it to enable
    ''' New and Delete.
    ''' </summary>
    Dim m_AllowUpd As Boolean
	
	'order for list
	Shared colOrder As Short
	Shared descOrder As Boolean
	
	''' <summary>
	''' Holds the grid's SQL in Req, its RowCount and the multi-row selection in SelBookmarks.
	''' </summary>
	Dim MyList As New GUI.GTDBGrid
	''' <summary>
	''' Set in Load to MyList.List, which is the same TDBGrid1 control; used for column and cursor
	''' access.
	''' </summary>
	Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Dim MyForm As New GUI.GForm
	
	''' <summary>
	''' Translated suffix shown after the row count in the middle of the status bar; loaded in
	''' LoadMessage.
	''' </summary>
	Dim StatusMessage As String
	''' <summary>
	''' Checked by UpdateContext, so grid events raised while Load is still binding columns and
	''' reading permissions do nothing.
	''' </summary>
	Private formLoaded As Boolean = False
	
	''' <summary>
	''' Message ids passed to FindMessage in the account domain; the numbers are lookup keys, not
	''' positions, so gaps between them are expected.
	''' </summary>
	Private Enum ELabel
		EFormTitle = 1
		EFrameTitle = 2
		ELabelSelection = 3
		
		'Column Titles
		ELblCCode = 11
		ElblCNum = 12
		ELblCLabel = 13
		
		EStatus = 14
		
		'report section
		EReportTitle = 15
		EFRHNow = 30
		EFRHCode = 31
		EFRHLabel = 18
		EFRHNum = 19
        EFRHLanguage = 32

    End Enum

    ''' <summary>
    ''' Blanking the combo and running the List handler drops the code filter, rebuilds the request
    ''' and clears the saved row.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        GCombo.Text = ""
        cmdList_Click(CmdList, New System.EventArgs())
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub CmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: Delete the selected accounts
        'Syntax:  Call cmdDel_Click
        'Parameters:  none
        'Returns: none
        '''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim Account As New GData.GAccount
        Dim i As Object
        Dim OK As Boolean
        Dim sCode As New GBasic.GBString
        Dim sCompanyCode As New GBasic.GBString

        'Variable is used to check if problem while deleting
        OK = True

        ' Work happens only on a Yes answer; the combo is reloaded below whatever the answer was.
        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then

            ' Every selected bookmark is processed in turn. An account that is open in an
            ' mdiAccount window is skipped with no message and leaves OK unchanged.
            Me.Cursor = Windows.Forms.Cursors.WaitCursor

            'check if the account is used by somebody if not we can delete it
            For Each i In MyList.SelBookmarks

                'save current code
                sCode.Value = TL.Columns(CCODE).CellValue(i)
                sCompanyCode.Value = TL.Columns(CCOMPANY).CellValue(i)

                'Check if the account is open
                If IsOpen(sCompanyCode.Value, sCode.Value) Is Nothing Then

                    'Find the account
                    OK = GData.GDGlobal.GD.FindAccount(sCompanyCode, sCode, Account)

                    ' When FindAccount fails, OK is False and the check below ends the loop.
                    If OK = True Then

                        'Check if the account is a generic account
                        If Account.ExternalRef.Value = "" Then

                            'Delete the account
                            OK = Account.Delete(True)
                            
                        Else
                            ' An account with a non-empty ExternalRef is not deleted: its code and
                            ' label are reported at once, and OK stays True so the loop moves on
                            ' to the next selection.
                            GData.GDGlobal.GD.Error.InitWithString(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDeleteImpossible), GBasic.GDeclaration.EErrorLevel.ELError, "", "", Account.Code.Value & " " & Account.Label.Value, "", 0, "")
                            GUI.GErrorMessage.Display(GData.GDGlobal.GD.Error, True, "", "", Nothing)
                        End If
                    End If
                    ' The first failed find or delete stops the loop. Accounts deleted earlier
                    ' stay deleted, and the pending error is shown once after the loop.
                    If OK = False Then
                        Exit For
                    End If
                End If
            Next i

            If OK = False Then
                GUI.GErrorMessage.Display(GData.GDGlobal.GD.Error, True, "", "", Nothing)
            End If

            'reinit DBgrid
            GGlobal.ChangeCurRows(EGGlobalGrid.EGAlias, TL.Bookmark)
            ' The current bookmark is stored as the saved row and the list is refreshed.
            ' cmdList_Click then rebuilds the request with the current filter and clears that
            ' saved row, so the grid ends on its first row.
            RefreshList()
            UpdateContext()

            cmdList_Click(eventSender, eventArgs)

            Me.Cursor = Windows.Forms.Cursors.Default
        End If

        'Comobox content
        LoadCombo()

    End Sub

    ''' <summary>
    ''' Clears the saved row, so RefreshList moves to the first row, then regenerates the SQL from
    ''' the current combo text and sort state.
    ''' </summary>
    Private Sub cmdList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdList.Click

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: list the account
        'Syntax:  Call cmdList_Click
        'Parameters:  none
        'Returns: none
        '''''''''''''''''''''''''''''''''''''''''''''''''''

        'init current row
        GGlobal.ChangeCurRows(EGGlobalGrid.EGAlias, "")

        MyList.Req = MakeReq()
        RefreshList()
        UpdateContext()

    End Sub

    ''' <summary>
    ''' Opens an empty mdiAccount in create mode and closes the list; Closing saves the grid
    ''' position first.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: create a new Account
        'Syntax:  Call cmdNew_Click
        'Parameters:  none
        '''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim MDI As New mdiAccount

        'New account
        MDI.Create = True
        MDI.Show()

        'unload this form
        Close()

    End Sub

    ''' <summary>
    ''' Columns 1 and 0 are CCOMPANY and CCODE of the current row. If an mdiAccount window for that
    ''' company and code already exists, it is restored and focused instead of opening a second one.
    ''' In both cases the list closes.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: open an Account
        'Syntax:  Call cmdOpen_Click
        'Parameters:  none
        'Returns: none
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim MDI As New mdiAccount
        Dim MForm As System.Windows.Forms.Form
        'get the MDI Form
        MForm = IsOpen(TL.Columns(1).Text, TL.Columns(0).Text)

        If Not MForm Is Nothing Then

            Me.Cursor = Windows.Forms.Cursors.Default
            MForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            MForm.Focus()

            'unload this form
            Close()

        Else

            'set the properties
            MDI.AccountCode.Value = VB.Trim(TL.Columns(0).Text)
            ' Values are trimmed because IsOpen compares trimmed values, so a later open of the
            ' same account finds this window.
            MDI.AccountCompanyCode.Value = VB.Trim(TL.Columns(1).Text)
            MDI.Create = False

            Me.Cursor = Windows.Forms.Cursors.Default
            MDI.Show()

            'unload this form
            Close()

        End If

    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: Print the account list
        'Syntax:  Call cmdPrint_Click
        'Parameters:  none
        'Returns: none
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim i As Short
        Dim ReportFileName As String = Nothing
        Dim Account As New GData.GAccount
        Dim sqlCountry As String

        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        'report form
        Dim MyReport As New GUI.GReportDoc

        'Init csv fileName/report title
        Dim Title As String = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EReportTitle)
        ' Only a selected combo item (SelectedIndex not -1) adds the "filtered" suffix;
        ' MakeQueryLimitForReport filters on the combo text whatever the index is.
        If GCombo.SelectedIndex <> -1 Then
            Title = Title & " " & GBasic.GBGlobal.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUFiltered)))
        End If

        'Parameters
        MyReport.WindowTitle = Title
        MyReport.ReportTitle = Title

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'formulas
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Translate the generic accounts
        i = 0
        ' Builds one CASE per country index from 0 to GetNbOfCountry() - 1. With two countries
        ' labelled A and B, sqlCountry becomes " CASE 0 : 'A' CASE 1 : 'B'", and formula 5 turns
        ' it into a SELECT on {Account.Country}. With no countries, the SELECT has no cases.
        sqlCountry = String.Empty
        While i < Account.GetNbOfCountry()
            sqlCountry = sqlCountry & " CASE " & i & " : '" & Account.GetCountryLabel(i) & "'"
            i += 1
        End While

        'Time
        MyReport.Formulas(0) = "FRHNow='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EFRHNow)) & " " & CStr(Now) & " - " & GBasic.GBGlobal.GB.VBtoCR(GBasic.GBGlobal.GB.ActiveSeasonLabel) & "'"
        ' Each header formula has the form name='text', with the translated caption passed through
        ' VBtoCR before it is wrapped in single quotes.
        MyReport.Formulas(1) = "FRHCode='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EFRHCode)) & "'"
        MyReport.Formulas(2) = "FRHLabel='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EFRHLabel)) & "'"
        MyReport.Formulas(3) = "FRHNum='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EFRHNum)) & "'"
        MyReport.Formulas(4) = "FRHLanguage='" & GBasic.GBGlobal.GB.VBtoCR(GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EFRHLanguage)) & "'"
        'Country
        MyReport.Formulas(5) = "Langague = SELECT {Account.Country}" & sqlCountry

        'Company
        MyReport.Formulas(6) = "FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")" & "'"

        'without other config
        MyReport.ParameterFields(0) = "PIsOtherConfigSuppliers;" & GGlobal.UI.Company.IsOtherConfigSuppliers.ToString & ";TRUE"

        'Add the Limitation
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        MyReport.SelectionFormula = MakeQueryLimitForReport()

        'Add order
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        i = 0
        ' Sort fields are filled from index 0 in the order MakeQueryOrderByForReport returns them:
        ' the chosen column first, then code ascending unless the chosen column is already code.
        For Each Queryfield As String In MakeQueryOrderByForReport()
            MyReport.SortFields(i) = Queryfield
            i += 1
        Next

        'database connect
        MyReport.Connect = "DSN=" & GData.GDGlobal.GD.DSN & ";UID=" & GBasic.GBGlobal.GB.UserName & ";PWD=" & GBasic.GBGlobal.GB.Password & ";"

        'File name  in config file
        If GGlobal.Config.ReadString("IbanList", "Report", "", ReportFileName, False) = True Then
            ' ReportFileName on the report is set only when the config read returns True; the name
            ' read is appended to G7Path with a backslash.
            MyReport.ReportFileName = GBasic.GBGlobal.GB.G7Path & "\" & ReportFileName
        End If

        'Params
        MyReport.WindowState = Windows.Forms.FormWindowState.Maximized
        MyReport.Destination = GUI.GReportViewer.DestinationEnum.crptToWindow
        MyReport.Action = 1

        Me.Cursor = Windows.Forms.Cursors.Default

    End Sub

    Private Sub frmAccountList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' A Static local is kept per form instance, so only the first activation fills the list.
		' Later activations, such as coming back from another window, do not run the query again.
		Static Activating As Boolean = True
		If Activating Then
			'List the Account
			Activating = False
			'Show the cursor
			Me.Cursor = Windows.Forms.Cursors.WaitCursor
			'Display List
			RefreshList()
			'Update context
			UpdateContext()
			If cmdOpen.Visible And cmdOpen.Enabled Then cmdOpen.Focus()
			Me.Cursor = Windows.Forms.Cursors.Default
		End If
	End Sub

    Private Sub frmAccountList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Order matters below: MyList.List and Req are set before Init, columns are bound after
        ' Init, and formLoaded is raised only after captions and the combo are loaded.
        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        'order
        colOrder = CCODE
        descOrder = False

        MyForm.Frm = Me
        MyForm.CenterScreen()

        ' Read once; later permission changes are not seen until the form is reopened.
        m_AllowUpd = GGlobal.UI.Cashier.Allow("SGDIbanUpd")

        MyList.List = TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = True
        MyList.Req = MakeReq()
        MyList.Init(GData.GDGlobal.GD.DSN, 4, 0.3)

        TL.Columns(CCODE).DataField = "Code"
        TL.Splits(0).DisplayColumns(CCODE).Width = 70

        TL.Columns(CCOMPANY).DataField = "CompanyCode"
        TL.Splits(0).DisplayColumns(CCOMPANY).Width = 100

        TL.Columns(CLABEL).DataField = "Label"
        TL.Splits(0).DisplayColumns(CLABEL).Width = 250

        TL.Columns(CNUM).DataField = "Num"
        TL.Splits(0).DisplayColumns(CNUM).Width = 300

        'hide other conf suppliers if current company not concerned
        If GGlobal.UI.Company.IsOtherConfigSuppliers() = False Then
            ' Only the display column is hidden; CompanyCode is still fetched, and IsOpen,
            ' OwnAccount and the delete loop still read it.
            TL.Splits(0).DisplayColumns(CCOMPANY).Visible = False
        End If

        'Message/Combo
        LoadMessage()
        LoadCombo()

        ' From here on, UpdateContext runs. Grid events raised earlier in Load left the buttons
        ' untouched until the call below.
        formLoaded = True

        UpdateContext()
        'Set the minimum dimension

        MinimumSize = Size

        Me.Cursor = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Literal column indexes 0 to 3 equal CCODE to CNUM. StatusMessage is loaded here because
    ''' RefreshList and UpdateContext both append it to the row count.
    ''' </summary>
    Private Sub LoadMessage()

        TDBGrid1.Columns(0).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        TDBGrid1.Columns(1).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        TDBGrid1.Columns(2).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.ELblCLabel)
        TDBGrid1.Columns(3).Caption = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.ElblCNum)

        Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EFormTitle)
        FrameSelection.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EFrameTitle)
        Label.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.ELabelSelection)
        CmdList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)

        StatusMessage = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDAccount, ELabel.EStatus)

    End Sub

    Private Sub LoadCombo()

        Dim Sql As String

        'Alias Combo
        Sql = "SELECT Code, CompanyCode, Label "
        Sql = Sql & "FROM Account "
        ' Uses the same company restriction as MakeReq, so the combo offers only codes the list
        ' can show; items are built from Code, CompanyCode and Label.
        Sql = Sql & "WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sql = Sql & " ORDER BY Code"
        GCombo.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), Sql, "Code", "CompanyCode", "Label"))

    End Sub

    Private Sub RefreshList()

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: Refresh Account List
        'Syntax:  Call RefreshList
        'Parameters:  none
        'Returns: none
        ''''''''''''''''''''''''''''''''''''''''''''''''''

        MyList.Refresh()
        ' A RowCount of -1 after Refresh means the count is unknown, so it is taken from CountReq,
        ' which applies the same WHERE clause.
        If MyList.RowCount = -1 Then
            MyList.RowCount = CountReq()
		End If

		'Display number of row and state of the list
		GGlobal.mdiMainForm.MyStatusBar.State(GGlobal.EStatusBar.EStatusBarMid, MyList.RowCount & " " & StatusMessage)

        If MyList.RowCount > 0 Then
            ' With no saved row, the grid goes to its first row. Otherwise it moves to offset 0
            ' from the saved bookmark. If that raises, for example when the saved row no longer
            ' exists after a delete, the handler at MoveFirst calls MovePrevious instead. Exit Sub
            ' keeps the success path from falling into that label.
            If GGlobal.GetCurRows(EGGlobalGrid.EGAlias) = "" Then
                TL.MoveFirst()
			Else
                On Error GoTo MoveFirst
                TL.MoveRelative(0, CInt(GGlobal.GetCurRows(EGGlobalGrid.EGAlias)))
                Exit Sub
MoveFirst: 
                TL.MovePrevious()
            End If
		End If

    End Sub

    ''' <summary>
    ''' Delete needs update permission, visible rows, a current row not open in an mdiAccount
    ''' window, and OwnAccount for the whole selection. Open needs rows and fewer than two selected
    ''' bookmarks. Print needs rows. New needs only permission. The status bar text is written again
    ''' from RowCount.
    ''' </summary>
    Private Sub UpdateContext()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: Refresh the context
        'Syntax:  Call UpdateContext
        'Parameters:  see above
        'Returns: none
        'Collaboration:
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' Vérification que le formulaire est chargé
        If formLoaded = False Then
            ' The grid, permissions and StatusMessage are not ready until Load has finished.
            Exit Sub
        End If

        'Account Stuff
        cmdDel.Enabled = m_AllowUpd And (TL.VisibleRows > 0) And (IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing) And OwnAccount()

        'New state
        cmdNew.Enabled = m_AllowUpd

        'Print state
        cmdPrint.Enabled = (TL.VisibleRows > 0)

        'Open state
        cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2)

        'refresh the status
        GGlobal.mdiMainForm.MyStatusBar.State(GGlobal.EStatusBar.EStatusBarMid, CStr(MyList.RowCount) & " " & StatusMessage)

    End Sub

    ''' <summary>
    ''' Admins always get True. For other cashiers, every selected bookmark must be found by
    ''' FindAccount and its CompanyCode must equal the current company code; the first miss stops
    ''' the loop. An empty selection returns True.
    ''' </summary>
    Private Function OwnAccount() As Boolean
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: check if the selected accounts belong to the current company
        'Syntax:  Call OwnAccount
        'Parameters:  none
        'Returns: True if they can be edited
        '''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim i As Object
        Dim Ok As Boolean
        If GGlobal.UI.Cashier.IsAdmin Then
            OwnAccount = True
        Else
            'check if the account Can be edited
            Ok = True
            Dim Account As New GData.GAccount
            Dim sCode As New GBasic.GBString
            Dim sCompanyCode As New GBasic.GBString
            For Each i In MyList.SelBookmarks

                sCode.Value = TL.Columns(0).CellText(i)
                sCompanyCode.Value = TL.Columns(1).CellText(i)

                'find the Account
                Ok = GData.GDGlobal.GD.FindAccount(sCompanyCode, sCode, Account)
                If Not Ok Then Exit For
                If Ok = True And GGlobal.UI.Company.Code.Value <> Account.CompanyCode.Value Then
                    Ok = False
                    Exit For
                End If
            Next i
            'check if the account is one Of the account
            OwnAccount = Ok
        End If
    End Function

    ''' <summary>
    ''' Example: colOrder = CLABEL, descOrder = True and combo text AB give "SELECT Code,
    ''' CompanyCode, Label, Num FROM Account WHERE CompanyCode &lt;company condition&gt; AND
    ''' &lt;limitation on Account.Code&gt; ORDER BY Account.Label DESC ,Account.Code ASC".
    ''' </summary>
    Private Function MakeReq() As String

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: Create the Sql request
        'Syntax:  Call MakeReq
        'Parameters:  none
        'Returns: the Sql request
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'ORDER BY clause
        'WHERE clause

        MakeReq = "SELECT Code, CompanyCode, Label, Num" & " FROM Account" & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True) & MakeQueryLimit() & " ORDER BY " & MakeQueryOrderBy()

    End Function

    Private Function MakeQueryOrderBy() As String

        Dim LimitOrder As String = String.Empty

        ' CCOMPANY and any index not listed fall to CompanyCode. "Account." is prefixed only to
        ' the first column, because the code tie-break already carries it. Code ascending is
        ' always appended as a tie-break.
        Select Case colOrder

            Case CCODE
                LimitOrder = LimitOrder & "Code"
            Case CLABEL
                LimitOrder = LimitOrder & "Label"
            Case CNUM
                LimitOrder = LimitOrder & "Num"
            Case Else
                LimitOrder = LimitOrder & "CompanyCode"

        End Select

        LimitOrder = LimitOrder & IIf(descOrder = True, " DESC", " ASC")
        LimitOrder = LimitOrder & " ,Account.Code ASC"
        MakeQueryOrderBy = "Account." & LimitOrder

    End Function

    ''' <summary>
    ''' Same column mapping as MakeQueryOrderBy, written in report syntax with "+" or "-" for the
    ''' direction. Example: colOrder = CNUM, descOrder = False gives "{Account.Num}+" then
    ''' "{Account.Code}+". Sorting by code gives only one field.
    ''' </summary>
    Private Function MakeQueryOrderByForReport() As GBasic.GGenericCollection(Of String)

        Dim lQueryOrderByCollection As New GBasic.GGenericCollection(Of String)
        Dim lLimitOrder As String = String.Empty

        Select Case colOrder

            Case CCODE
                lLimitOrder = "{Account.Code}"
            Case CLABEL
                lLimitOrder = "{Account.Label}"
            Case CNUM
                lLimitOrder = "{Account.Num}"
            Case Else
                lLimitOrder = "{Account.CompanyCode}"

        End Select

        lLimitOrder = lLimitOrder & IIf(descOrder = True, "-", "+")
        lQueryOrderByCollection.Add(lLimitOrder, Nothing, Nothing, Nothing)

        If colOrder <> 0 Then
            lQueryOrderByCollection.Add("{Account.Code}+", Nothing, Nothing, Nothing)
        End If

        Return lQueryOrderByCollection

    End Function

    ''' <summary>
    ''' Report selection formula with the same company restriction as the SQL, plus the code
    ''' limitation built with the report variants of the helpers when the combo holds non-blank
    ''' text.
    ''' </summary>
    Private Function MakeQueryLimitForReport() As String
        Dim lQueryLimit As String = String.Empty
        Dim sAliasWithoutPercent As New GBasic.GBString
        lQueryLimit = "{Account.CompanyCode}" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        'alias
        If VB.Trim(GCombo.Text) <> "" Then
            sAliasWithoutPercent.Value = GCombo.Text
            lQueryLimit = lQueryLimit & " AND " & GBasic.GBGlobal.GB.CreateCRLimitation(True, "{Account.Code}", sAliasWithoutPercent.TranslateLikeCRCriteria(True), False)
        End If

        Return lQueryLimit
    End Function


    ''' <summary>
    ''' Blank or empty combo text returns an empty string, so MakeReq and CountReq get no extra
    ''' clause. Otherwise it returns " AND " plus a limitation on Account.Code built from the
    ''' translated pattern. Both queries share it, so the count matches the list.
    ''' </summary>
    Private Function MakeQueryLimit() As String

        Dim LimitQuery As String = String.Empty
        Dim sAliasWithoutPercent As New GBasic.GBString
        
        'alias
        If VB.Trim(GCombo.Text) <> "" Then
            sAliasWithoutPercent.Value = GCombo.Text
            LimitQuery = LimitQuery & " AND " & GBasic.GBGlobal.GB.CreateSQLLimitation(True, "Account.Code", sAliasWithoutPercent.TranslateLikeCriteria(True), False)
        End If

        MakeQueryLimit = LimitQuery

    End Function

    ''' <summary>
    ''' Counts with the same WHERE as MakeReq, without ORDER BY. A failed query returns 0, and the
    ''' result set is closed whenever one was returned.
    ''' </summary>
    Private Function CountReq() As Integer

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        'Purpose: Count the accounts of the request
        'Syntax:  Call CountReq
        'Parameters:  none
        'Returns: number of accounts
        '''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim Sql As String
        Dim RS As GBasic.GMDBResultSet = Nothing

        Sql = "SELECT count(*) as Nbr"
        Sql = Sql & " FROM Account "
        Sql = Sql & " WHERE CompanyCode" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sql = Sql & MakeQueryLimit()

        If GData.GDGlobal.GD.ExecuteQueryWithResult(Sql, RS, 0) Then
            CountReq = RS.rdoColumns("Nbr").Value
        Else
            CountReq = 0
        End If

        If Not RS Is Nothing Then
            RS.Close()
        End If

    End Function

    ''' <summary>
    ''' Clears the middle status bar text that RefreshList and UpdateContext set.
    ''' </summary>
    Private Sub frmAccountList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

		'''''''''''''''''''''''''''''''''''''''''''''''''''
		'Purpose: close the Account List Form
		'Syntax:  Call frmAccountList_Closed
		'Parameters:  see below
		'Returns: none
		''''''''''''''''''''''''''''''''''''''''''''''''''

		'clear status bar
		GGlobal.mdiMainForm.MyStatusBar.State(GGlobal.EStatusBar.EStatusBarMid,"")

	End Sub

    ''' <summary>
    ''' Scans the main form's MDIs for windows whose type name is "mdiAccount" and compares trimmed
    ''' code and company code. It returns the first match, or Nothing when none matches; callers
    ''' test the result with Is Nothing.
    ''' </summary>
    Private Function IsOpen(ByVal companyCode As String, ByVal code As String)
        Dim MDI As System.Windows.Forms.Form
        For Each MDI In GGlobal.mdiMainForm.MDIs
            If TypeName(MDI) = "mdiAccount" Then
                If VB.Trim(CType(MDI, mdiAccount).AccountCode.Value) = VB.Trim(code) And VB.Trim(CType(MDI, mdiAccount).AccountCompanyCode.Value) = VB.Trim(companyCode) Then
                    IsOpen = MDI
                    Exit Function
                End If
            End If
        Next MDI
        IsOpen = Nothing
    End Function

    ''' <summary>
    ''' Enter and Leave on the combo both make List the default button. Only entering the grid
    ''' switches the default to Open, so Enter lists while the combo is in use and opens while the
    ''' grid is.
    ''' </summary>
    Private Sub GCombo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCombo.Enter
        AcceptButton = CmdList
    End Sub

    Private Sub GCombo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCombo.Leave
        AcceptButton = CmdList
    End Sub

    ''' <summary>
    ''' Goes through cmdOpen only when it is enabled, so a double click with two or more rows
    ''' selected does nothing.
    ''' </summary>
    Private Sub TDBGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick

        If cmdOpen.Enabled Then
            cmdOpen.PerformClick()
        End If

    End Sub

    Private Sub TDBGrid1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TDBGrid1.Enter
        AcceptButton = cmdOpen
    End Sub

    ''' <summary>
    ''' Clicking the current sort column toggles its direction; any other column starts ascending.
    ''' Example: from code ascending, clicking Code gives code descending, then clicking Label gives
    ''' label ascending. The saved row is not cleared here.
    ''' </summary>
    Private Sub TDBGrid1_HeadClick(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick

        'Select the order
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
        If e.ColIndex = colOrder Then
            descOrder = Not (descOrder)
            'Set Ascending for any other column
        Else : descOrder = False
        End If

        colOrder = e.ColIndex
        MyList.Req = MakeReq()
        RefreshList()
        Me.Cursor = Windows.Forms.Cursors.Default

    End Sub

    Private Sub TDBGrid1_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        ' Moving the cursor also selects the new row. The bookmark is added only while the
        ' selection is smaller than RowCount, and UpdateContext then recomputes the buttons.
        If MyList.SelBookmarks.Count < MyList.RowCount Then
            MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)
        End If

        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub

    Private Sub frmAccountList_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Saving on both Closing and Deactivate lets RefreshList return to this row the next time
        ' the list is shown.
        GGlobal.SaveCurRows(EGGlobalGrid.EGAlias, MyList.RowCount, TL.Bookmark)
    End Sub

    Private Sub frmAccountList_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        GGlobal.SaveCurRows(EGGlobalGrid.EGAlias, MyList.RowCount, TL.Bookmark)
    End Sub

    Private Sub TDBGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown

        Dim KeyCode As Short = e.KeyCode
        ' Dividing KeyData by &H10000 keeps the modifier bits: 1 is Shift, 2 is Control, 4 is Alt.
        ' Example: Ctrl+A has KeyData &H20041, which gives 2.
        Dim Shift As Short = e.KeyData \ &H10000

        ' Delete with no modifier acts only when cmdDel is enabled. Ctrl+A with rows visible goes
        ' to the first row, selects every row and refreshes the buttons.
        If cmdDel.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
            cmdDel.PerformClick()
        ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If

    End Sub
End Class
