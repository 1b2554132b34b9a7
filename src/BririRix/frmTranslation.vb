' Windows form that creates or edits a translation: a table that maps each value of one chosen
' reference item to a translated text. The translation is stored as a header record plus one item
' record per translated value. On load the form picks create or edit mode from whether Translation
' already has a code, then resolves its reference item. Showing that item's label in txtRefInfo
' fires LoadGridVal, which rebuilds the XTab array of source values bound to the List grid; in
' edit mode loadGridValTrans then fills in the stored translations. Edits set the Modify flag and
' rerun UpdateContext, which decides whether OK is enabled. OK writes the header, deletes the
' existing items and re-adds one item per non-blank translation inside one database transaction,
' and closing with unsaved changes asks for confirmation.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmTranslation
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Indexes of this form's messages in the frmTranslation message domain. LoadMessage passes
	''' each one to FindMessage to get the caption of the matching control, so the member order must
	''' match the stored message numbers, starting with ETitle at 0.
	''' </summary>
	Private Enum EfrmTranslation
		ETitle = 0
		EcmdPrint
		EfraIdentification
		ElblCode
		ElblLabel
		ENew
		ElblRefInfo
		ECVal
		ECValTrans
		EcmdOK
		EcmdCancel
	End Enum
	
	''' <summary>
	''' Translation being edited. The caller must set it before the form loads, because
	''' frmTranslation_Load reads its code to choose create or edit mode and its RefInfo_Code to
	''' pick the reference item. An empty code means a new translation.
	''' </summary>
	Public Translation As GTranslation
	''' <summary>
	''' Backing array for the List grid, with one row per source value. Its columns are CVALBOUND
	''' (stored key), CVAL (displayed value) and CVALTRANS (translation typed by the user).
	''' LoadGridVal replaces it with a new array each time the reference item changes.
	''' </summary>
	Private XTab As GUI.GXArray
	
	''' <summary>
	''' Number of rows currently in XTab. Loops over the grid run from 0 to nbList - 1, and
	''' UpdateContext treats zero as no reference item chosen.
	''' </summary>
	Private nbList As Integer
	
	'Columns number
	Private Const CVALBOUND As Short = 0
	Private Const CVAL As Short = 1
	Private Const CVALTRANS As Short = 2
	''' <summary>
	''' Column count, used as the upper bound NBCOL - 1 every time XTab is resized.
	''' </summary>
	Private Const NBCOL As Short = 3
	
	''' <summary>
	''' True when the form was opened with an empty translation code. It decides AddNew versus
	''' Update on OK, which code control is shown, and whether printing is allowed.
	''' </summary>
	Private GCreate As Boolean
    ''' <summary>
    ''' Reference item whose values are translated. frmTranslation_Load replaces this instance, and
    ''' cmdSelectRefInfo_Click hands it to the selection dialog and reads its Label afterwards.
    ''' </summary>
    Private RefInfo As New GRefInfo
	
	''' <summary>
	''' Set by every edit handler and cleared after load and after a successful save.
	''' frmTranslation_Closing asks for confirmation only while it is True.
	''' </summary>
	Private Modify As Boolean
	''' <summary>
	''' Whether the current cashier holds the SEUpdate right. Without it the label box and the grid
	''' are disabled, and OK stays off even when every field is valid.
	''' </summary>
	Private AllowUpd As Boolean
	
	''' <summary>
	''' Fills every caption from the message store. The title is the translated title, a dash, then
	''' the current code, or the translated word for new when the code is empty. Grid column
	''' captions are set here too, which is why frmTranslation_Load calls it after the grid rows and
	''' layout are in place.
	''' </summary>
	Private Sub  LoadMessage()
		Me.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.ETitle) & " - " & IIf(Translation.Code.Value = "", GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.ENew), Translation.Code.Value)
		fraIdentification.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.EfraIdentification)
		lblCode.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.ElblCode)
		lblLabel.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.ElblLabel)
		lblRefInfo.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.ElblRefInfo)
		' Only the CVAL and CVALTRANS columns get captions; the CVALBOUND key column gets none
		' here.
		List.Columns(CVAL).Caption = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.ECVal)
		List.Columns(CVALTRANS).Caption = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.ECValTrans)

		cmdOK.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.EcmdOK)
		cmdCancel.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.EcmdCancel)
		cmdPrint.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmTranslation, EfrmTranslation.EcmdPrint)
	End Sub
	
	'UPGRADE_WARNING: Event cmdPrint.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		' The wait cursor is shown while the translation manager prints the current translation,
		' then the default cursor is restored.
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		GGlobal.MTranslation.PrintReport(Translation)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	'UPGRADE_WARNING: Event cmdSelectRefInfo.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  cmdSelectRefInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectRefInfo.Click
        Dim AlphaDialog As frmRefInfoList
        Dim AlphaRefInfos As New GCollectionGRefInfo

        AlphaDialog = New frmRefInfoList

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Loads the reference items that can be translated into the collection that the dialog
        ' will list.
        GGlobal.MRefInfo.GetListForTranslation(AlphaRefInfos)

        AlphaDialog.AlphaRefInfos = AlphaRefInfos
        ' The dialog receives this form's RefInfo, and the label below is read back from RefInfo
        ' once the dialog has closed and been disposed.
        AlphaDialog.RefInfo = RefInfo
        AlphaDialog.ShowDialog()
        AlphaDialog.Dispose()

        ' Setting the text fires txtRefInfo_TextChanged, which rebuilds the grid for the chosen
        ' item.
        txtRefInfo.Text = RefInfo.Label

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	'UPGRADE_WARNING: Event cmdCancel.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Closing goes through frmTranslation_Closing, which asks for confirmation if anything was
		' modified.
		Me.Close()
	End Sub
	
	'UPGRADE_WARNING: Event cmdOK.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Success As Boolean
        Dim k As Short
        Dim TranslationItem As GTranslationItem

		' Commits the cell still being edited in the grid, so it is included when the rows are
		' read below.
		List.Update()

        ' Every write below runs in one database transaction. Each step runs only while Success is
        ' still True, and the final Success is passed to EndTransaction, so the first failing step
        ' decides how the transaction ends.
        Success = GGlobal.MDB.BeginTransaction()

		If Success Then
			' For a new translation the company, reference item, code and label all come from the
			' form. In edit mode only the label is written back.
			If GCreate Then
				Translation.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
                Translation.RefInfo_Code = RefInfo.Code
				Translation.Code.Value = mskCode.Text
				Translation.Label.Value = txtLabel.Text
				Success = Translation.AddNew(False)
			Else
				Translation.Label.Value = txtLabel.Text
				Success = Translation.Update(False)
			End If
		End If

		If Success Then
			' Items are replaced rather than compared: every stored item of this translation is
			' deleted, then the grid rows are inserted again.
			Success = GGlobal.MTranslationItem.DeleteAllItemFromTranslation(Translation, False)
		End If

		If Success Then
			' Only rows whose translation cell is neither DBNull nor empty become items, so
			' clearing a translation in the grid removes it from the table. The stored key is the
			' CVALBOUND column, not the displayed CVAL text. Example: for boolean rows keyed 0 and
			' 1 where only row 1 has text, one item with Val 1 is inserted.
			For k = 0 To CShort(nbList - 1)
                ' AndAlso stops before the string comparison when the cell holds DBNull.
                If Not IsDBNull(XTab.Value(k, CVALTRANS)) AndAlso XTab.Value(k, CVALTRANS) <> "" Then
                    TranslationItem = New GTranslationItem
                    TranslationItem.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
                    TranslationItem.Translation_Code.Value = Translation.Code.Value
                    TranslationItem.Val.Value = XTab.Value(k, CVALBOUND)
                    ' VBToCrlf converts the grid text for storage, and loadGridValTrans applies
                    ' CrlfToVB when reading it back, so the two conversions must stay paired.
                    TranslationItem.ValTrans.Value = GGlobal.VBToCrlf(XTab.Value(k, CVALTRANS))

                    Success = GGlobal.MTranslationItem.AddNew(TranslationItem, False)
                    ' The first failed insert stops the loop and leaves Success False for
                    ' EndTransaction.
                    If Not Success Then
                        Exit For
                    End If
                End If
            Next
		End If

		GGlobal.MDB.EndTransaction(Success)


        ' On success Modify is cleared before Close, so the closing handler does not ask for
        ' confirmation. On failure the form stays open and the error is shown.
        If Success Then
            Modify = False
            Me.Close()
        Else
            GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
        End If
    End Sub
	
	'UPGRADE_WARNING: Event frmTranslation.Load may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  frmTranslation_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Find As Boolean

        ' Start from a new reference item. The next statement sets GCreate from whether
        ' Translation has a code yet.
        RefInfo = New GRefInfo
		'UPGRADE_WARNING: Couldn't resolve default property of object Translation.Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		GCreate = (Translation.Code.Value = "")

        ' The update right is read once on load; UpdateContext and InitGrid both use it.
        AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")

		nbList = 0


        ' Find reports whether Translation.RefInfo_Code names a known reference item. When it
        ' does, the item's label is taken from the message store, not from the lookup.
        Find = RefInfo.Find(Translation.RefInfo_Code)

		If Find Then
            RefInfo.Label = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDRefInfo, Translation.RefInfo_Code)

			' Showing the label fires txtRefInfo_TextChanged, which runs LoadGridVal and fills
			' XTab and nbList. That must happen before loadGridValTrans below, which reads those
			' rows.
			txtRefInfo.Text = RefInfo.Label
            ' Once a translation has a known reference item, the item can no longer be changed
            ' here; this also blocks the double-click shortcut.
            setRefInfoEnabled(False)
        Else
            ' With no known item the code falls back to the separator, but txtRefInfo stays empty.
            ' No rows are loaded, nbList stays 0, and OK stays disabled until an item is picked
            ' through the dialog.
            RefInfo.Code = GDeclaration.ERefInfoCode.ERISeparator
        End If
		
		' Create mode shows the editable code box. Edit mode shows the code as a fixed label and
		' loads the stored label and translations.
		If GCreate Then
			lblCodeValue.Visible = False
		Else
			mskCode.Visible = False
			'UPGRADE_WARNING: Couldn't resolve default property of object Translation.Code. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			lblCodeValue.Text = Translation.Code.Value
			'UPGRADE_WARNING: Couldn't resolve default property of object Translation.Label. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			txtLabel.Text = Translation.Label.Value
			' Fills the translation column of the rows built through txtRefInfo_TextChanged above.
			' The label set just before this replaces any label that handler copied from the
			' reference item.
			loadGridValTrans()
		End If
		
		' Grid layout and captions are applied after any rows were bound above.
		Call InitGrid()
		Call LoadMessage()
		
		Call UpdateContext()
		
        ' The size reached after load becomes the minimum, so the form can grow but cannot shrink
        ' below it.
        Me.MinimumSize = Me.Size
		' The text assignments above fired change handlers that set Modify. Clearing it here means
		' a form that is only opened and closed asks nothing.
		Modify = False
	End Sub

	''' <summary>
	''' Enables or disables both ways of choosing the reference item together: the text box and the
	''' selection button.
	''' </summary>
	Private Sub setRefInfoEnabled(ByRef Enabled_Renamed As Boolean)
		txtRefInfo.Enabled = Enabled_Renamed
		cmdSelectRefInfo.Enabled = Enabled_Renamed
	End Sub
	''' <summary>
	''' Recomputes which controls are usable. OK needs a code in create mode, a non-empty label, at
	''' least one grid row, and the update right. VB's And evaluates both sides, so IsFieldValid is
	''' called for all three labels even after one check fails.
	''' </summary>
	Private Sub UpdateContext()
        Dim AllOk As Boolean
        AllOk = True

		AllOk = AllOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
		AllOk = AllOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (txtLabel.Text = ""), lblLabel)
		AllOk = AllOk And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (nbList <= 0), lblRefInfo)
		cmdOK.Enabled = AllOk And AllowUpd

		' Printing is available only for a translation opened with an existing code.
		cmdPrint.Enabled = Not GCreate

		txtLabel.Enabled = AllowUpd
		List.Enabled = AllowUpd

	End Sub
	''' <summary>
	''' Column 2 is the translation column (CVALTRANS) and cannot be resized. The displayed-value
	''' column is read-only and skipped by focus; it is grey when updates are allowed and drawn in
	''' the system control colour otherwise. Only the translation column accepts edits.
	''' </summary>
	Private Sub InitGrid()
		List.Splits(0).DisplayColumns(2).AllowSizing = False

		List.Splits(0).DisplayColumns(CVAL).Style.BackColor = CType(IIf(AllowUpd, UpgradeSupport.GUIGUIGlobal_definst.GU.GGrey, System.Drawing.SystemColors.Control), System.Drawing.Color)
		List.Splits(0).DisplayColumns(CVAL).Locked = True
		List.Splits(0).DisplayColumns(CVAL).AllowFocus = False

		List.Splits(0).DisplayColumns(CVALTRANS).Locked = False
	End Sub
	''' <summary>
	''' Rebuilds XTab from scratch for the current reference item and binds it to the grid, so
	''' translations typed before a change of item are dropped. Fixed lists are filled inline,
	''' message-based and ticket-based lists row by row, and most other items from one SQL query
	''' whose SCode and SLabel columns become the key and the display text. j is the next row to
	''' write and starts at 0 as a fresh local.
	''' </summary>
	Private Sub LoadGridVal()
        Dim ResultSet As GBasic.GMDBResultSet
        Dim SortParamTable As Boolean
        Dim AllValues As Boolean
        Dim TranslationTable As Boolean
        Dim Translations As GBasic.GCollectionGBString
        Dim Message As GBasic.GMessage
        Dim j As Short
        Dim Querystring As String
        Dim Find As Boolean

        ResultSet = Nothing

        Message = New GBasic.GMessage
		SortParamTable = False
		TranslationTable = False
		AllValues = False

		XTab = New GUI.GXArray
		nbList = 0
		
        ' Sign and boolean data types use two fixed rows whatever the item's code is, and bind at
        ' once without the wait cursor.
        Select Case RefInfo.DataType
            Case GDeclaration.EDataType.EDTSign
				nbList = 2
				XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                XTab.Value(0, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, GDeclaration.EAccSystem.ESTSignP)
				' Only the keys + and - are stored; the displayed text comes from the message
				' store.
				XTab.Value(0, CVALBOUND) = "+"
                XTab.Value(1, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, GDeclaration.EAccSystem.ESTSignN)
				XTab.Value(1, CVALBOUND) = "-"
				XTab.BindToGrid(List)
            Case GDeclaration.EDataType.EDTBoolean
				nbList = 2
				XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                XTab.Value(0, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDBooleanValue, GDeclaration.EBooleanValue.EBVNo)
                ' Boolean keys are stored as 0 and 1.
                XTab.Value(0, CVALBOUND) = "0"
                XTab.Value(1, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDBooleanValue, GDeclaration.EBooleanValue.EBVYes)
                XTab.Value(1, CVALBOUND) = "1"
				XTab.BindToGrid(List)
			Case Else
				Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                ' Every other data type is chosen by the reference item's code.
                Select Case RefInfo.Code
                    ' Each card type message adds one row. XTab is resized by one row before the
                    ' new last row, nbList - 1, is written.
                    Case GDeclaration.ERefInfoCode.ERI_BH_ContractType
                        'Find all Tab function
                        Find = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindFirstMessage(GData.GDeclaration.EGDDomain.EGDDCardType, Message)
                        While Find
                            nbList = nbList + 1

                            XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                            XTab.Value(nbList - 1, CVALBOUND) = Message.Code
                            XTab.Value(nbList - 1, CVAL) = Message.Message

                            Find = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.FindNextMessage(Message)
                        End While
                    Case GDeclaration.ERefInfoCode.ERI_OperationType
                        'Find all line
                        Find = GGlobal.MMessage.FindFirstMessage(GDeclaration.EGGEXPDomain.EGGEXPDSaleOperationType, Message)
                        While Find
                            nbList = nbList + 1

                            XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                            XTab.Value(nbList - 1, CVALBOUND) = Message.Code
                            XTab.Value(nbList - 1, CVAL) = Message.Message

                            Find = GGlobal.MMessage.FindNextMessage(Message)
                        End While
                    ' Every ticket expands into one row per unit, from MinUnit to MaxUnit.
                    ' Example: ticket T1 with units 1 to 3 gives keys T101, T102 and T103, each
                    ' displayed as the key, a space and the trimmed label. A ticket whose MinUnit
                    ' exceeds MaxUnit adds no rows.
                    Case GDeclaration.ERefInfoCode.ERI_Ticket_FullCode
                        'PS_Ticket
                        Querystring = "SELECT lTrim(rtrim(Code)) as TCode,MinUnit,MaxUnit,ltrim(rtrim(label)) as TLabel"
                        Querystring = Querystring & " FROM Ticket"
                        ' VBtoSQLEgal supplies the comparison and the company code after the
                        ' column name, so only tickets of the current company are read.
                        Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                        Querystring = Querystring & " ORDER BY Code, MinUnit"

                        Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                        ' The count returned by the query is a count of tickets, not units, so it
                        ' is discarded and rows are counted as they are generated.
                        nbList = 0
                        Do While Not ResultSet.EOF
                            Dim MinUnit, MaxUnit As Short

                            MinUnit = CShort(ResultSet.rdoColumns("MinUnit").Value)
                            MaxUnit = CShort(ResultSet.rdoColumns("MaxUnit").Value)
                            Do While MinUnit <= MaxUnit
                                nbList = nbList + 1

                                XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                                ' Rows are written at j while the resize uses nbList; both grow by
                                ' one per unit, so they stay in step. The two-digit format turns
                                ' unit 5 into 05.
                                XTab.Value(j, CVALBOUND) = ResultSet.rdoColumns("TCode").Value & VB6.Format(MinUnit, "00")
                                XTab.Value(j, CVAL) = ResultSet.rdoColumns("TCode").Value & VB6.Format(MinUnit, "00") & " " & Trim(ResultSet.rdoColumns("TLabel").Value)
                                j = j + 1

                                MinUnit = MinUnit + 1
                            Loop

                            ResultSet.MoveNext()
                        Loop

                        SortParamTable = True
                    ' Same unit expansion, keyed by unit code, but one unit can appear under
                    ' several tickets, so the Translations collection remembers the keys already
                    ' added. Example: unit H on tickets covering 1-2 and 2-3 yields H01, H02 and
                    ' H03, with H02 added once.
                    Case GDeclaration.ERefInfoCode.ERIDuration
                        'PS_Unit
                        Querystring = "SELECT rtrim(Unit_Code) as TCode,T.MinUnit,MaxUnit,ltrim(rtrim(U.Label)) as TLabel"
                        Querystring = Querystring & " FROM Ticket as T, Unit as U"
                        Querystring = Querystring & " WHERE T.CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                        Querystring = Querystring & " AND T.CompanyCode=U.CompanyCode"
                        Querystring = Querystring & " AND Unit_Code=U.Code"
                        Querystring = Querystring & " AND Unit_CompanyCode=U.CompanyCode"
                        Querystring = Querystring & " ORDER BY Unit_Code, T.MinUnit"

                        Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                        Translations = New GBasic.GCollectionGBString
                        nbList = 0
                        Do While Not ResultSet.EOF
                            Dim MinUnit, MaxUnit As Short

                            MinUnit = CShort(ResultSet.rdoColumns("MinUnit").Value)
                            MaxUnit = CShort(ResultSet.rdoColumns("MaxUnit").Value)
                            Do While MinUnit <= MaxUnit
                                Dim Polish As New GBasic.GBString

                                Polish.Value = ResultSet.rdoColumns("TCode").Value & VB6.Format(MinUnit, "00")
                                If Not Translations.ExistItem(Polish.Value) Then
                                    nbList = nbList + 1

                                    XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                                    XTab.Value(j, CVALBOUND) = ResultSet.rdoColumns("TCode").Value & VB6.Format(MinUnit, "00")
                                    XTab.Value(j, CVAL) = ResultSet.rdoColumns("TCode").Value & VB6.Format(MinUnit, "00") & " " & Trim(ResultSet.rdoColumns("TLabel").Value)
                                    Translations.Add(Polish, Polish.Value, Nothing, Nothing)

                                    j = j + 1
                                End If

                                MinUnit = MinUnit + 1
                            Loop

                            ResultSet.MoveNext()
                        Loop

                        SortParamTable = True
                    ' Separator items have a single row keyed SEP. This is also the code used when
                    ' the translation's reference item is not found.
                    Case GDeclaration.ERefInfoCode.ERISeparator
                        nbList = 1
                        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                        XTab.Value(0, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, GDeclaration.EAccSystem.ESTSepVal)
                        XTab.Value(0, CVALBOUND) = "SEP"
                    Case Else
                        ' The remaining items read their rows from a query, and the flags set by
                        ' each case drive the tail below. AllValues appends a * row,
                        ' SortParamTable appends a <DEFAULT> row, and TranslationTable merges in
                        ' stored items that match no row.
                        Select Case RefInfo.Code
                            ' Countries come from the info list named in the configuration.
                            ' Without that setting no query runs and Find stays False.
                            Case GDeclaration.ERefInfoCode.ERI_Client_Country
                                'PS_Country
                                If Not String.IsNullOrEmpty(UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCountry.Value) Then
                                    'Find all Country
                                    Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) as SLabel"
                                    Querystring = Querystring & " FROM InfoListItem"
                                    Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                    Querystring = Querystring & " AND InfoList_Code" & UpgradeSupport.DallaBexGGCGlobal_definst.GGC.CConfig.InfoListCountry.VBtoSQLEgal()
                                    Querystring = Querystring & " ORDER BY Code"

                                    Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                                    AllValues = True
                                Else
                                    Find = False
                                End If
                                SortParamTable = True
                            ' This query form returns no count, so the row count is built from two
                            ' counting queries: the number of payment codes plus the number of
                            ' credit codes whose two-character prefix is not already a payment
                            ' prefix. Each code is cut to its first two characters, which serve as
                            ' both key and display text.
                            Case GDeclaration.ERefInfoCode.ERI_IP_Code
                                'PS_PaymentCode
                                Querystring = "SELECT count(IPaymentCode) as nbr FROM Config"

                                Find = UpgradeSupport.GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Querystring, ResultSet)

                                If Find Then
                                    nbList = ResultSet.rdoColumns("nbr").Value

                                    Querystring = "SELECT count(ICreditCode) as nbr"
                                    Querystring = Querystring & " FROM Config WHERE left(ICreditCode,2) NOT IN("
                                    Querystring = Querystring & "SELECT left(IPaymentCode,2) FROM Config)"

                                    Find = UpgradeSupport.GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Querystring, ResultSet)
                                End If

                                If Find Then
                                    nbList = nbList + ResultSet.rdoColumns("nbr").Value

                                    Querystring = "SELECT left(IPaymentCode,2) as SCode, left(IPaymentCode,2) as SLabel"
                                    Querystring = Querystring & " FROM Config"
                                    Querystring = Querystring & " UNION "
                                    Querystring = Querystring & "SELECT left(ICreditCode,2) as SCode, left(ICreditCode,2) as SLabel"
                                    Querystring = Querystring & " FROM Config"

                                    Find = UpgradeSupport.GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Querystring, ResultSet)
                                End If

                                ' Stored translation items whose key is not among these prefixes
                                ' are appended afterwards by LoadUserValues.
                                TranslationTable = True
                            ' Same scheme as the payment codes, using invoice codes from Config
                            ' plus group invoice codes from GroupConfig whose prefix is not
                            ' already in Config.
                            Case GDeclaration.ERefInfoCode.ERI_I_Code
                                'PS_InvoiceCode
                                Querystring = "SELECT count(IInvoiceCode) as nbr FROM Config"

                                Find = UpgradeSupport.GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Querystring, ResultSet)

                                If Find Then
                                    nbList = ResultSet.rdoColumns("nbr").Value

                                    Querystring = "SELECT count(InvoiceCode) as nbr"
                                    Querystring = Querystring & " FROM GroupConfig"
                                    Querystring = Querystring & " WHERE Left(InvoiceCode,2) NOT IN"
                                    Querystring = Querystring & "(SELECT left(IInvoiceCode,2) FROM Config)"

                                    Find = UpgradeSupport.GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Querystring, ResultSet)
                                End If

                                If Find Then
                                    nbList = nbList + ResultSet.rdoColumns("nbr").Value

                                    Querystring = "SELECT left(IInvoiceCode,2) as SCode, left(IInvoiceCode,2) as SLabel"
                                    Querystring = Querystring & " FROM Config"
                                    Querystring = Querystring & " UNION "
                                    Querystring = Querystring & " SELECT Left(InvoiceCode,2) as SCode, Left(InvoiceCode,2) as SLabel"
                                    Querystring = Querystring & " FROM GroupConfig"

                                    Find = UpgradeSupport.GInvoicingGIGlobal_definst.GI.ExecuteQueryWithResultNoNbr(Querystring, ResultSet)
                                End If

                                TranslationTable = True
                            Case GDeclaration.ERefInfoCode.ERIPriceGroupCode
                                'PS_PriceGroup
                                Querystring = "SELECT LTRIM(rtrim(Code)) AS SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) AS SLabel"
                                Querystring = Querystring & " FROM PriceGroup"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                ' VBtoSQLDiff supplies an inequality after the column name, so the
                                ' reserved price group is left out.
                                Querystring = Querystring & " AND Code" & UpgradeSupport.GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff()
                                Querystring = Querystring & " ORDER BY Code"

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERIUnit
                                'PS_Unit
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) as SLabel"
                                Querystring = Querystring & " FROM Unit"
                                Querystring = Querystring & " ORDER BY Code"

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERI_Client_Type
                                'PS_Religion
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) as SLabel"
                                Querystring = Querystring & " FROM InfoListItem"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " AND InfoList_Code" & New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysClientType).Code).VBtoSQLEgal()
                                Querystring = Querystring & " ORDER BY Code"

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERICustomerType
                                'PS_CustomerCategory
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) as SLabel"
                                Querystring = Querystring & " FROM CustomerType"
                                Querystring = Querystring & " ORDER BY Code"
                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERIProductType
                                'PS_Civil
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) as SLabel"
                                Querystring = Querystring & " FROM ProductType"
                                Querystring = Querystring & " ORDER BY Code"
                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERICompanyCode
                                'PS_Company
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Name)) as SLabel"
                                Querystring = Querystring & " FROM Company"
                                Querystring = Querystring & " ORDER BY Code"
                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                            Case GDeclaration.ERefInfoCode.ERI_Currency_Code
                                'PS_Currency
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Label)) as SLabel"
                                Querystring = Querystring & " FROM TCurrency "
                                Querystring = Querystring & " ORDER BY Code"
                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                            Case GDeclaration.ERefInfoCode.ERI_CC_Code
                                'PS_AOContr
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Name)) as SLabel"
                                Querystring = Querystring & " FROM ContractCustomer"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " ORDER BY Code"
                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                            Case GDeclaration.ERefInfoCode.ERIUserCode
                                'PS_Cashier
                                Querystring = "SELECT ltrim(rtrim(Code)) as SCode,ltrim(rtrim(Code))+' '+ltrim(rtrim(Name)) as SLabel"
                                Querystring = Querystring & " FROM Cashier"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " ORDER BY Code"
                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                            ' Distinct rates serve as both key and display text, and this case
                            ' adds no default row.
                            Case GDeclaration.ERefInfoCode.ERITaxRate, GDeclaration.ERefInfoCode.ERI_ID_TaxRate
                                'PS_TaxPeriod
                                Querystring = "SELECT DISTINCT Rate as SCode, Rate as SLabel"
                                Querystring = Querystring & " FROM TaxPeriod"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                            Case GDeclaration.ERefInfoCode.ERITicketAccGroup_Code
                                'PS_AccountingGroup
                                Querystring = "SELECT Code as SCode, ltrim(rtrim(Code))+' '+Label as SLabel"
                                Querystring = Querystring & " FROM TGroup as TG"
                                Querystring = Querystring & " WHERE TG.CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " AND TG.GroupType_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCCOMPT).VBtoSQLEgal()

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)

                                ' Two extra rows are reserved for the fixed system accounts
                                ' written after the query rows.
                                nbList = nbList + 2

                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERIInvoicingGroup_Code
                                'PS_PaymentLabelGroup
                                Querystring = "SELECT Code as SCode, ltrim(rtrim(Code))+' '+Label as SLabel"
                                Querystring = Querystring & " FROM TGroup as TG"
                                Querystring = Querystring & " WHERE TG.CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " AND TG.GroupType_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal()

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERITicketTypeGroup_Code
                                'PS_SupplierLabelGroup
                                Querystring = "SELECT Code as SCode, ltrim(rtrim(Code))+' '+Label as SLabel"
                                Querystring = Querystring & " FROM TGroup as TG"
                                Querystring = Querystring & " WHERE TG.CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " AND TG.GroupType_Code" & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTYPE).VBtoSQLEgal()

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERI_PaymentType_Code, GDeclaration.ERefInfoCode.ERI_PaymentType_Code
                                'PS_PaymentType
                                Querystring = "SELECT Code as SCode, ltrim(rtrim(Code))+' '+Label as SLabel"
                                Querystring = Querystring & " FROM PaymentType"
                                Querystring = Querystring & " ORDER BY Code"

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERICashDeskModel_Code
                                'PS_CashDeskModel
                                Querystring = "SELECT Code as SCode, ltrim(rtrim(Code))+' '+Label as SLabel"
                                Querystring = Querystring & " FROM CashDeskModel"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " ORDER BY Code"

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERICashDesk_Code
                                'PS_CashDesk
                                Querystring = "SELECT Code as SCode, ltrim(rtrim(Code))+' '+Label as SLabel"
                                Querystring = Querystring & " FROM CashDesk"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " ORDER BY Code"

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                                SortParamTable = True
                            Case GDeclaration.ERefInfoCode.ERI_CC_Nationality
                                'PS_BankInfoList
                                Querystring = "SELECT Code as SCode, ltrim(rtrim(Code))+' '+Label as SLabel"
                                Querystring = Querystring & " FROM InfoListItem"
                                Querystring = Querystring & " WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal()
                                Querystring = Querystring & " AND InfoList_Code" & New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysNationality).Code).VBtoSQLEgal()
                                Querystring = Querystring & " ORDER BY Code"

                                Find = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Querystring, ResultSet, nbList)
                                SortParamTable = True
                            ' An item with no known source of values gets an empty array and
                            ' leaves without binding it to the grid.
                            Case Else
                                nbList = 0

                                XTab.Redim(0, -1, 0, NBCOL - 1)

                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                Exit Sub
                        End Select

                        ' Extra rows are counted before the single resize below. Example: five
                        ' countries give 5 + 1 (*) + 1 (<DEFAULT>) = 7 rows, written as rows 0-4,
                        ' then 5 and 6.
                        If AllValues Then
                            nbList = nbList + 1
                        End If

                        If SortParamTable Then
                            nbList = nbList + 1
                        End If

                        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                        If Find Then
                            Do While Not ResultSet.EOF
                                ' Key and display text are trimmed again here, which also covers
                                ' queries that return untrimmed codes.
                                XTab.Value(j, CVALBOUND) = Trim(ResultSet.rdoColumns("SCode").Value)
                                XTab.Value(j, CVAL) = Trim(ResultSet.rdoColumns("SLabel").Value)
                                j = j + 1

                                ResultSet.MoveNext()
                            Loop

                            If AllValues Then
                                XTab.Value(j, CVALBOUND) = "*"
                                XTab.Value(j, CVAL) = "*"
                                j = j + 1
                            End If

                            If SortParamTable Then
                                XTab.Value(j, CVALBOUND) = "<DEFAULT>"
                                XTab.Value(j, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, GDeclaration.EAccSystem.ESTDefaultValue)
                                j = j + 1
                            End If
                        End If

                        ' For the accounting group, the two rows reserved earlier hold the
                        ' commission and bed system accounts after <DEFAULT>. Example: 4 groups
                        ' give 4 + 2 + 1 = 7 rows: groups at 0-3, <DEFAULT> at 4, SYS_ACC_COM at 5
                        ' and SYS_ACC_BED at 6.
                        If RefInfo.Code = GDeclaration.ERefInfoCode.ERITicketAccGroup_Code Then
                            XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
                            XTab.Value(j, CVALBOUND) = "SYS_ACC_COM"
                            XTab.Value(j, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, GDeclaration.EAccSystem.ESTComm)
                            j = j + 1
                            XTab.Value(j, CVALBOUND) = "SYS_ACC_BED"
                            XTab.Value(j, CVAL) = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDSpecialTranslation, GDeclaration.EAccSystem.ESTBed)
                        End If

                        If TranslationTable Then
                            LoadUserValues()
                        End If
                End Select

                ' The message, ticket and query lists are bound here; the sign and boolean cases
                ' bound their own arrays above.
                XTab.BindToGrid(List)
                Me.Cursor = System.Windows.Forms.Cursors.Default
        End Select
	End Sub
	''' <summary>
	''' Copies stored translations into the rows built by LoadGridVal, matching on the CVALBOUND
	''' key. Translate reports whether a translation exists for a key and returns it through
	''' TempValTrans, and rows without one keep an empty cell. It is called only for existing
	''' translations, after the grid has been filled.
	''' </summary>
	Private Sub loadGridValTrans()
        Dim TempValTrans As String
        Dim Find As Boolean
        Dim k As Short

        TempValTrans = ""

        For k = 0 To CShort(nbList - 1)
            'UPGRADE_WARNING: Couldn't resolve default property of object Translation.Translate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Find = Translation.Translate(XTab.Value(k, CVALBOUND), TempValTrans, False)
            ' TempValTrans is used only when the lookup succeeded, so a value left from an earlier
            ' row never reaches another row.
            If Find Then
                'UPGRADE_WARNING: Couldn't resolve default property of object XTab(k, CVALTRANS). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                XTab.Value(k, CVALTRANS) = GGlobal.CrlfToVB(TempValTrans)
            End If
        Next k
    End Sub
    ''' <summary>
    ''' Appends stored translation items whose key matches no row built from the queries, so values
    ''' missing from the source stay visible and editable. An appended row uses the key as display
    ''' text and carries its stored translation. Example: rows A, B and C with stored items A and X
    ''' give a fourth row for X and nbList 4.
    ''' </summary>
    Private Sub LoadUserValues()
        Dim nbListTmp As Integer
        Dim i, j As Short
        Dim Find As Boolean

        nbListTmp = nbList
        ' Items are loaded from the database only when they have not been loaded yet.
        If Translation.ItemList Is Nothing Then
            Translation.FindAllItem()
        End If

        ' ItemList is indexed from 1. Only the nbList rows present before this call are searched,
        ' and new rows are counted in nbListTmp.
        For i = 1 To Translation.ItemList.Count
            Find = False
            For j = 0 To CShort(nbList - 1)
                If Translation.ItemList.Item(i).Val.Value = XTab.Value(j, CVALBOUND) Then
                    Find = True
                    Exit For
                End If
            Next

            If Not Find Then
                nbListTmp = nbListTmp + 1
                XTab.Redim(0, nbListTmp - 1, 0, NBCOL - 1)
                XTab.Value(nbListTmp - 1, CVALBOUND) = Translation.ItemList.Item(i).Val.Value
                XTab.Value(nbListTmp - 1, CVAL) = Translation.ItemList.Item(i).Val.Value
                XTab.Value(nbListTmp - 1, CVALTRANS) = Translation.ItemList.Item(i).ValTrans.Value
            End If
        Next

        ' nbList is updated only after the loop, so the search range stays fixed while rows are
        ' appended.
        nbList = nbListTmp
    End Sub
	
	'UPGRADE_WARNING: Event List.AfterUpdate may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  List_AfterUpdate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List.AfterUpdate
		' Any committed grid edit counts as a change for the closing prompt.
		Modify = True
	End Sub
	
	'UPGRADE_WARNING: Event mskCode.Change may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
		' Rechecks the code requirement, so the OK button follows what is typed.
		Call UpdateContext()
		Modify = True
	End Sub
	
	'UPGRADE_WARNING: Event txtLabel.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
		Call UpdateContext()
		Modify = True
	End Sub
	
	'UPGRADE_WARNING: Event txtRefInfo.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  txtRefInfo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.TextChanged
        ' An empty label is pre-filled with the reference item's name; a label already entered is
        ' kept.
        If txtLabel.Text = "" Then
            txtLabel.Text = txtRefInfo.Text
        End If

        ' Rebuilds the grid for the new item, so the following UpdateContext sees the new row
        ' count.
        Call LoadGridVal()

        Call UpdateContext()
		Modify = True
	End Sub
	
	'UPGRADE_WARNING: Event txtRefInfo.DoubleClick may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub  txtRefInfo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.DoubleClick
		' Double-click opens the same selection dialog, but only while selection is enabled, so
		' not for an existing translation with a known item.
		If cmdSelectRefInfo.Enabled Then
			Call cmdSelectRefInfo_Click(cmdSelectRefInfo, New System.EventArgs())
		End If
	End Sub
	
	''' <summary>
	''' Runs on every close, including after a successful OK and after Cancel. With unsaved changes
	''' the user is asked, and a No answer cancels the close. Otherwise the translation, reference
	''' item and array references are cleared, so the caller cannot read Translation back through
	''' the form once it has closed.
	''' </summary>
	Private Sub frmTranslation_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		If Modify Then
			If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If

		On Error Resume Next
		RefInfo = Nothing
		Translation = Nothing
		XTab = Nothing
	End Sub
End Class
