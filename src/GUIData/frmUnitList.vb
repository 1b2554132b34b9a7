' Lists the current company's units in a multi-select grid and lets the user open, create, delete
' or print them. Load links the grid wrapper MyList to TDBGrid1, builds the query through MakeReq
' and binds the columns, and the first Activated then fills the list and restores the saved row.
' The sort column and direction live in shared fields, so they carry over to the next instance of
' the form. MakeReq also sets ReportSort, which cmdPrint reuses so the report follows the grid
' order. UpdateContext recomputes which buttons are usable after loading, row or selection
' changes, deletes and Ctrl+A, and the row position is saved under key "10" on Deactivate and
' Closing and read back by RefreshList.
Option Strict Off
Option Explicit On
Friend Class frmUnitList
	Inherits System.Windows.Forms.Form
	'**********************************************************
	'   Classe de gestion du formulaire
	'**********************************************************
	Private MyForm As New GUI.GForm
	'**********************************************************
	'   Definition de la structure du context
	'**********************************************************
	Private MyList As New GUI.GTDBGrid
	''' <summary>
	''' The same grid as MyList.List, assigned in Load; every column access goes through it, so it
	''' is Nothing until Load has run.
	''' </summary>
	Private TL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
	'**********************************************************
	'   Gestion des logs
	'**********************************************************
	Dim formLoaded As Boolean 'True: le formulaire est charge
	''' <summary>
	''' ORDER BY fragment written by MakeReq, for example "Label DESC", and reused by cmdPrint; it
	''' is empty until MakeReq has run.
	''' </summary>
	Dim ReportSort As String
	''' <summary>
	''' Text shown after the row count in status pane 1, loaded by LoadMessage.
	''' </summary>
	Dim StatusMessage As String
	'**********************************************************
	'   Constantes relatives a la grille TL
	'**********************************************************
	Private Const CCODE As Short = 0
	Private Const CCOMPANY As Short = 1
	Private Const CLABEL As Short = 2
	'**********************************************************
	'   Enumeration relative au formulaire
	'**********************************************************
	Private Enum ELabel
		''' <summary>
		''' These values match the message numbers passed to FindMessage(10, n) in LoadMessage.
		''' </summary>
		EColCode = 0
		EColLabel = 1
		ETitle = 2
		EStatus = 3
	End Enum
	''' <summary>
	''' Set once in Load from the cashier right "SGDUnitUpd"; it gates the New and Delete buttons.
	''' </summary>
	Private AllowUpd As Boolean
	'**********************************************************
	'   Tri de la liste
	'**********************************************************
	Private Shared colOrder As Short = 0
	Private Shared descOrder As Boolean = False
	'**********************************************************
	'   Pour les rapports
	'**********************************************************
	Private Enum EProductType
		''' <summary>
		''' These values match the FindMessage(112, n) numbers in cmdPrint; for example, 0 is the
		''' report title and 12 is the NumberOfRefUnit label.
		''' </summary>
		ERTitle = 0
		EREdit = 1
		EPGRCode = 3
		EPGRLabel = 4
		EPGRDay = 6
		EPGRHour = 7
		EPGRMinute = 8
		EPGRWeek = 9
		EPGRMonth = 10
		EPGRYear = 11
		EPGRCorrespondance = 12
	End Enum


	
	'**********************************************************
	'   Gestion de l'affichage du formulaire selon le contexte
	'**********************************************************
	Private Sub UpdateContext()
		' Grid events can fire before Load has finished binding, so the buttons are left untouched
		' until formLoaded is set.
		If Not formLoaded Then Exit Sub
		' Delete needs the update right, at least one row, no open mdiUnit window for the current
		' row's unit, and ownership of every selected unit. VB And does not short-circuit, so
		' IsOpen and OwnUnit run even when AllowUpd is False.
		cmdDelete.Enabled = AllowUpd And TL.VisibleRows > 0 And IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text) Is Nothing And OwnUnit
		cmdNew.Enabled = AllowUpd
		cmdPrint.Enabled = TL.VisibleRows > 0
        ' Open acts on a single unit, so it is disabled as soon as two or more rows are selected.
        cmdOpen.Enabled = (TL.VisibleRows > 0) And (MyList.SelBookmarks.Count < 2)
    End Sub
    'Retourne True si une unité sélectionnée n'est pas verrouillée
    Private Function OwnUnit() As Boolean

        'Si la personne connectée à le droit de gérer les unités d'autre lots alors on retourne True
        If GGlobal.UI.Cashier.IsAdmin Then
            OwnUnit = True
            Exit Function
        End If

        'Personne non autorisée
        Dim MyUnit As New GData.GUnit
        ' For non-admins, each selected row is reloaded with FindUnit and must exist, belong to
        ' the logged-in company and have an empty ExternalRef. The first row that fails returns
        ' False; with no selected bookmarks the loop does nothing and the result is True.
        Dim MyCode As New GBasic.GBString
        Dim MyCompanyCode As New GBasic.GBString
        For Each MyBookmark As Object In MyList.SelBookmarks
            MyCode.Value = TL.Columns(CCODE).CellText(MyBookmark)
            MyCompanyCode.Value = TL.Columns(CCOMPANY).CellText(MyBookmark)
            If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindUnit(MyCompanyCode, MyCode, MyUnit) Then
                OwnUnit = False
                Exit Function
            End If
            If GGlobal.UI.Company.Code.Value <> MyUnit.CompanyCode.Value Then
                OwnUnit = False
                Exit Function
            End If
            If Not String.IsNullOrEmpty(MyUnit.ExternalRef.Value) Then
                OwnUnit = False
                Exit Function
            End If
        Next
        OwnUnit = True
    End Function
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

	''' <summary>
	''' Deletes every selected unit after one confirmation, stopping at the first lookup or delete
	''' failure and then showing the error through GErrorMessage.Display.
	''' </summary>
	Private Sub CmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim MyUnit As New GData.GUnit
		Dim Flag As Boolean
		Dim MyCode As New GBasic.GBString
		Dim MyCompanyCode As New GBasic.GBString
		Dim UIMessageBox As New GUI.GMessageBox
		Dim MyErrorMessage As New GUI.GErrorMessage
		'
		Flag = True
		' Nothing happens unless the user answers Yes; any other answer leaves the list and the
		' selection untouched.
		If (GUI.GMessageBox.Display(CType(0, GUI.GDeclaration.ETypeMessageBox)) = MsgBoxResult.Yes) Then
			Me.Cursor = Cursors.WaitCursor
            For Each MyBookmark As Object In MyList.SelBookmarks
                MyCode.Value = TL.Columns(CCODE).CellText(MyBookmark)
                MyCompanyCode.Value = TL.Columns(CCOMPANY).CellText(MyBookmark)
                ' A unit open in an mdiUnit window is skipped and Flag keeps its value, so a
                ' selection made only of open units ends without any error message.
                If IsOpen(MyCompanyCode.Value, MyCode.Value) Is Nothing Then
                    Flag = UpgradeSupport.GDataGDGlobal_definst.GD.FindUnit(MyCompanyCode, MyCode, MyUnit)
                    If Flag Then
                        Dim unit As GData.GUnit = MyUnit
                        Flag = unit.Delete(True)
                    End If
                    ' Units after the first failure are not attempted, and the ones already
                    ' deleted stay deleted.
                    If Not Flag Then Exit For
                End If
            Next
			If Not Flag Then
				GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
			End If
			' Saves the current bookmark under key "10" so RefreshList can come back to the same
			' position after the rows reload.
			Call GGlobal.ChangeCurRows(CStr(10), CObj(TL.Bookmark))
			Call RefreshList()
			Call UpdateContext()
			Me.Cursor = Cursors.Default
		End If
	End Sub
	
	Private Sub CmdNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNew.Click
		'**********************************************************
		'   Preparation de l'ouverture du formulaire
		'**********************************************************
		GGlobal.FormToShow = New GUIData.frmNewUnit
        ' The new-unit form is handed to GGlobal through FormToShow and ShowAction, and this list
        ' closes instead of showing the form itself.
        GGlobal.ShowAction = GGlobal.EShowAction.EShowNew
		''*********************************************************
		'   .Close
		Me.Close()
	End Sub
	
	Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
		Me.Cursor = Cursors.WaitCursor
        ' Only the current row is used; UpdateContext keeps Open disabled when several rows are
        ' selected.
        Dim fu As Form = CType(IsOpen(TL.Columns(CCOMPANY).Text, TL.Columns(CCODE).Text), Form)
		' If the unit already has a window, that window is restored and focused instead of opening
		' a second one.
		If fu IsNot Nothing Then
			Me.Cursor = Cursors.Default
			fu.WindowState = System.Windows.Forms.FormWindowState.Normal
			fu.Focus()
			Me.Close()
		Else
			Dim mdiUnit As New mdiUnit
			' FindUnit fills mdiUnit.Unit from the current row's company and code before the
			' window is shown.
			UpgradeSupport.GDataGDGlobal_definst.GD.FindUnit(New GBasic.GBString(TL.Columns(CCOMPANY).Text), New GBasic.GBString(TL.Columns(CCODE).Text), mdiUnit.Unit)
			Me.Cursor = Cursors.Default
			mdiUnit.Show()
			Me.Close()
		End If
	End Sub
	
	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        Dim ReportPath As String = ""
        Me.Cursor = Cursors.WaitCursor

        ' Each entry has the form Name='value', with every text passed through VBtoCR; the labels
        ' come from FindMessage(112, n) using the same numbers as EProductType.
        Dim ReportVariables As New List(Of String)
		'**********************************************************
		'   Initialisation du rapport de la liste des unités
		'**********************************************************
        ReportVariables.Add("FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 1)) & " " & Now & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'")
        ReportVariables.Add("FHRCode='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 3)) & "'")
        ReportVariables.Add("FHRLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 4)) & "'")
        ReportVariables.Add("Day='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 6)) & "'")
        ReportVariables.Add("Hour='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 7)) & "'")
        ReportVariables.Add("Minute='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 8)) & "'")
        ReportVariables.Add("Week='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 9)) & "'")
        ReportVariables.Add("Month='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 10)) & "'")
        ReportVariables.Add("Year='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 11)) & "'")
        ReportVariables.Add("FPFCopyRight='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GGPLApplication_definst.GetCopyright()) & "'")
        ReportVariables.Add("FHRCompany='" & GGlobal.UI.Company.Name.VBtoCR & " (" & GGlobal.UI.Company.Code.VBtoCR & ")'")
        ReportVariables.Add("FHRNumberOfRefUnit='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(112, 12)) & "'")

        Dim MyReq As String = ""
        ' First half of the union: one row per unit, with Usage 0 and ReportCode equal to the unit
        ' code.
        MyReq = MyReq & "(SELECT Unit.CompanyCode, Unit.Code as ReportCode, Unit.Label, Unit.RefUnit, Unit.NumberOfRefUnit, Unit.Code, Unit.Code as UnitCode, 0 as Usage"
        MyReq = MyReq & " FROM Unit"
        MyReq = MyReq & " WHERE Unit.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        MyReq = MyReq & ")"
        MyReq = MyReq & " UNION "
        ' Second half: one row per validity that shares its company and code with a unit. Its
        ' ReportCode is the trimmed validity code followed by its usage, converted to text by
        ' SQLConverter.
        MyReq = MyReq & "(SELECT Validity.CompanyCode,"
        MyReq = MyReq & "RTRIM(Validity.Code) + " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GCStr(UpgradeSupport.GDataGDGlobal_definst.GD.BaseType, "Validity.Usage") & " as ReportCode,"
        MyReq = MyReq & "Validity.Label, Unit.RefUnit, Unit.NumberOfRefUnit, Validity.Code, Unit.Code as UnitCode, Validity.Usage"
        MyReq = MyReq & " FROM Validity, Unit"
        MyReq = MyReq & " WHERE Validity.CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        MyReq = MyReq & " AND Validity.CompanyCode=Unit.CompanyCode"
        MyReq = MyReq & " AND Validity.Code=Unit.Code"
        MyReq = MyReq & ")"
        ' ReportSort names Code, Label or CompanyCode, and both halves output all three, so the
        ' union sorts like the grid; Usage ASC then orders rows that tie on that column.
        MyReq = MyReq & " ORDER BY " & ReportSort & ", Usage ASC"
        'Select the template file
        GGlobal.Config.ReadString("UnitList", "Report", "", ReportPath, False)
        ReportPath = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & ReportPath
        'Create the report
        GReport.GReportUnitList.Make(GGlobal.UI.Company, MyReq)
        'Editor
        GReport.GReportUnitList.Edit(GGlobal.UI.Company, GUI.GReportViewer.DestinationEnum.DestinationPreview, GGlobal.MMessage.FindMessage(112, 0), ReportPath, ReportVariables)
        Me.Cursor = Cursors.Default
	End Sub
	
	
	Private Sub frmUnitList_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		' A Static local in an instance method keeps one flag per form, so the list is filled on
		' the first activation only, not each time the window regains focus.
		Static DoIt As Boolean = True
		If DoIt Then
			DoIt = False
			'
			On Error Resume Next
			'
			Me.Cursor = Cursors.WaitCursor
			
			'
			'    On affiche la liste dans le bon ordre
			'
			Call RefreshList()
			
			'
			'    Mise a jours du context
			'
			Call UpdateContext()

            'Focus
            cmdOpen.Focus()
			
			'
			Me.Cursor = Cursors.Default
		End If
	End Sub
	
	Private Sub RefreshList()
		'
		'    On lit les logs de liste
		'
		MyList.Refresh()
		' When the wrapper reports -1 rows after Refresh, the count is taken from CountReq.
		If MyList.RowCount = -1 Then
			MyList.RowCount = CountReq()
		End If
		' Status pane 1 shows, for example, "42 " followed by StatusMessage.
		GGlobal.mdiMainForm.MyStatusBar.State(1, CStr(MyList.RowCount) & " " & StatusMessage)
		'
		'    On se positionne sur l'element courant
		'
		If MyList.RowCount > 0 Then
			' With no saved position the list starts on the first row; otherwise the bookmark
			' saved under key "10" is applied.
			If GGlobal.GetCurRows(CStr(10)) = "" Then
				TL.MoveFirst()
			Else
				' If moving to the saved bookmark fails, for example because that row was deleted,
				' control jumps to Err_Restore and the grid steps back one row instead.
				On Error GoTo Err_Restore
				TL.MoveRelative(0, CInt(GGlobal.GetCurRows(CStr(10))))
				' Exit Sub keeps the successful path from falling through into the Err_Restore
				' step.
				Exit Sub
Err_Restore: 
				Call TL.MovePrevious()
			End If
		End If
	End Sub
	
	Private Sub frmUnitList_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Deactivate
		'
		'    On sauvegarde l'etat de la liste
		'
		Call GGlobal.SaveCurRows(CStr(10), CShort(MyList.RowCount), CStr(TL.Bookmark))
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub
	
	Private Sub frmUnitList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'***********************************************************************************
		'   Chargement de la grille G des objets : GBdd, G, GDDA, GMessage, GDataBase
		'***********************************************************************************
		Me.Cursor = Cursors.WaitCursor
		
		'***********************************************************************************
		'   On charge la forme MDI
		'***********************************************************************************
        MyForm.Frm = Me
        MyForm.CenterScreen()
		'***********************************************************************************
		'   Positionne les variables d'autorisation
		'************************************************************************************
        AllowUpd = GGlobal.UI.Cashier.Allow("SGDUnitUpd")
		'***********************************************************************************
		'   Init du context
		'***********************************************************************************
		MyList.List = TDBGrid1
        TL = MyList.List
		'
		'    On active les selections multiples
		'
		MyList.MultipleSelect = True
		'
		'    On defini la requete de chargement de la liste
		'
		MyList.Req = MakeReq
		'
		'    On lance le chargement de la liste
		'
		MyList.Init(UpgradeSupport.GDataGDGlobal_definst.GD.DSN, 3, 0.3)
		'
		'    On bind les colonnes avec les data
		'
		TL.Columns(CCODE).DataField = "Code"
		TL.Columns(CCOMPANY).DataField = "CompanyCode"
		TL.Columns(CLABEL).DataField = "Label"

		' Display column 1 shows the company code and stays visible only when the company has
		' IsOtherConfigSuppliers set.
		If Not GGlobal.UI.Company.IsOtherConfigSuppliers Then
			TL.Splits(0).DisplayColumns(1).Visible = False
		End If
		''*********************************************************
		'   .Loading the icons
		Call LoadIcon()
		''*********************************************************
		'   .Loading context message
		Call LoadMessage()
		'
		'    Init fait... on allume les logs formulaires
		'
		formLoaded = True
		'
		'    Mise a jours du context
		'
		Call UpdateContext()
		''*********************************************************
		'   .Loading restore message
		Me.Cursor = Cursors.WaitCursor
	End Sub
	
    Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ObjectPad-ValidityCategory")
    End Sub
    Private Sub LoadMessage()
        TL.Columns(CCODE).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCode)
        TL.Columns(CCOMPANY).Caption = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUColCompanyCode)
        TL.Columns(CLABEL).Caption = GGlobal.MMessage.FindMessage(10, 1)
        Me.Text = GGlobal.MMessage.FindMessage(10, 2)
        StatusMessage = GGlobal.MMessage.FindMessage(10, 3)
        ''*********************************************************
        '   .Loading boutton message
        cmdOpen.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOpen)
        cmdNew.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)
        cmdDelete.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdPrint.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUPrint)
        cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUClose)
    End Sub
	''' <summary>
	''' Builds the grid query for the current company and also sets ReportSort for printing. For
	''' example, colOrder 2 with descOrder True gives "ORDER BY Label DESC, Unit.code ASC" and
	''' ReportSort "Label DESC"; any index other than 0 or 2 sorts by CompanyCode.
	''' </summary>
	Private Function MakeReq() As String
		Dim MyRequest As String
		'
		'    Cette fonction retourne la chaine de requete
		'    qui remplira la liste
		'
		MyRequest = "SELECT CompanyCode, Code, Label"
        MyRequest = MyRequest & " FROM Unit"
        MyRequest = MyRequest & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        MyRequest = MyRequest & " ORDER BY "
		'
		'    On retourne la requete
		'
		Select Case colOrder
			Case 0 : MyRequest = MyRequest & "Code"
				ReportSort = "Code"
			Case 2 : MyRequest = MyRequest & "Label"
				ReportSort = "Label"
			Case Else
				MyRequest = MyRequest & "CompanyCode"
				ReportSort = "CompanyCode"
		End Select
        MyRequest = MyRequest & CStr(IIf(descOrder, " DESC", " ASC"))
        ' Code as the second key keeps rows with equal labels or companies in a fixed order.
        MyRequest = MyRequest & ", Unit.code ASC"
        ReportSort = ReportSort & CStr(IIf(descOrder, " DESC", " ASC"))

		MakeReq = MyRequest
	End Function
	
	''' <summary>
	''' Counts the same rows as MakeReq by using the same company filter, and returns 0 when the
	''' query fails.
	''' </summary>
	Private Function CountReq() As Integer
		'
		Dim MyRdo As GBasic.GMDBResultSet = Nothing
		'
		'    On construit la requete du count
		'
		Dim sSQL As String = "SELECT count(*) as Nbr "
        sSQL = sSQL & " FROM Unit "
        sSQL = sSQL & " WHERE CompanyCode " + GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		'
		If UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(sSQL, MyRdo) Then
			'
			'    On recupere le nombre
			'
			CountReq = MyRdo.rdoColumns("Nbr").Value
			MyRdo.Close()
			'
		Else
			'
			CountReq = 0
			'
		End If
	End Function
	
	Private Sub frmUnitList_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		Dim Cancel As Boolean = eventArgs.Cancel
		'
		'    Le formulaire est ferme, tout evenement
		'    UI ne doit plus se deployer.
		'
		Call GGlobal.SaveCurRows(CStr(10), CShort(MyList.RowCount), CStr(TL.Bookmark))
		' Cancel is written back unchanged, so this handler never blocks the close.
		eventArgs.Cancel = Cancel
	End Sub
	'UPGRADE_WARNING: Evènement Form.Unload a un nouveau comportement. Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub frmUnitList_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Closed
		' Clears the count that RefreshList wrote to status pane 1.
		GGlobal.mdiMainForm.MyStatusBar.State(1, "")
	End Sub

	Private Sub TDBGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TDBGrid1.DoubleClick
		' Going through the button reuses its checks, so a double-click does nothing while several
		' rows are selected.
		If cmdOpen.Enabled Then cmdOpen.PerformClick()
	End Sub
	''' <summary>
	''' Returns the open mdiUnit window whose unit matches the company and code after trimming both
	''' sides, or Nothing. Windows are picked by TypeName, and the first match wins.
	''' </summary>
	Private Function IsOpen(ByVal CompanyCode As String, ByVal Code As String) As Object
		Dim pform As Form
		For Each pform In GGlobal.mdiMainForm.MDIs
			If TypeName(pform) = "mdiUnit" Then
				If Trim(CType(pform, mdiUnit).Unit.Code.Value) = Trim(Code) And Trim(CType(pform, mdiUnit).Unit.CompanyCode.Value) = Trim(CompanyCode) Then
					IsOpen = pform
					Exit Function
				End If
			End If
		Next pform
		IsOpen = Nothing
	End Function

	Private Sub TDBGrid1_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles TDBGrid1.RowColChange
		' Adds the newly current row to the selection unless every row is already selected.
		If MyList.SelBookmarks.Count < MyList.RowCount Then
			MyList.SelBookmarks.Add(TL.Bookmark)
		End If
		UpdateContext()
	End Sub

	Private Sub TDBGrid1_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles TDBGrid1.SelChange
		UpdateContext()
	End Sub

	Private Sub TDBGrid1_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGrid1.HeadClick
		Me.Cursor = Cursors.WaitCursor
		'
		If e.ColIndex = colOrder Then
			descOrder = Not descOrder
		Else
			descOrder = False
		End If
		colOrder = CShort(e.ColIndex)
		' The new query takes effect in RefreshList, and ReportSort changes with it so printing
		' follows the grid.
		MyList.Req = MakeReq
		Call RefreshList()
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub TDBGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDBGrid1.KeyDown

		Dim KeyCode As Short = CShort(e.KeyCode)
		' Modifier keys sit above the low 16 bits of KeyData, so dividing by &H10000 gives 1 for
		' Shift, 2 for Ctrl and 4 for Alt; Ctrl+A is &H20041, which gives 2.
		Dim Shift As Short = CShort(e.KeyData \ &H10000)
		' Delete with no modifier acts as the Delete button, and only while that button is
		' enabled.
		If cmdDelete.Enabled And Shift = 0 And KeyCode = System.Windows.Forms.Keys.Delete Then
			Call cmdDelete.PerformClick()
		ElseIf Shift = 2 And KeyCode = System.Windows.Forms.Keys.A And TL.VisibleRows > 0 Then
			' Ctrl+A selects every row and then refreshes the buttons, which disables Open because
			' more than one row is selected.
			Call TL.MoveFirst()
			Call MyList.SelectAllRows()
			UpdateContext()
		End If

	End Sub
End Class
