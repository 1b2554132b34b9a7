''' <summary>
''' Lists the cashiers of the current company in a grid, filtered by a code combo, and lets the user
''' open, create, copy from, delete and print them. MakeReq builds the grid's SQL from the combo
''' filter and the shared sort column and direction. CommandList, header clicks and RefreshList hand
''' that SQL to MyList, and CountReq supplies the row count when the grid reports -1. UpdateContext
''' recomputes which buttons are enabled after each list or selection change, but only once Load has
''' set formLoaded. The grid is first filled on the first activation, and the current row is saved
''' under key "89" so RefreshList can return to it.
''' </summary>
Friend Class frmUserList
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Form helper; Load binds it to this form only to center it on screen.
    ''' </summary>
    Dim MyForm As New GUI.GForm
    ''' <summary>
    ''' Grid wrapper that owns the SQL (Req), the row count and the multi-row selection
    ''' (SelBookmarks) used by every command.
    ''' </summary>
    Dim MyList As New GUI.GTDBGrid
    ''' <summary>
    ''' Short alias for the grid inside MyList, set in Load; any code that touches TL before Load
    ''' runs would fail.
    ''' </summary>
    Dim TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	Dim formLoaded As Boolean = False 'has form been loaded?
    Dim StatusMessage As String
    ''' <summary>
    ''' Column indexes in the grid, matching the DataField bindings in Load and the sort cases in
    ''' MakeReq.
    ''' </summary>
    Const CCODE As Short = 0
    Const CLABEL As Short = 1
    Const CSURNAME As Short = 2
    Const CPROFILE As Short = 3
    ''' <summary>
    ''' True when the logged-in cashier holds the "SGDUserUpd" right; it gates New, Create-from and
    ''' Delete.
    ''' </summary>
    Dim AllowUpd As Boolean
    ''' <summary>
    ''' Shared, so the sort column and direction survive closing and reopening the list for the rest
    ''' of the session.
    ''' </summary>
    Shared colOrder As Short = 0
    Shared descOrder As Boolean = False
    ''' <summary>
    ''' Shared trimmed code of the last applied filter; LoadCombo puts it back into the combo so a
    ''' reopened list keeps its filter.
    ''' </summary>
    Shared vCode As String = ""
    ''' <summary>
    ''' Report sort field built by MakeReq alongside ORDER BY, so the printed report follows the
    ''' grid's order.
    ''' </summary>
    Dim ReportSort As String

    ''' <summary>
    ''' Message numbers in message group 89, the group this form uses for its own captions and
    ''' errors.
    ''' </summary>
    Private Enum ELabel
        EColLabel = 1
        ETitle = 2
        EStatus = 3
        EColPROFILE = 4
        EError_DeleteCurrentUser = 5
        EColSURNAME = 10
        ELFrame = 11
        ELUser = 12
    End Enum

    ''' <summary>
    ''' Message numbers in message group 147, used only by cmdPrint for report captions.
    ''' </summary>
    Private Enum EUserList
        ERTitle = 0
        EREdit = 1
        EPGRCode = 3
        EPGRName = 4
        EPGRFonction = 5
        EPGRValid = 6
        EPGRCalendar = 7
        EPFDPhone = 9
        EPFDMobil = 10
        EPFDEMail = 11
        EPFDFax = 12
        EPFDComment = 13
        EPFDProfile = 14
    End Enum


    Private Sub UpdateContext()

        'Updates the buttons state
        If formLoaded = True Then
            ' Delete also requires that the current row's user is not open in a user window, so an
            ' open window never shows a deleted cashier.
            cmdDelete.Enabled = (AllowUpd = True) And (TL.VisibleRows > 0) And (IsOpen(TL.Columns(CCODE).Text) Is Nothing)
            cmdNew.Enabled = (AllowUpd = True)
            cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count >= 1)
            ' Create-from copies a single row, so it is disabled once two or more rows are
            ' selected.
            cmdNewCopy.Enabled = (AllowUpd = True) And (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2)
            cmdPrint.Enabled = (TL.VisibleRows > 0)
        End If

    End Sub

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        ' Clearing both the combo and the shared vCode matters: MakeReq reads the combo, and
        ' LoadCombo would otherwise restore the old code.
        GCombo.BoundText = ""
        vCode = ""
        CommandList.PerformClick()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click

        Dim Answer As Object
        Dim Pcomment As New GBasic.GBString
        Dim MyCashier As GData.GCashier = Nothing
        Dim NoError As Boolean = True
        Dim UserConfigPath As String

        If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBDelete) = MsgBoxResult.Yes Then

            Me.Cursor = Cursors.WaitCursor

            For Each Answer In MyList.SelBookmarks

                ' Column 0 is the code column; CellText reads it for the selected row's bookmark
                ' rather than the current row.
                Pcomment.Value = TL.Columns(0).CellText(CInt(Answer))
                ' Users open in a user window are skipped silently and left undeleted.
                If IsOpen(Pcomment.Value) Is Nothing Then
                    MyCashier = New GData.GCashier

                    ' Retrieve Cashier Information
                    If NoError Then NoError = GDataGDGlobal_definst.GD.FindCashier(GGlobal.UI.Company.Code, Pcomment, MyCashier)

                    ' Refuses to delete the logged-in user, recognised by matching code, company
                    ' and password; the error text includes that user's code and name.
                    If MyCashier.Code.Value = GGlobal.UI.Cashier.Code.Value AndAlso MyCashier.CompanyCode.Value = GGlobal.UI.Cashier.CompanyCode.Value AndAlso GGlobal.UI.Cashier.Password.Value = MyCashier.Password.Value Then
                        Call GDataGDGlobal_definst.GD.Error.InitWithString(GGlobal.MMessage.FindMessage(89, ELabel.EError_DeleteCurrentUser), GBasic.GDeclaration.EErrorLevel.ELError, "", "", GGlobal.UI.Cashier.Code.Value & " " & GGlobal.UI.Cashier.Name.Value, "", 0, "")
                        NoError = False
                    End If
                    If NoError Then NoError = MyCashier.Delete(True)

                    If NoError Then
                        ' Each user has a local INI file at
                        ' GLocalPath\LocalIni\<season>\GUISale\<company>\User\<code>.INI; it is
                        ' removed only after the database delete succeeds.
                        UserConfigPath = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.Company.Code.Value & "\User\"
                        If GBasicGBGlobal_definst.GB.ExistFile(UserConfigPath & Trim(MyCashier.Code.Value) & ".INI", True) <> "" Then
                            Kill(UserConfigPath & Trim(MyCashier.Code.Value) & ".INI")
                        End If
                    End If
                    ' The first failure ends the loop, so rows after it are not processed but
                    ' deletions already done remain.
                    If NoError = False Then GoTo ErrorProcedure
                End If
            Next
ErrorProcedure:
            If NoError = False Then
                Call GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            End If

            ' Saves the current bookmark under key "89" so RefreshList can reposition after the
            ' deleted rows are gone.
            Call GGlobal.ChangeCurRows(CStr(89), CStr(TL.Bookmark))
            RefreshList()
            UpdateContext()
            Me.Cursor = Cursors.Default
        End If
        ' Runs even if the deletion was refused, reloading the combo so deleted codes drop out; if
        ' the filtered code no longer exists, LoadCombo clears the filter and relists.
        LoadCombo()

    End Sub

    Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
        ' This form does not show the new-user form itself; it places it in GGlobal.FormToShow
        ' with ShowAction EShowNew and closes.
        GGlobal.FormToShow = New frmNewUser() With {.Copy = False}
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        Me.Close()
    End Sub

    Private Sub cmdNewCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewCopy.Click

        Dim NewUser As New frmNewUser()
        NewUser.Copy = True
        ' Copy mode prefills profile and source code from the current row; UpdateContext allows
        ' this only with at most one row selected.
        NewUser.ProfileCode.Value = TL.Columns(CPROFILE).Text
        NewUser.UserCode.Value = TL.Columns(0).Text
        GGlobal.FormToShow = NewUser
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
        Me.Close()

    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

        Dim Answer As Object
        Dim OpenedMDIChild As System.Windows.Forms.Form
        Dim MyCashier As GData.GCashier
        Dim UserForm As mdiUser
        Dim CashierCode As GBasic.GBString
        Me.Cursor = Cursors.WaitCursor

        'Check if element is already opened
        OpenedMDIChild = CType(IsOpen(TL.Columns(0).Text), Form)
        If Not OpenedMDIChild Is Nothing Then
            Me.Cursor = Cursors.Default
            OpenedMDIChild.WindowState = FormWindowState.Normal
            OpenedMDIChild.Focus()
            Me.Close()
        Else
            ' With no selection nothing opens and the list stays open.
            If MyList.SelBookmarks.Count > 0 Then
                UserForm = New mdiUser
                MyCashier = Nothing
                CashierCode = New GBasic.GBString
                ' All selected cashiers go into one user window, keyed by code; a code that
                ' FindCashier cannot find is skipped.
                For Each Answer In MyList.SelBookmarks
                    MyCashier = New GData.GCashier
                    CashierCode.Value = TL.Columns(0).CellText(CInt(Answer))

                    'Retrieve Cashier Information
                    If GDataGDGlobal_definst.GD.FindCashier(GGlobal.UI.Company.Code, CashierCode, MyCashier) = True Then
                        Call UserForm.Cashiers.Add(MyCashier, CashierCode.Value, Nothing, Nothing)
                    End If
                Next Answer
                'Affiche la Form
                UserForm.Show()

                'Referme la Form que l'on vient d'ouvrir
                Me.Close()
            End If
        End If
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click

        Dim Report As GUI.GReportDoc = New GUI.GReportDoc
        Dim Title As String
        Dim ObjectName As String = Nothing

        Me.Cursor = Cursors.WaitCursor

        'Reset report properties
        Report.Reset()

        'Set report title
        Title = GGlobal.MMessage.FindMessage(147, EUserList.ERTitle)
        ' A suffix is added to the title when a combo entry is selected, marking the report as
        ' filtered.
        If GCombo.SelectedIndex <> -1 Then Title = Title & " " & GBasicGBGlobal_definst.GB.VBtoCR(GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUFiltered)))
        Report.WindowTitle = Title
        Report.ReportTitle = Title

        'Set report formulas
        Report.Formulas(0) = "FRHNow='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EREdit)) + " " + CStr(Now) + " - " + GBasicGBGlobal_definst.GB.VBtoCR(GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"

        Report.Formulas(1) = "FHRCode='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPGRCode)) & "'"
        Report.Formulas(2) = "FHRName='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPGRName)) & "'"
        Report.Formulas(3) = "FPFCopyRight='" + GBasicGBGlobal_definst.GB.VBtoCR(GGPLApplication_definst.GetCopyright()) & "'"
        Report.Formulas(4) = "FHRFonction='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPGRFonction)) & "'"
        Report.Formulas(5) = "FHRValid='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPGRValid)) & "'"
        Report.Formulas(6) = "FHRCalendar='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPGRCalendar)) & "'"

        Report.Formulas(7) = "FDPhone='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPFDPhone)) & "'"
        Report.Formulas(8) = "FDMobil='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPFDMobil)) & "'"
        Report.Formulas(9) = "FDMail='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPFDEMail)) & "'"
        Report.Formulas(10) = "FDFax='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPFDFax)) & "'"
        Report.Formulas(11) = "FDComment='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPFDComment)) & "'"
        Report.Formulas(12) = "FDProfile='" + GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(147, EUserList.EPFDProfile)) & "'"
        With GUIGUIGlobal_definst.GU.Translator
            Report.Formulas(13) = "No='" + GBasicGBGlobal_definst.GB.VBtoCR(.GetCleanMessage(.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNo))) & "'"
            Report.Formulas(14) = "Yes='" + GBasicGBGlobal_definst.GB.VBtoCR(.GetCleanMessage(.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUYes))) & "'"
        End With

        'Set default parameters fields
        Report.ParameterFields(0) = "PCompanyCode;" & GGlobal.UI.Company.Code.Value & ";TRUE"
        ' With no filter the selection parameter is "*".
        If Trim(GCombo.Text) <> "" Then
            Report.ParameterFields(1) = "PSelection;" & GCombo.Text & ";TRUE"
        Else
            Report.ParameterFields(1) = "PSelection;" & "*" & ";TRUE"
        End If

        ' ReportSort was built by the last MakeReq, e.g. "+{Cashier.Code}", so the report uses the
        ' grid's current sort.
        Report.SortFields(0) = ReportSort

        ' The report file name comes from the "UserList"/"Report" config entry and is resolved
        ' under G7Path.
        Call GGlobal.Config.ReadString("UserList", "Report", "", ObjectName, False)
        Report.ReportFileName = GBasicGBGlobal_definst.GB.G7Path & "\" & ObjectName

        Report.WindowState = 2 'Maximized form
        Report.Destination = 0  'Output to screen
        ' The main report connects to the GD DSN. SubreportToChange then selects the "Profile"
        ' subreport, so the next Connect uses the GSA DSN for it only. Clearing it afterwards
        ' returns to the main report before printing.
        Report.Connect = "DSN=" & GDataGDGlobal_definst.GD.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        Report.SubreportToChange = "Profile"
        Report.Connect = "DSN=" & GSafeGSGlobal_definst.GSA.DSN & ";UID=" & GBasicGBGlobal_definst.GB.UserName & ";PWD=" & GBasicGBGlobal_definst.GB.Password & ";"
        Report.SubreportToChange = ""
        Report.Action = 1 'Print the report

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CommandList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandList.Click
        ' Rebuilds the SQL so a new combo filter or sort applies; the list button is the one Enter
        ' triggers while the combo has focus.
        MyList.Req = MakeReq()
        MyList.Refresh()
        If MyList.RowCount = -1 Then MyList.RowCount = CountReq()
        GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)
        UpdateContext()
        ' Moves Enter back to Open now that the grid has focus.
        Me.AcceptButton = cmdOpen
        TDBGrid1.Focus()

    End Sub

    Private Sub frmUserList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' A Static local in an instance method is kept per form instance, so the list is filled
        ' once, on the first activation after Load.
        Static firstTime As Boolean = True

        'If we are loading the form
        If formLoaded = True Then
            If firstTime = True Then
                firstTime = False
                Me.Cursor = Cursors.WaitCursor

                RefreshList()

                UpdateContext()

                ' Focuses New when the list is empty, otherwise Open, so Enter does the useful
                ' action.
                If TL.VisibleRows = 0 Then cmdNew.Focus() Else cmdOpen.Focus()
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub RefreshList()
        MyList.Refresh()
        ' A RowCount of -1 means the grid has no count, so CountReq runs a separate COUNT(*)
        ' query.
        If MyList.RowCount = -1 Then MyList.RowCount = CountReq()
        GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)

        'Set current cell record
        If MyList.RowCount > 0 Then
            ' An empty saved row for key "89" means no position was kept, so the first row is
            ' selected.
            If GGlobal.GetCurRows(CStr(89)) = "" Then
                TL.MoveFirst()
            Else
                On Error GoTo PreviousRecord
                ' Returns to the saved bookmark with offset 0. If that fails, for example when the
                ' saved row no longer exists after a delete or a filter, the error handler moves
                ' to the previous row instead.
                TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(89))))
                Exit Sub
PreviousRecord:
                TL.MovePrevious() 'Go to the last element
            End If
        End If
    End Sub

    Private Sub frmUserList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
        ' Saves row count and bookmark when another window takes focus, so the position is kept
        ' while the user works elsewhere.
        Call GGlobal.SaveCurRows(CStr(89), CShort(MyList.RowCount), CStr(TL.Bookmark))
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
    End Sub

    Private Sub frmUserList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        MyForm.CenterScreen()

        'Get authorization
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDUserUpd") 'Update allowed ?

        Me.Cursor = Cursors.WaitCursor
        ' LoadCombo must run before MakeReq, because it restores vCode into the combo and MakeReq
        ' builds its filter from the combo.
        LoadCombo()

        MyList.List = TDBGrid1
        TL = MyList.List
        MyList.MultipleSelect = True
        MyList.Req = MakeReq()
        ' Init runs before the DataField bindings below, which map each column constant to a
        ' Cashier field returned by MakeReq's SELECT.
        MyList.Init(GDataGDGlobal_definst.GD.DSN, 3, 0.3)

        'Initialize grid
        TL.Columns(CCODE).DataField = "Code"
        TL.Columns(CLABEL).DataField = "Name"
        TL.Columns(CSURNAME).DataField = "Surname"
        TL.Columns(CPROFILE).DataField = "Profile_Code"

        ' LoadMessage sets captions on TL's columns, so it must come after TL is assigned.
        LoadMessage()

        ' Set last so UpdateContext and the first Activated pass only see a fully initialized
        ' grid.
        formLoaded = True

        'Update the context
        UpdateContext()
        Me.Cursor = Cursors.Default
    End Sub

    '======================================================================================================
    'SET FORM LABELS
    '======================================================================================================
    Private Sub LoadMessage()

        'Load Form title
        Me.Text = GGlobal.MMessage.FindMessage(89, ELabel.ETitle)

        ' Status text shown after the row count in the status bar, e.g. "12 " followed by this
        ' message.
        StatusMessage = GGlobal.MMessage.FindMessage(89, ELabel.EStatus)

        'Load Form Label Frame
        Frame.Text = GGlobal.MMessage.FindMessage(89, ELabel.ELFrame)

        'Load Label User
        LabelUser.Text = GGlobal.MMessage.FindMessage(89, ELabel.ELUser)

        'Load grid title
        TL.Columns(CCODE).Caption = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(89, ELabel.EColLabel)
        TL.Columns(CSURNAME).Caption = GGlobal.MMessage.FindMessage(89, ELabel.EColSURNAME)
        TL.Columns(CPROFILE).Caption = GGlobal.MMessage.FindMessage(89, ELabel.EColPROFILE)

        'Load command button
        CommandList.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUList)
        cmdClear.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClear)
        cmdOpen.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
        cmdNewCopy.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCreateFrom)

    End Sub

    '======================================================================================================
    'BUILD SQL REQUEST FOR FILLING DBGRID
    '======================================================================================================
    Private Function MakeReq() As String

        Dim Pcomment As New GBasic.GBString
        Dim Req As String

        Req = "SELECT Code, Name, Surname, Profile_Code"
        Req &= " FROM Cashier"
        ' VBtoSQLEgal supplies the comparison and the quoted company code.
        Req &= " WHERE CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal

        ' The filter applies only when the combo has a bound code, and it is turned into a
        ' LIKE-style limitation on Code; vCode keeps that code for the next opening.
        If Trim(GCombo.BoundText) <> "" Then
            Pcomment.Value = GCombo.Text
            Req &= " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Code", Pcomment.TranslateLikeCriteria(True), False)
            vCode = Trim(GCombo.BoundText)
        End If

        'Create Order by
        Req = Req & " ORDER BY "
        ReportSort = " "
        ' Case Else covers CCODE and any other column index, so an unknown column sorts by Code.
        ' Example: colOrder 2 with descOrder True gives "ORDER BY Surname DESC" and ReportSort
        ' "-{Cashier.Surname}".
        Select Case colOrder
            Case CLABEL
                Req = Req & "Name"
                ReportSort = "{Cashier.Name}"
            Case CSURNAME
                Req = Req & "Surname"
                ReportSort = "{Cashier.Surname}"
            Case CPROFILE
                Req = Req & "Profile_Code"
                ReportSort = "{Cashier.Profile_Code}"
            Case Else
                Req = Req & "Code"
                ReportSort = "{Cashier.Code}"
        End Select
        Req = Req & IIf(descOrder = False, " ASC", " DESC")
        If descOrder = True Then
            ' The "+" or "-" prefix carries the sort direction into the report's sort field.
            ReportSort = "-" & ReportSort
        Else
            ReportSort = "+" & ReportSort
        End If
        Return Req

    End Function

    '======================================================================================================
    'COUNT NUMBER OF LIST ELEMENTS
    '======================================================================================================
    Private Function CountReq() As Integer

        Dim Req As String
        Dim MyRS As GBasic.GMDBResultSet = Nothing
        Dim NoError As Boolean
        Dim Pcomment As New GBasic.GBString

        ' Counts the cashiers of the company that match the code filter from MakeReq. It is
        ' used only when the grid reports -1 rows.
        Req = "SELECT count(*) as Nbr"
        Req &= " FROM Cashier"
        ' The WHERE clause must stay identical to MakeReq's, or the status count would disagree
        ' with the grid.
        Req &= " WHERE CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal
        If Trim(GCombo.BoundText) <> "" Then
            Pcomment.Value = GCombo.Text
            Req &= " AND " & GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Code", Pcomment.TranslateLikeCriteria(True), False)
        End If
        NoError = GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Req, MyRS, 0) 'Return the recordset

        If NoError = True Then
            CountReq = CInt(MyRS.rdoColumns("Nbr").Value)
            MyRS.Close()
        Else
            ' A failed query is shown as zero rows.
            CountReq = 0
        End If

    End Function

    '======================================================================================================
    'SAVE THE RECORD LAST POSITION
    '======================================================================================================
    Private Sub frmUserList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The Cancel flag goes through a Short and back, leaving it unchanged; closing is never
        ' cancelled here.
        Dim Cancel As Short = CShort(eventArgs.Cancel)
        ' Saves the position on close as well, so reopening returns to the same row.
        Call GGlobal.SaveCurRows(CStr(89), CShort(MyList.RowCount), CStr(TL.Bookmark))
        eventArgs.Cancel = Cancel
    End Sub

    Private Sub frmUserList_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        GGlobal.mdiMainForm.MyStatusBar.State(1, "")
        ' Errors while closing the combo's connection are ignored so closing always completes.
        On Error Resume Next
        GCombo.GConnectClose()
    End Sub

    Private Sub GCombo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCombo.Enter
        ' Pressing Enter in the filter combo runs the list instead of opening a user.
        Me.AcceptButton = CommandList
    End Sub

    Private Sub GCombo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GCombo.Leave
        Me.AcceptButton = cmdOpen
    End Sub

    Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
        ' Double-click follows the same rules as the Open button, so it does nothing when Open is
        ' disabled.
        If cmdOpen.Enabled = True Then cmdOpen.PerformClick()
    End Sub

    '======================================================================================================
    'CHECK IF ELEMENT IS ALREADY OPENED
    '======================================================================================================
    Private Function IsOpen(ByVal Code As String) As Object

        Dim Answer As Object
        Dim i As System.Windows.Forms.Form

        ' Returns the first open user window whose first cashier has this trimmed code, or Nothing
        ' when none matches.
        For Each Answer In MyList.SelBookmarks
            For Each i In GUIData.GGlobal.mdiMainForm.MDIs
                ' Only windows of type mdiUser are compared, by their first cashier's code.
                If TypeName(i) = "mdiUser" Then
                    If CType(i, mdiUser).Cashiers(1).Code.Value = Trim(Code) Then
                        Return i
                    End If
                End If
            Next i
        Next Answer
        Return Nothing
    End Function

    Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange

        'Refresh selected bookmarks list
        If MyList.SelBookmarks.Count < MyList.RowCount Then MyList.SelBookmarks.Add(TL.Bookmark, Nothing, Nothing, Nothing)

        UpdateContext()
    End Sub

    Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
        UpdateContext()
    End Sub
    Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
        Me.Cursor = Cursors.WaitCursor
        ' Clicking the same header again toggles the direction; clicking another column restarts
        ' ascending. Example: Code ascending, click Code gives Code DESC, then click Name gives
        ' Name ASC.
        If e.ColIndex = colOrder Then descOrder = Not descOrder Else descOrder = False
        colOrder = CShort(e.ColIndex)
        MyList.Req = MakeReq()
        RefreshList()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub LoadCombo()
        Dim Req As String
        ' Code is trimmed for the bound value so it matches the trimmed vCode; the display text
        ' joins code and name.
        Req = "SELECT LTRIM(rtrim(Code)) AS CCode,Code+' '+Name AS CodeLabel "
        Req &= " FROM Cashier"
        Req &= " WHERE CompanyCode " & GGlobal.UI.Company.Code.VBtoSQLEgal
        Req &= " ORDER BY Code"
        GCombo.DSN = String.Empty
        GCombo.DSN = GDataGDGlobal_definst.GD.DSN
        GCombo.SQL = Req
        GCombo.BoundColumn = "CCode"
        GCombo.ListField = "CodeLabel"
        ' Restores the last filter. If that code no longer exists, SelectedIndex stays -1, so the
        ' filter is cleared and the list is run again without it.
        GCombo.BoundText = vCode
        If vCode <> "" AndAlso GCombo.SelectedIndex = -1 Then
            GCombo.BoundText = ""
            vCode = ""
            CommandList.PerformClick()
        End If
    End Sub
    Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown
        Dim KeyCode As Short = CShort(e.KeyCode)
        ' Dividing KeyData by &H10000 keeps only the modifier bits: 1 Shift, 2 Ctrl, 4 Alt.
        ' Example: Ctrl+A gives KeyData &H20041, so Shift is 2 and KeyCode is A.
        Dim Shift As Short = CShort(e.KeyData \ &H10000)
        ' Plain Delete works like the Delete button, and only when that button is enabled.
        If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
            cmdDelete.PerformClick()
        ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then 'Ctrl A  
            ' Ctrl+A moves to the first row and selects every row, then refreshes the buttons,
            ' which disables Create-from when more than one row is selected.
            TL.MoveFirst()
            MyList.SelectAllRows()
            UpdateContext()
        End If

    End Sub

End Class
