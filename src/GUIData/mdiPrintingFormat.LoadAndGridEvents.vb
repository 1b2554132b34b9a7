' Loads a printing format editor and handles its combo and grid events. On load, each entry of
' PrintingFormatCodes is looked up into Formats. Exactly one match gives single-format editing;
' any other count gives a summary mode that lists the codes and disables most tabs. In single mode
' the format's fields are copied into controls, after LoadCombo has filled the lists, and its
' backgrounds are moved from lstDispo to lstSelect. Bar-code and picture grid edits are checked in
' BeforeColUpdate and mirrored into BAR and Pic in AfterColUpdate. Changes set Modify, which
' Closing checks before closing, while Simple, IsOwner, printercode and Formats are shared by the
' handlers.
Option Strict Off
Option Explicit On

Imports GUI.GDeclaration
Imports GData.GDeclaration
Imports GData.GGData

Partial Friend Class mdiPrintingFormat
	Inherits System.Windows.Forms.Form
	
	
	Private Sub mdiPrintingFormat_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim P As GData.GPrintingFormat
		
		Dim j As Integer
		' Code and Company are reused on every iteration; only their Value is replaced before each
		' lookup.
		Dim Code As New GBasic.GBString
		Dim Company As New GBasic.GBString
		
		' AllowUpd later decides both the read-only title in LoadMessage and whether Closing asks
		' before discarding changes.
		AllowUpd = GGlobal.UI.Cashier.Allow("SGDPrintingFormatUpd")
		
		' Center screen
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
		GGlobal.mdiMainForm.CenterMDI(Me)
		
		FirstTime = True
		'UPGRADE_WARNING: Couldn't resolve default property of object printercode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		printercode = 0
		' Fetched before LoadCombo because the support query and the undefined-support entry both
		' embed this label.
		MSupportLabel.Value = GGlobal.MMessage.FindMessage(MyDomain, 137)
		
		' charge les imprimantes
		For j = 0 To PrintingFormatCodes.Count - 1
			
			' A new object each pass, because a found P is added to Formats as is; reusing one
			' instance would make every entry the same object. The collection keys are the index
			' as text: Str(2) gives " 2" and Trim turns it into "2".
			P = New GData.GPrintingFormat
			'UPGRADE_WARNING: Couldn't resolve default property of object PrintingFormatCodes(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Code.Value = PrintingFormatCodes.Item(Trim(Str(j))).Code
			'UPGRADE_WARNING: Couldn't resolve default property of object PrintingFormatCodes(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Company.Value = PrintingFormatCodes.Item(Trim(Str(j))).CompanyCode
			
			' charge le premier caracteriel
			If GDataGDGlobal_definst.GD.FindPrintingFormat(Company, Code, P) Then
				' Only formats that FindPrintingFormat reports as found are kept, so Formats can
				' hold fewer entries than PrintingFormatCodes.
				Formats.Add(P)
			End If
		Next 
		
		' Exactly one found format means single-format editing; zero and several both take the
		' other path, so an empty Formats shows an empty code list.
		Simple = (Formats.Count = 1)
		
		' affichage d'un caracteriel
		If Not Simple Then
			' plusieurs formats
			
			mskHeight.GEnabled = False
			' With several formats, the shared fields are locked and the single-format code and
			' label controls are hidden, since no one value applies.
			mskWidth.GEnabled = False
			GComboPrinter.GEnabled = False
			GComboSupport.GEnabled = False
			lblCodeValue.Visible = False
			lblCode.Visible = False
			mskLabel.Visible = False
			lblLabel.Visible = False
			GEcboOPOSUsage.Enabled = False
		Else
			
			' un seul format
			chkWidth.Visible = False
			' In single mode the check boxes and the code list used for several formats are hidden
			' instead.
			chkHeight.Visible = False
			chkPrinter.Visible = False
			chkSupport.Visible = False
			lstCodes.Visible = False
			lblCodes.Visible = False
			chkOPOSUsage.Visible = False
		End If
		
		' charge les combo
		LoadCombo()
		
		' LoadCombo has already filled the printer and support lists, which the selections below
		' depend on.
		If Simple Then
			
			lblCodeValue.BackColor = System.Drawing.SystemColors.Control
			' Formats is a 1-based collection, so Item(1) is its only format here.
			P = Formats.Item(1)
			
			If GGlobal.UI.Cashier.IsAdmin Then
				IsOwner = True
			Else
				' Admins always own the format; other users own it only when it belongs to their
				' current company and has no ExternalRef. IsOwner feeds the read-only title in
				' LoadMessage.
				IsOwner = (P.CompanyCode.Value = GGlobal.UI.Company.Code.Value) And String.IsNullOrEmpty(P.ExternalRef.Value)
			End If
			
			lblCodeValue.Text = P.Code.Value
			lblCompanyCodeValue.Text = P.CompanyCode.Value
			mskLabel.Text = P.Label.Value
			'UPGRADE_WARNING: Couldn't resolve default property of object P.XDim. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			mskWidth.Text = P.XDim
			'UPGRADE_WARNING: Couldn't resolve default property of object P.YDim. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			mskHeight.Text = P.YDim
			
			'UPGRADE_WARNING: Couldn't resolve default property of object printercode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			printercode = P.PrinterType_Code
			' printercode already equals this code, so if setting BoundText raises
			' GComboPrinter_Change, its comparison finds no change and the background lists and
			' picture rows are left intact.
			GComboPrinter.BoundText = CStr(P.PrinterType_Code)
			
			' An empty support code shows the undefined-support text. A code equal to
			' UndefinedSupport is shown as plain text. Any other code is selected in the list by
			' code and company suffix.
			If P.Support_Code.Value <> "" Then
				If P.Support_Code.Value = GDataGDGlobal_definst.GD.UndefinedSupport.Value Then
					GComboSupport.Text = GDataGDGlobal_definst.GD.UndefinedSupport.Value
				Else
					GComboSupport.SelectItemByCodeAndSuffix(P.Support_Code.Value, P.Support_CompanyCode.Value)
				End If
				' A defined support hides the extra undefined combo that LoadCombo may have made
				' visible.
				GComboUndefine.Visible = False
			Else
				GComboSupport.Text = GDataGDGlobal_definst.GD.UndefinedSupport.Value
			End If
			
			' Charge les cadres disponibles et le cadre selectionne
			LoadBackgrounds(P)
			' The text, bar-code and picture grids are prepared and filled only in single mode;
			' each Init call runs before its matching Load call.
			InitList()
			LoadTextField()
			InitListBar()
			LoadBarCodeField()
			InitListPicture()
			LoadPictureField()
			'UPGRADE_WARNING: Couldn't resolve default property of object P.OPOSUsage. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			GEcboOPOSUsage.BoundText = CStr(P.OPOSUsage)
			
			SSTab1.TabPages.Item(0).Enabled = True
			SSTab1.TabPages.Item(2).Enabled = True
			' The printer tab is enabled only when the format has a printer type other than
			' EPTNone; GComboPrinter_Change later toggles the same tab by comparing the code with
			' 0.
			If P.PrinterType_Code <> GDevice.GDeclaration.EPrinterType.EPTNone Then
				SSTab1.TabPages.Item(1).Enabled = True
			Else
				SSTab1.TabPages.Item(1).Enabled = False
			End If
			' Tab 4 keeps its designed state here, while the multi-format branch disables it
			' explicitly.
			SSTab1.TabPages.Item(3).Enabled = True
			
		Else
			
			' With several formats no ownership test is made; each code is listed with its label
			' for display only.
			IsOwner = True
			For Each P In Formats
				lstCodes.Items.Add(P.Code.Value & " " & P.Label.Value)
			Next 
			SSTab1.TabPages.Item(0).Enabled = True
			SSTab1.TabPages.Item(1).Enabled = False
			SSTab1.TabPages.Item(2).Enabled = False
			SSTab1.TabPages.Item(3).Enabled = False
			SSTab1.TabPages.Item(4).Enabled = False
		End If
		
		' langage des traductions et charge
		LoadMessage()
		UpdateContext()
		
		' Filling controls above can fire change handlers that set Modify; clearing it here keeps
		' a freshly opened form from prompting on close.
		Modify = False
		GGlobal.mdiMainForm.Cursor = System.Windows.Forms.Cursors.Default
		SSTab1.SelectedIndex = 0
		' plein ecran
		WindowState = System.Windows.Forms.FormWindowState.Maximized
		
		LastSupportIndex = 0
		
	End Sub
	
	''' <summary>
	''' Fills lstDispo with the backgrounds for the format's printer type. It then walks the
	''' format's own backgrounds through FindFirstBackground and FindNextBackground, moving each
	''' match into lstSelect. A background with no counterpart in lstDispo, such as one for another
	''' printer type or company, is not shown as selected.
	''' </summary>
	Private Sub LoadBackgrounds(ByVal PF As GData.GPrintingFormat)

		Dim Bkf As New GData.GBackground
		Dim Finish As Boolean
		Dim k As Integer
		Dim Back As New GBasic.GItem

		' selectionne les imprimantes compatibles
		LoadlstDispo(PF.PrinterType_Code)
		k = 1
		' Selectionne les cadres du cadre
		Finish = PF.FindFirstBackground(Bkf)

		Do While Finish
			For k = 0 To lstDispo.Items.Count - 1
				Back = lstDispo.Items.Item(k)

				' Both code and company code must match before an item counts as the format's
				' background.
				If Back.Code = Bkf.Code.Value And Back.Suffix = Bkf.CompanyCode.Value Then
					' selectionne les cadres du cadre
					lstSelect.Items.Add(Back)
					lstDispo.Items.Remove(Back)
					' Leaving the loop is required: Remove shifts the later items, so continuing
					' by index would skip an item or run past the end.
					Exit For
				End If
			Next

			Finish = PF.FindNextBackground(Bkf)
		Loop
	End Sub
	
	Private Sub mdiPrintingFormat_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		
		Dim Mbox As New GUI.GMessageBox
		
		' The prompt appears only for unsaved edits of an existing format by a user with update
		' rights; answering No cancels the close and keeps the form open.
		If Modify And Not Create And AllowUpd Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
		
		' From here cleanup continues past any error, so a failed disconnect or removal cannot
		' stop the form from closing.
		On Error Resume Next
		
		GComboPrinter.GConnectClose()
		GComboSupport.Dispose()
		
		'UPGRADE_ISSUE: Unable to determine which property is the default (used in collection reference). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1040"'
		If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
			'UPGRADE_ISSUE: Unable to determine which property is the default (used in collection remove). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1040"'
			GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
		End If
		
		' When ReturnList is set and no other form of this type remains open, this form is hidden
		' and the list form is shown.
		If GGlobal.UI.ReturnList Then
			If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
				Me.Hide()
				GGlobal.ShowFormList(GetType(frmPrintingFormatList))
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Sets up the printer combo to load PrinterType rows by code and label, builds the support
	''' list with an added undefined entry, and points the OPOS usage combo at domain 230 in the
	''' current language and database.
	''' </summary>
	Private Sub LoadCombo()

		Dim SQL As String
		Dim RS As GBasic.GMDBResultSet = Nothing
		Dim hError As Integer

		SQL = "SELECT Code,Label"
		SQL = SQL & " FROM PrinterType"
		SQL = SQL & " ORDER BY Code"
		GComboPrinter.DSN = GDataGDGlobal_definst.GD.DSN
		GComboPrinter.SQL = SQL
		GComboPrinter.BoundColumn = "Code"
		GComboPrinter.ListField = "Label"

		' charge les supports
		Dim CompanyCode As New GBasic.GBString
		' A single-space company code gives the undefined row a company column like the real rows.
		CompanyCode.Value = " "
		SQL = "SELECT Code, CompanyCode, Label"
		SQL = SQL & " FROM Support"
		SQL = SQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		' UNION, unlike UNION ALL, removes duplicates, so the constant row produced once per
		' Support row becomes a single undefined-support entry. If Support has no rows at all, the
		' constant row does not appear.
		SQL = SQL & " UNION SELECT " & GDataGDGlobal_definst.GD.UndefinedSupport.VBtoSQL() & " AS Code, " & CompanyCode.VBtoSQL & " As CompanyCode, "
		SQL = SQL & MSupportLabel.VBtoSQL & " AS Label"
		SQL = SQL & " FROM Support"
		SQL = SQL & " ORDER BY Code, CompanyCode, Label"

		' The query result only decides whether the separate undefined combo is shown;
		' GComboSupport gets its items from MakeItemList with the same SQL. And evaluates both
		' sides, and hError must also be 0.
		If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(SQL, RS, hError) And hError = 0 Then
			GComboUndefine.Visible = True
			GComboUndefine.Items.Add(GDataGDGlobal_definst.GD.UndefinedSupport.Value & " " & MSupportLabel.Value)
			GComboUndefine.Text = GDataGDGlobal_definst.GD.UndefinedSupport.Value & " " & MSupportLabel.Value
		Else
			GComboUndefine.Visible = False
		End If

		GComboSupport.SetItemList(MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label"))

		' RS is closed only when the query produced one, since it starts as Nothing.
		If RS IsNot Nothing Then
			RS.Close()
		End If

		' charge le mode opératoire 230
		GEcboOPOSUsage.Language = GBasicGBGlobal_definst.GB.Language
		GEcboOPOSUsage.DatabaseName = GGlobal.UI.MDataBaseName
		GEcboOPOSUsage.Domain = CStr(230)
	End Sub
	
	''' <summary>
	''' Appends the backgrounds of the company configuration whose PrinterType_Code equals printerc.
	''' It does not clear lstDispo, so callers that replace the list empty it first, as
	''' GComboPrinter_Change does. Trim(Str(3)) turns the code into "3" for the SQL text.
	''' </summary>
	Private Sub LoadlstDispo(ByRef printerc As Byte)
		
		Dim SQL As String
		Dim BackgroundList As New GBasic.GItemList(True, True)
		
		SQL = "SELECT Code, CompanyCode, Label"
		SQL = SQL & " FROM Background "
		SQL = SQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
		SQL = SQL & " AND PrinterType_Code = " & Trim(Str(printerc))
		SQL = SQL & " ORDER BY Code, CompanyCode"
		
		BackgroundList = MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label")
		
		' Charge les cadres disponibles et le cadre selectionne
		lstDispo.Items.AddRange(BackgroundList.ToArray)
		
	End Sub
	
	''' <summary>
	''' Sets every caption from this form's message domain or from the global translator. It also
	''' stores LabelName, LabelPictu, LabelBar and StatusMessage for use by other members.
	''' </summary>
	Private Sub LoadMessage()
		' fonction qui gere l ochargement des traductions
		
		If Simple Then
			
			' The title is the domain title followed by the single format's code, or by an
			' ellipsis when several or none were loaded.
			Me.Text = GGlobal.MMessage.FindMessage(MyDomain, 0) & " " & Formats.Item(1).Code.Value
			
		Else
			
			Me.Text = GGlobal.MMessage.FindMessage(MyDomain, 0) & " ..."
		End If
		
		' Either not owning the format or lacking update rights adds the read-only marker to the
		' title.
		If Not IsOwner Or Not AllowUpd Then
			Me.Text = Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUReadOnly)
		End If
		
		fraId.Text = GGlobal.MMessage.FindMessage(MyDomain, 2)
		lblSupport.Text = GGlobal.MMessage.FindMessage(MyDomain, 138)
		lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
		lblCompanyCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCompanyCode)
		lblCodes.Text = GGlobal.MMessage.FindMessage(MyDomain, 4)
		cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
		cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
		cmdTest.Text = GGlobal.MMessage.FindMessage(MyDomain, 7)
		cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)
		chkPreview.Text = GGlobal.MMessage.FindMessage(MyDomain, 8)
		SSTab1.TabPages(0).Text = GGlobal.MMessage.FindMessage(MyDomain, 9)
		SSTab1.TabPages(1).Text = GGlobal.MMessage.FindMessage(MyDomain, 10)
		SSTab1.TabPages(2).Text = GGlobal.MMessage.FindMessage(MyDomain, 11)
		SSTab1.TabPages(3).Text = GGlobal.MMessage.FindMessage(MyDomain, 12)
		SSTab1.TabPages(4).Text = GGlobal.MMessage.FindMessage(MyDomain, 13)
		lblLabel.Text = GGlobal.MMessage.FindMessage(MyDomain, 14)
		lblWidth.Text = GGlobal.MMessage.FindMessage(MyDomain, 15)
		lblHeight.Text = GGlobal.MMessage.FindMessage(MyDomain, 16)
		lblPrinter.Text = GGlobal.MMessage.FindMessage(MyDomain, 17)
		cmdSelect.Text = GGlobal.MMessage.FindMessage(MyDomain, 20)
		cmdSelectAll.Text = GGlobal.MMessage.FindMessage(MyDomain, 21)
		cmdUnselectAll.Text = GGlobal.MMessage.FindMessage(MyDomain, 22)
		cmdUnselect.Text = GGlobal.MMessage.FindMessage(MyDomain, 23)
		cmdNewText.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)
		cmdCopyText.Text = GGlobal.MMessage.FindMessage(MyDomain, 25)
		cmdDeleteText.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
		' Captions are set by column position, and message numbers do not follow column order, so
		' each index and message pair must move together if grid columns are rearranged.
		lstText.Columns(0).Caption = GGlobal.MMessage.FindMessage(MyDomain, 27)
		lstText.Columns(1).Caption = GGlobal.MMessage.FindMessage(MyDomain, 28)
		lstText.Columns(2).Caption = GGlobal.MMessage.FindMessage(MyDomain, 29)
		lstText.Columns(3).Caption = GGlobal.MMessage.FindMessage(MyDomain, 30)
		lstText.Columns(4).Caption = GGlobal.MMessage.FindMessage(MyDomain, 55)
		lstText.Columns(5).Caption = GGlobal.MMessage.FindMessage(MyDomain, 31)
		lstText.Columns(6).Caption = GGlobal.MMessage.FindMessage(MyDomain, 35)
		lstText.Columns(7).Caption = GGlobal.MMessage.FindMessage(MyDomain, 36)
		lstText.Columns(8).Caption = GGlobal.MMessage.FindMessage(MyDomain, 33)
		lstText.Columns(9).Caption = GGlobal.MMessage.FindMessage(MyDomain, 32)
		lstText.Columns(10).Caption = GGlobal.MMessage.FindMessage(MyDomain, 38)
		lstText.Columns(11).Caption = GGlobal.MMessage.FindMessage(MyDomain, 39)
		lstText.Columns(12).Caption = GGlobal.MMessage.FindMessage(MyDomain, 37)
		lstText.Columns(13).Caption = GGlobal.MMessage.FindMessage(MyDomain, 40)
		lstText.Columns(14).Caption = GGlobal.MMessage.FindMessage(MyDomain, 42)
		lstText.Columns(15).Caption = GGlobal.MMessage.FindMessage(MyDomain, 43)
		lstText.Columns(16).Caption = GGlobal.MMessage.FindMessage(MyDomain, 50)
		lstText.Columns(17).Caption = GGlobal.MMessage.FindMessage(MyDomain, 34)
		lstText.Columns(18).Caption = GGlobal.MMessage.FindMessage(MyDomain, 41)
		LabelName = GGlobal.MMessage.FindMessage(MyDomain, 44)
		LabelPictu = GGlobal.MMessage.FindMessage(MyDomain, 127)
		LabelBar = GGlobal.MMessage.FindMessage(MyDomain, 132)
		lblBack1.Text = GGlobal.MMessage.FindMessage(MyDomain, 51)
		lblBack2.Text = GGlobal.MMessage.FindMessage(MyDomain, 52)
		cmdInsertText.Text = GGlobal.MMessage.FindMessage(MyDomain, 54)
		' Bar-code grid captions reuse several text-grid message numbers for columns of the same
		' meaning.
		lstBarCode.Columns(0).Caption = GGlobal.MMessage.FindMessage(MyDomain, 27)
		lstBarCode.Columns(1).Caption = GGlobal.MMessage.FindMessage(MyDomain, 28)
		lstBarCode.Columns(2).Caption = GGlobal.MMessage.FindMessage(MyDomain, 29)
		lstBarCode.Columns(3).Caption = GGlobal.MMessage.FindMessage(MyDomain, 30)
		lstBarCode.Columns(4).Caption = GGlobal.MMessage.FindMessage(MyDomain, 31)
		lstBarCode.Columns(7).Caption = GGlobal.MMessage.FindMessage(MyDomain, 33)
		lstBarCode.Columns(5).Caption = GGlobal.MMessage.FindMessage(MyDomain, 35)
		lstBarCode.Columns(6).Caption = GGlobal.MMessage.FindMessage(MyDomain, 36)
		lstBarCode.Columns(9).Caption = GGlobal.MMessage.FindMessage(MyDomain, 40)
		
		cmdNewBarCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)
		cmdInsertBarCode.Text = GGlobal.MMessage.FindMessage(MyDomain, 54)
		cmdCopyBarCode.Text = GGlobal.MMessage.FindMessage(MyDomain, 129)
		cmdDeleteBarCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
		lstPicture.Columns(0).Caption = GGlobal.MMessage.FindMessage(MyDomain, 27)
		lstPicture.Columns(1).Caption = GGlobal.MMessage.FindMessage(MyDomain, 28)
		lstPicture.Columns(2).Caption = GGlobal.MMessage.FindMessage(MyDomain, 29)
		lstPicture.Columns(3).Caption = GGlobal.MMessage.FindMessage(MyDomain, 30)
		lstPicture.Columns(4).Caption = GGlobal.MMessage.FindMessage(MyDomain, 124)
		lstPicture.Columns(5).Caption = GGlobal.MMessage.FindMessage(MyDomain, 122)
		lstPicture.Columns(6).Caption = GGlobal.MMessage.FindMessage(MyDomain, 123)
		lstPicture.Columns(7).Caption = GGlobal.MMessage.FindMessage(MyDomain, 125)
		lstPicture.Columns(8).Caption = GGlobal.MMessage.FindMessage(MyDomain, 40)
		lstPicture.Columns(9).Caption = GGlobal.MMessage.FindMessage(MyDomain, 126)
		cmdNewPicture.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUNew)
		cmdInsertPicture.Text = GGlobal.MMessage.FindMessage(MyDomain, 54)
		cmdCopyPicture.Text = GGlobal.MMessage.FindMessage(MyDomain, 129)
		cmdDeletePicture.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
		lblOPOSUsage.Text = GGlobal.MMessage.FindMessage(MyDomain, 139)
		
		StatusMessage = GGlobal.MMessage.FindMessage(MyDomain, 100)
	End Sub
	
	''' <summary>
	''' Any printer change marks the form modified. Backgrounds and picture rows are rebuilt only in
	''' single mode and only when the bound code truly differs from printercode.
	''' </summary>
	Private Sub GComboPrinter_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPrinter.Change

		' selection d'une imprimante nouvelle
		' met a jour l'affichage
		Dim f As GUI.GMessageBox = New GUI.GMessageBox
		Dim Newvalue As Integer
		Dim j As Integer

		Modify = True

		' enleve les valeurs car nouvelle imprimante
		If Simple Then
			' CByte converts the bound code text, so printer codes must fit in 0 to 255.
			If printercode <> CByte(GComboPrinter.BoundText) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object printercode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				printercode = CByte(GComboPrinter.BoundText)
				'UPGRADE_WARNING: Couldn't resolve default property of object printercode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If printercode <> 0 Then
					SSTab1.TabPages.Item(1).Enabled = True
				Else
					SSTab1.TabPages.Item(1).Enabled = False
				End If
				' The value lists of picture columns 3 and 7 are emptied so no entries from the
				' previous printer remain.
				lstPicture.Columns.Item(3).ValueItems.Values.Clear()
				lstPicture.Columns.Item(7).ValueItems.Values.Clear()

				' note, le rafraichissement de l'affichage ne doit 
				' etre fait que si l'on change vraiment d'imprimante ET pas
				' seulement de support

				If lstDispo.Items.Count > 0 Then
					' Backgrounds depend on the printer type, so both lists are emptied;
					' previously selected backgrounds are not carried over to the new printer.
					lstDispo.Items.Clear()
				End If

				If lstSelect.Items.Count > 0 Then
					lstSelect.Items.Clear()
				End If

				' Newvalue keeps NbrPicLoad as it was before InitListPicture; the shift below is
				' the difference from the value read after that call.
				Newvalue = NbrPicLoad

				' regenere les parametres de controle (font, max car, ...)
				InitListPicture()

				'UPGRADE_WARNING: Couldn't resolve default property of object printercode. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If printercode <> 0 Then
					' A printer code of 0 leaves lstDispo empty.
					LoadlstDispo(printercode)
				End If

				' Walks backwards because RemoveRowAt moves later rows up. Rows whose numeric
				' column 3 is at or below the old NbrPicLoad are removed, and higher ones are
				' shifted. With an old value of 5 and a new one of 3, a row holding 4 is removed
				' and a row holding 7 becomes 5. Non-numeric values are left alone.
				For j = NbrPicture - 1 To 0 Step -1
					If IsNumeric(Pic.Value(j, 3)) Then
						'UPGRADE_WARNING: Couldn't resolve default property of object Pic.Value(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						If CInt(Pic.Value(j, 3)) <= Newvalue Then
							Pic.RemoveRowAt(j)
						Else
							'UPGRADE_WARNING: Couldn't resolve default property of object Pic.Value(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
							Pic.Value(j, 3) = Pic.Value(j, 3) + (NbrPicLoad - Newvalue)
						End If
					End If
				Next

				' NbrPicture is resynced with the rows that remain in Pic.
				NbrPicture = Pic.NumberOfRows
			End If
		End If

		UpdateContext()

	End Sub
	
	''' <summary>
	''' A support change only marks the form modified; unlike a printer change it leaves backgrounds
	''' and pictures untouched.
	''' </summary>
	Private Sub GComboSupport_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboSupport.Change
		
		Modify = True
		UpdateContext()
		
	End Sub
	
	Private Sub GComboUndefine_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboUndefine.TextChanged
		
		Modify = True
		UpdateContext()
		
	End Sub
	
	''' <summary>
	''' Picking the undefined entry writes the undefined-support code into GComboSupport as text.
	''' </summary>
	Private Sub GComboUndefine_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboUndefine.SelectedIndexChanged
		
		GComboSupport.Text = GDataGDGlobal_definst.GD.UndefinedSupport.Value
		
	End Sub
	
	''' <summary>
	''' Copies the committed cell into BAR at the grid's bookmarked row, keeping BAR in step with
	''' the grid, then redraws the preview. Only columns 0 to 9 are handled; any other column is
	''' ignored and does not set Modify.
	''' </summary>
	Private Sub lstBarCode_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles lstBarCode.AfterColUpdate
		
		Dim line As Short
		
		line = lstBarCode.Bookmark
		
		If e.ColIndex = 0 Or e.ColIndex = 1 Or e.ColIndex = 2 Or e.ColIndex = 3 Or e.ColIndex = 4 Or e.ColIndex = 5 Or e.ColIndex = 6 Or e.ColIndex = 7 Or e.ColIndex = 8 Or e.ColIndex = 9 Then
			
			' met a jour la grille CEBA vers Réaffichage
			'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			BAR.Value(line, e.ColIndex) = lstBarCode.Columns.Item(e.ColIndex).Value
			
			Modify = True
			
			RefreshPreview()
		End If
		
	End Sub
	
	''' <summary>
	''' Rejects a bad value by writing e.OldValue back into both the grid cell and BAR instead of
	''' cancelling the event. Columns 1, 2, 5 and 6 must convert to a Short, so text or 40000 raises
	''' an error that jumps to NewError, while an empty cell is accepted. Columns 1 and 2 must then
	''' be at least 0 and columns 5 and 6 at least 1; typing 0 in column 5 is reverted.
	''' </summary>
	Private Sub lstBarCode_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles lstBarCode.BeforeColUpdate
		
		Dim line As Short
		
		' gere l'acelleration (accord avec le format d'affichage)
		On Error GoTo NewError
		
		If (e.ColIndex = 1 Or e.ColIndex = 2 Or e.ColIndex = 5 Or e.ColIndex = 6) Then
			' verifie que c'est un nombre
			'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns.Item().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If lstBarCode.Columns.Item(e.ColIndex).Value = "" Then Exit Sub
			'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns.Item().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Dim i As Short
			' The converted value itself is unused; the conversion acts only as a numeric test
			' through On Error.
			i = CShort(lstBarCode.Columns.Item(e.ColIndex).Value)
		End If
		
		' verifie la position
		'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns.Item().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If (e.ColIndex = 1 AndAlso lstBarCode.Columns.Item(e.ColIndex).Value < 0) OrElse (e.ColIndex = 2 AndAlso lstBarCode.Columns.Item(e.ColIndex).Value < 0) OrElse (e.ColIndex = 6 AndAlso lstBarCode.Columns.Item(e.ColIndex).Value < 1) OrElse (e.ColIndex = 5 AndAlso lstBarCode.Columns.Item(e.ColIndex).Value < 1) Then
			GoTo NewError
		End If
		
		Exit Sub
NewError: 
		' The row is read from the current bookmark so BAR is restored at the same row
		' AfterColUpdate writes to.
		line = lstBarCode.Bookmark
		' ne fait pas la modification
		'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object lstBarCode.Columns.Item().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		lstBarCode.Columns.Item(e.ColIndex).Value = e.OldValue
		'UPGRADE_WARNING: Couldn't resolve default property of object BAR.Value(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		BAR.Value(line, e.ColIndex) = e.OldValue
		
	End Sub
	
	''' <summary>
	''' Refreshes the context only when a row is selected and the user's company matches that of the
	''' first loaded format.
	''' </summary>
	Private Sub lstBarCode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstBarCode.Click
		
		If lstBarCode.Row <> -1 And GGlobal.UI.Company.Code.Value = CType(Formats.Item(1).CompanyCode, GBasic.GBString).Value Then
			UpdateContext()
		End If
		
	End Sub
	
	Private Sub lstCodes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCodes.SelectedIndexChanged
		
		' Clearing the selection at once keeps the code list display-only.
		lstCodes.SelectedIndex = -1
	End Sub
	
	Private Sub lstDispo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDispo.SelectedIndexChanged
		
		UpdateContext()
		
	End Sub
	
	Private Sub lstDispo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDispo.DoubleClick
		
		' A double-click acts as the select button.
		cmdSelect.PerformClick()
		
	End Sub
	
	Private Sub lstDispo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstDispo.Enter
		
		Dim j As Integer
		
		' Entering lstDispo deselects everything in lstSelect, so only lstDispo's selection
		' remains when UpdateContext runs.
		For j = 0 To lstSelect.Items.Count - 1
			If lstSelect.GetSelected(j) Then
				lstSelect.SetSelected(j, False)
			End If
		Next 
		UpdateContext()
		
	End Sub
	
	''' <summary>
	''' Copies columns 1 to 7 and 9 into Pic at the bookmarked row; columns 0 and 8 are not copied,
	''' and column 8 is edited through the style dialog in lstPicture_ButtonClick. Only columns 1,
	''' 2, 4, 5, 6 and 9 redraw the preview, but every column sets Modify.
	''' </summary>
	Private Sub lstPicture_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles lstPicture.AfterColUpdate
		
		Dim line As Integer
		
		line = lstPicture.Bookmark
		
		' met a jour la grille CEBA vers Réaffichage
		Select Case e.ColIndex
			Case 1, 2, 3, 4, 5, 6, 7, 9
				Pic.Value(line, e.ColIndex) = lstPicture.Columns.Item(e.ColIndex).Value
		End Select

		Select Case e.ColIndex
			Case 1, 2, 4, 5, 6, 9
				RefreshPreview()
		End Select

		Modify = True

	End Sub

	''' <summary>
	''' Uses the same rejection scheme as the bar-code grid. Columns 1, 2, 5, 6 and 9 must convert
	''' to a Short and be at least 0, and an empty cell passes. For example, -2 typed in column 9 is
	''' restored to the old value in both the grid and Pic.
	''' </summary>
	Private Sub lstPicture_BeforeColUpdate1(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles lstPicture.BeforeColUpdate

		Dim line As Short

		' gere l'acelleration (accord avec le format d'affichage)
		On Error GoTo NewError

		If e.ColIndex = 1 Or e.ColIndex = 2 Or e.ColIndex = 9 Or e.ColIndex = 5 Or e.ColIndex = 6 Then
			' verifie que c'est un nombre
			If lstPicture.Columns.Item(e.ColIndex).Value = "" Then Exit Sub
			Dim i As Short
			i = CShort(lstPicture.Columns.Item(e.ColIndex).Value)
		End If

		' verifie la position
		If (e.ColIndex = 1 AndAlso lstPicture.Columns.Item(e.ColIndex).Value < 0) OrElse (e.ColIndex = 2 AndAlso lstPicture.Columns.Item(e.ColIndex).Value < 0) OrElse (e.ColIndex = 5 AndAlso lstPicture.Columns.Item(e.ColIndex).Value < 0) OrElse (e.ColIndex = 6 AndAlso lstPicture.Columns.Item(e.ColIndex).Value < 0) OrElse (e.ColIndex = 9 AndAlso lstPicture.Columns.Item(e.ColIndex).Value < 0) Then
			GoTo NewError
		End If

		Exit Sub
NewError:
		line = lstPicture.Bookmark
		' ne fait pas la modification
		lstPicture.Columns.Item(e.ColIndex).Value = e.OldValue
		Pic.Value(line, e.ColIndex) = e.OldValue

	End Sub

	''' <summary>
	''' Only column 8's button opens frmPrintingFormatStyle, which is given Pic with the row and
	''' column to edit. Modify is set once the dialog closes, whatever was done in it. The dialog is
	''' created and disposed for any column.
	''' </summary>
	Private Sub lstPicture_ButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles lstPicture.ButtonClick

		Dim line As Short
		Dim Form As frmPrintingFormatStyle

		Form = New frmPrintingFormatStyle

		line = lstPicture.Bookmark

		If e.ColIndex = 8 Then

			Form.Z = Pic
			Form.row = line
			Form.col = 8
			Form.FieldType = GDevice.GDeclaration.EFieldType.lblField

			' lance l'ecran
			Form.ShowDialog()
			Modify = True
		End If

		lstPicture.Refresh()
		Form.Dispose()

	End Sub
	
	''' <summary>
	''' Enables picture deletion once a row is selected by a user of the format's company; nothing
	''' here disables it again.
	''' </summary>
	Private Sub lstPicture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstPicture.Click
		
		If lstPicture.Row <> -1 And GGlobal.UI.Company.Code.Value = CType(Formats.Item(1).CompanyCode, GBasic.GBString).Value Then
			cmdDeletePicture.Enabled = True
		End If
		
	End Sub
End Class
