''' <summary>
''' Edits the settings of one export column held in ColExp. On load it copies the ColExp fields into
''' the controls, and the OK button copies them back. Every change handler sets Modify, which drives
''' a confirmation prompt when the form closes. UpdateContext recomputes which controls are visible
''' and enabled from three inputs: the selected RefInfo, whether the late function is the sign
''' function, and the worker obtained for TypeExp. The caller must set ColExp and TypeExp before the
''' form loads, because Load reads both.
''' </summary>
Friend Class frmColExp
	Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Column being edited. Closing sets this field to Nothing, so a caller needs its own reference
  ''' to the object to read the results after the form closes.
  ''' </summary>
  Public ColExp As GColExp
  ''' <summary>
  ''' Export type that selects the worker and filters the reference list offered by
  ''' cmdSelectRefInfo_Click.
  ''' </summary>
  Public TypeExp As GDeclaration.EExportType

  ''' <summary>
  ''' Set by every change handler. Load clears it at its end because assigning the controls fires
  ''' those same handlers. OK also clears it so that Closing does not prompt.
  ''' </summary>
  Private Modify As Boolean
  ''' <summary>
  ''' True when the loaded column has an empty CompanyCode. In that case OK writes the controls back
  ''' even if nothing was edited.
  ''' </summary>
  Private GCreate As Boolean

  ''' <summary>
  ''' Owned by the form and handed to the reference list dialog. The selection is read back from
  ''' this same object, and OK stores it into ColExp.
  ''' </summary>
  Dim RefInfo As New GRefInfo

  ''' <summary>
  ''' True when the late function is ELFSign. It then switches the translation filter from
  ''' RefInfo.Code to ERISign and keeps the translation picker shown.
  ''' </summary>
  Private IsLateFunctionSign As Boolean
  ''' <summary>
  ''' Filled in Load before the first UpdateContext call. UpdateContext calls it, so UpdateContext
  ''' cannot run earlier.
  ''' </summary>
  Private worker As GWTInterface

	''' <summary>
	''' Message indexes within the frmColExp message domain. Each value must match the stored
	''' message with that number.
	''' </summary>
	Private Enum EfrmBatchList
		ETitle = 0
		EcmdOK = 1
		EcmdCancel = 2
		ElblRefInfo = 3
		ElblOperation = 4
		ElblTranslation = 5
		ElblValue = 6
		EchkAllowEmpty = 7
		EchkAllowZero = 8
		ElblNumCounter = 9
		ElblSizeMin = 10
		ElblSizeMax = 11
		ElblFormat = 12
		EchkVisible = 13
		ElblSort = 14
		ElblComment = 15
		EchkBalancing = 16
	End Enum
	
	''' <summary>
	''' Takes every caption from the message store. The title adds the column's order number, for
	''' example "&lt;title&gt; n°3".
	''' </summary>
	Private Sub LoadMessage()

    Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ETitle) & " n°" & ColExp.NumOrder

    cmdOK.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.EcmdOK)
    cmdCancel.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.EcmdCancel)

    lblRefInfo.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblRefInfo)
    lblOperation.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblOperation)
    lblTranslation.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblTranslation)
    lblValue.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblValue)
    lblSizeMin.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblSizeMin)
    lblSizeMax.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblSizeMax)
    lblFormat.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblFormat)
    lblSort.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblSort)
    lblComment.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblComment)

    chkVisible.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.EchkVisible)
    chkAllowEmpty.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.EchkAllowEmpty)
    chkAllowZero.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.EchkAllowZero)
    lblNumCounter.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.ElblNumCounter)
    chkBalancingGroup.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDfrmColExp, EfrmBatchList.EchkBalancing)

	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Close()
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

    ' Writes back only when something changed or the column is new. Otherwise ColExp stays
    ' untouched, and Modified keeps the False set in Load.
    If Modify = True Or GCreate = True Then

      ColExp.Modified = True

      ' Stamping the current company code makes CompanyCode non-empty, so the next load of this
      ' column will leave GCreate False.
      ColExp.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
      ' VBToCrlf reverses the CrlfToVB conversion applied in Load.
      ColExp.Val.Value = GGlobal.VBToCrlf((mskValue.Text))
      ColExp.RefInfo_Code = RefInfo.Code
      ColExp.Translation_Code.Value = GSelTranslation.Code
      ColExp.Visible.Value = (chkVisible.CheckState = System.Windows.Forms.CheckState.Checked)

      ' An empty combo maps to the None member. Otherwise the bound text is converted to the enum,
      ' which works because the combo codes are the numeric enum values (see the CStr comparison
      ' in GcmbLateFunction_Change).
      ColExp.Sort = IIf(GcmbSort.BoundText = "", GDeclaration.ESort.ESNone, GcmbSort.BoundText)
      ColExp.Operation = IIf(GcmbOperation.BoundText = "", GDeclaration.EOperation.EONone, GcmbOperation.BoundText)
      ColExp.LateFunction = IIf(GcmbLateFunction.BoundText = "", GDeclaration.ELateFunction.ELFNone, GcmbLateFunction.BoundText)
      ColExp.EarlyFunction = IIf(GcmbEarlyFunction.BoundText = "", GDeclaration.EEarlyFunction.EEFNone, GcmbEarlyFunction.BoundText)

      ColExp.FormatCol.Value = txtFormatCol.Text
      ColExp.Comment.Value = txtComment.Text
      ColExp.AllowEmpty.Value = (chkAllowEmpty.CheckState = System.Windows.Forms.CheckState.Checked)
      ColExp.AllowZero.Value = (chkAllowZero.CheckState = System.Windows.Forms.CheckState.Checked)
      ColExp.BalancingGroup.Value = (chkBalancingGroup.CheckState = System.Windows.Forms.CheckState.Checked)

      ' An empty size box is stored as 0.
      ColExp.SizeMin = IIf(GnumSizeMin.Text = "", 0, GnumSizeMin.Text)
      ColExp.SizeMax = IIf(GnumSizeMax.Text = "", 0, GnumSizeMax.Text)

      ColExp.NumCounter_Code.Value = GSelNumCounter.Code
      ' Stores the form's RefInfo object itself in ColExp. Closing later clears only the form's
      ' own variable.
      ColExp.RefInfo = RefInfo
    End If
    Modify = False

    Close()

	End Sub

  ''' <summary>
  ''' Loads the references allowed for TypeExp and shows them in a list dialog. The choice is then
  ''' read from RefInfo.Label. Changing txtRefInfo fires txtRefInfo_TextChanged, which resets the
  ''' translation and, for a counter reference, the counter. Late and early functions are cleared
  ''' for non-numeric references because UpdateContext hides those combos.
  ''' </summary>
  Private Sub cmdSelectRefInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectRefInfo.Click
    Dim RefInfoList As GCollectionGRefInfo = New GCollectionGRefInfo
    Dim frmRefInfoList As frmRefInfoList = New frmRefInfoList


    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    GGlobal.MRefInfo.GetListFromTypeExp(TypeExp, RefInfoList)
    frmRefInfoList.RefInfo = RefInfo
    frmRefInfoList.AlphaRefInfos = RefInfoList
    frmRefInfoList.ShowDialog()

    txtRefInfo.Text = RefInfo.Label
    If Not RefInfo.IsNumeric Then
      GcmbLateFunction.BoundText = ""
      GcmbEarlyFunction.BoundText = ""
    End If

    UpdateContext()
    Me.Cursor = System.Windows.Forms.Cursors.Default
  End Sub


  ''' <summary>
  ''' Order matters here. The worker comes first because UpdateContext uses it, and the combos are
  ''' configured before their BoundText is set. The message captions follow, and Modify is reset
  ''' last because the assignments in between fire the change handlers.
  ''' </summary>
  Private Sub frmColExp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    GGlobal.GetWorker(TypeExp, worker)
    
    loadGcmbEarlyFunction()
    loadGcmbLateFunction()
    loadGcmbOperation()
    loadGcmbSort()

    RefInfo.Find((ColExp.RefInfo_Code))
    ' Computed before txtRefInfo is set, because the TextChanged handler reloads the translation
    ' query and that query filters on this flag.
    IsLateFunctionSign = (ColExp.LateFunction = GDeclaration.ELateFunction.ELFSign)

    ' Setting this text fires txtRefInfo_TextChanged, which clears the translation code and, for a
    ' counter reference, the counter code. Both codes are therefore restored further down, after
    ' this line.
    txtRefInfo.Text = GGlobal.MMessage.FindMessage(GDeclaration.EGGEXPDomain.EGGEXPDRefInfo, ColExp.RefInfo_Code)
    RefInfo.Label = txtRefInfo.Text

    GcmbOperation.BoundText = ColExp.Operation
    GcmbLateFunction.BoundText = ColExp.LateFunction
    GcmbEarlyFunction.BoundText = ColExp.EarlyFunction
    GcmbSort.BoundText = ColExp.Sort

    chkVisible.CheckState = IIf(ColExp.Visible.Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
    chkAllowEmpty.CheckState = IIf(ColExp.AllowEmpty.Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
    chkAllowZero.CheckState = IIf(ColExp.AllowZero.Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
    chkBalancingGroup.CheckState = IIf(ColExp.BalancingGroup.Value = True, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

    mskValue.Text = GGlobal.CrlfToVB(ColExp.Val.Value)
    GSelTranslation.Code = ColExp.Translation_Code.Value
    txtFormatCol.Text = ColExp.FormatCol.Value
    GnumSizeMax.Text = ColExp.SizeMax
    GnumSizeMin.Text = ColExp.SizeMin

    txtComment.Text = ColExp.Comment.Value
    GSelNumCounter.Code = ColExp.NumCounter_Code.Value

    LoadMessage()
    ColExp.Modified = False
    ' An empty company code marks a column that has not been saved yet.
    GCreate = (ColExp.CompanyCode.Value = "")

    UpdateContext()
    Modify = False
  End Sub


  Private Sub GcmbData_Change()
    Modify = True
  End Sub

  Private Sub GcmbEarlyFunction_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbEarlyFunction.Change
    Modify = True
  End Sub

  Private Sub GcmbOperation_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbOperation.Change
    Modify = True
  End Sub

  Private Sub GcmbLateFunction_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbLateFunction.Change
    Modify = True

    ' Empty BoundText gives False. Otherwise the flag is True only when the text equals
    ' CStr(ELFSign), the enum's numeric value.
    IsLateFunctionSign = GcmbLateFunction.BoundText <> ""
    If IsLateFunctionSign Then
      IsLateFunctionSign = (GcmbLateFunction.BoundText = CStr(GDeclaration.ELateFunction.ELFSign))
    End If

    ' Either way the translation query is rebuilt with the new filter. When the function is not
    ' sign, the code is cleared first because it was chosen from the sign translations.
    If IsLateFunctionSign Then
      loadGSelTranslation()
    Else
      GSelTranslation.Code = ""
      loadGSelTranslation()
    End If

    UpdateContext()

  End Sub


  ''' <summary>
  ''' The dialog writes the chosen code into the shared GBString. An empty value means nothing was
  ''' picked, and the current counter is kept. The query is reloaded before the code is assigned.
  ''' </summary>
  Private Sub GSelNumCounter_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelNumCounter.ButtonClick
    Dim Code As GBasic.GBString = New GBasic.GBString

    Dim frmNumCounterList As frmNumCounterList = New frmNumCounterList

    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    frmNumCounterList.CodeSelected = Code
    frmNumCounterList.GSelect = True
    frmNumCounterList.ShowDialog()

    loadGSelNumCounter()
    If Code.Value <> "" Then GSelNumCounter.Code = Trim(Code.Value)
    Me.Cursor = System.Windows.Forms.Cursors.Default
  End Sub


  ''' <summary>
  ''' Also refreshes the context, because the enabled state of OK depends on whether a counter is
  ''' chosen.
  ''' </summary>
  Private Sub GSelNumCounter_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelNumCounter.Change
    Modify = True
    UpdateContext()
  End Sub


  ''' <summary>
  ''' Works like the counter picker. The list is filtered the same way as loadGSelTranslation: by
  ''' ERISign for the sign late function, otherwise by the reference code.
  ''' </summary>
  Private Sub GSelTranslation_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelTranslation.ButtonClick
    Dim Code As GBasic.GBString = New GBasic.GBString

    Dim frmTranslationList As frmTranslationList = New frmTranslationList

    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    frmTranslationList.CodeSelected = Code
    frmTranslationList.FilterRefInfo = IIf(IsLateFunctionSign, GDeclaration.ERefInfoCode.ERISign, RefInfo.Code)
    frmTranslationList.GSelect = True
    frmTranslationList.ShowDialog()

    loadGSelTranslation()
    If Code.Value <> "" Then GSelTranslation.Code = Trim(Code.Value)
    Me.Cursor = System.Windows.Forms.Cursors.Default
  End Sub


  Private Sub GSelTranslation_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelTranslation.Change
    Modify = True
  End Sub


  ''' <summary>
  ''' Opens the selected translation of the current company. When the find fails, the global error
  ''' is shown after the cursor is restored.
  ''' </summary>
  Private Sub GSelTranslation_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelTranslation.DblClick
    Dim translation As GTranslation = New GTranslation
    Dim Code As GBasic.GBString = New GBasic.GBString
    Dim Found As Boolean

    If GSelTranslation.Code <> "" Then
      Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
      Code.Value = GSelTranslation.Code
      Found = translation.Find(GGlobal.GGEXPI.Company.Code, Code)
      If Found Then
        translation.Show()
      End If
      Me.Cursor = System.Windows.Forms.Cursors.Default
      If Not Found Then GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
    End If
  End Sub


  ''' <summary>
  ''' Same pattern as the translation double-click, applied to the selected counter.
  ''' </summary>
  Private Sub GSelNumCounter_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GSelNumCounter.DblClick
    Dim numCounter As GNumCounter = New GNumCounter
    Dim Code As GBasic.GBString = New GBasic.GBString
    Dim Found As Boolean

    If GSelNumCounter.Code <> "" Then
      Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
      Code.Value = GSelNumCounter.Code

      Found = numCounter.Find(GGlobal.GGEXPI.Company.Code, Code)
      If Found Then
        numCounter.Show(False)
      End If

      Me.Cursor = System.Windows.Forms.Cursors.Default
      If Not Found Then GUI.GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
    End If
  End Sub


  ''' <summary>
  ''' Fires for both user edits and code assignments. A default format of "#0.00" is set only when
  ''' an operation is chosen, the format is empty and the data type is numeric. The translation is
  ''' always reset because translations are filtered by reference code.
  ''' </summary>
  Private Sub txtRefInfo_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.TextChanged
    Modify = True

    If GcmbOperation.BoundText <> "" Then
      If txtFormatCol.Text = "" And RefInfo.DataType = GDeclaration.EDataType.EDTNum Then txtFormatCol.Text = "#0.00"
    End If

    GSelTranslation.Code = ""
    loadGSelTranslation()

    If RefInfo.Code = GDeclaration.ERefInfoCode.ERINumCounter Then
      GSelNumCounter.Code = ""
      loadGSelNumCounter()
    End If

  End Sub

  ''' <summary>
  ''' Reuses the selection button's handler, only while that button is enabled.
  ''' </summary>
  Private Sub txtRefInfo_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRefInfo.DoubleClick
    If cmdSelectRefInfo.Enabled Then cmdSelectRefInfo_Click(cmdSelectRefInfo, New System.EventArgs())
  End Sub

  Private Sub GcmbSort_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GcmbSort.Change
    Modify = True
  End Sub


  Private Sub chkVisible_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkVisible.CheckStateChanged
    Modify = True
  End Sub


  Private Sub GnumSizeMax_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GnumSizeMax.Change
    Modify = True
  End Sub


  Private Sub GnumSizeMin_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GnumSizeMin.Change
    Modify = True
  End Sub


  Private Sub mskValue_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    Modify = True
  End Sub


  Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
    Modify = True
  End Sub

  Private Sub txtFormatCol_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFormatCol.TextChanged
    Modify = True
  End Sub

  Private Sub chkAllowEmpty_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAllowEmpty.CheckStateChanged
    Modify = True
  End Sub

  Private Sub chkAllowZero_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAllowZero.CheckStateChanged
    Modify = True
  End Sub

  Private Sub chkBalancingGroup_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBalancingGroup.CheckStateChanged
    Modify = True
  End Sub

  Private Sub mskValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mskValue.TextChanged
    Modify = True
  End Sub

  ''' <summary>
  ''' Lists the current company's counters. Codes and labels are trimmed, and the label shows code
  ''' then label, so " A1 " with "Main" gives SCode "A1" and SLabel "A1 Main".
  ''' </summary>
  Private Sub loadGSelNumCounter()
    Dim SQLStr As String

    SQLStr = "SELECT ltrim(rtrim(Code)) as SCode, ltrim(rtrim(Code)) + ' ' + ltrim(rtrim(Label)) as SLabel"
    SQLStr = SQLStr & " FROM NumCounter WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal

    GSelNumCounter.DSN = GGlobal.GGEXPI.DSN
    GSelNumCounter.SQL = SQLStr
    GSelNumCounter.CodeField = "SCode"
    GSelNumCounter.LabelField = "SLabel"

  End Sub

  Private Sub loadGSelTranslation()
    Dim SQLStr As String

    SQLStr = "SELECT ltrim(rtrim(Code)) as SCode, ltrim(rtrim(Code)) + ' ' + ltrim(rtrim(Label)) as SLabel"
    SQLStr = SQLStr & " FROM Translation WHERE CompanyCode" & GGlobal.GGEXPI.Company.Code.VBtoSQLEgal
    ' IIf evaluates both branches and returns the sign reference code when the late function is
    ' sign.
    SQLStr = SQLStr & " AND RefInfo_Code=" & IIf(IsLateFunctionSign, GDeclaration.ERefInfoCode.ERISign, RefInfo.Code)

    GSelTranslation.DSN = GGlobal.GGEXPI.DSN
    GSelTranslation.SQL = SQLStr
    GSelTranslation.CodeField = "SCode"
    GSelTranslation.LabelField = "SLabel"
    
  End Sub

  ''' <summary>
  ''' Each combo reads its items from the message source for the given domain and current language.
  ''' The four loaders differ only in domain.
  ''' </summary>
  Private Sub loadGcmbOperation()

    GcmbOperation.DatabaseName = GGlobal.GGEXPI.MMessage.Source
    GcmbOperation.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
    GcmbOperation.Domain = GDeclaration.EGGEXPDomain.EGGEXPDOperation
  End Sub

  Private Sub loadGcmbSort()

    GcmbSort.DatabaseName = GGlobal.GGEXPI.MMessage.Source
    GcmbSort.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
    GcmbSort.Domain = GDeclaration.EGGEXPDomain.EGGEXPDSort
  End Sub

  Private Sub loadGcmbLateFunction()

    GcmbLateFunction.DatabaseName = GGlobal.GGEXPI.MMessage.Source
    GcmbLateFunction.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
    GcmbLateFunction.Domain = GDeclaration.EGGEXPDomain.EGGEXPDLateFunction
  End Sub

  Private Sub loadGcmbEarlyFunction()
    
    GcmbEarlyFunction.DatabaseName = GGlobal.GGEXPI.MMessage.Source
    GcmbEarlyFunction.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
    GcmbEarlyFunction.Domain = GDeclaration.EGGEXPDomain.EGGEXPDEarlyFunction
  End Sub

  ''' <summary>
  ''' OK is disabled only when the reference is a counter and no counter is chosen. The worker
  ''' decides per export type whether the operation, function and balancing options are offered at
  ''' all.
  ''' </summary>
  Private Sub UpdateContext()
    cmdOK.Enabled = UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (RefInfo.Code = GDeclaration.ERefInfoCode.ERINumCounter And GSelNumCounter.Code = ""), lblNumCounter)

    GSelTranslation.Enabled = RefInfo.Translatable Or IsLateFunctionSign
    GSelTranslation.Visible = RefInfo.Translatable Or IsLateFunctionSign
    lblTranslation.Visible = RefInfo.Translatable Or IsLateFunctionSign


    GcmbOperation.Visible = worker.IsOperationAllowed(TypeExp)
    mskValue.Visible = Not (RefInfo.Code = GDeclaration.ERefInfoCode.ERINumCounter)
    lblValue.Visible = Not (RefInfo.Code = GDeclaration.ERefInfoCode.ERINumCounter)
    GSelNumCounter.Visible = (RefInfo.Code = GDeclaration.ERefInfoCode.ERINumCounter)
    lblNumCounter.Visible = (RefInfo.Code = GDeclaration.ERefInfoCode.ERINumCounter)

    ' Zero, late and early functions apply only to numeric references.
    chkAllowZero.Visible = RefInfo.IsNumeric()

    GcmbLateFunction.Visible = RefInfo.IsNumeric() And worker.IsLateFunctionAllowed(TypeExp)
    GcmbEarlyFunction.Visible = RefInfo.IsNumeric() And worker.IsEarlyFunctionAllowed(TypeExp)

    chkBalancingGroup.Visible = worker.IsBalancingAllowed(TypeExp)

    ' The operation label and panel show when any of the three combos is visible.
    lblOperation.Visible = GcmbOperation.Visible Or GcmbEarlyFunction.Visible Or GcmbLateFunction.Visible
    FlowLayoutPanelOperation.Visible = GcmbOperation.Visible Or GcmbEarlyFunction.Visible Or GcmbLateFunction.Visible

  End Sub

  ''' <summary>
  ''' When there are unsaved edits, a No answer cancels the close and keeps the form open. Otherwise
  ''' the references are dropped and each data-bound control's connection is closed, with On Error
  ''' Resume Next so one failing close does not stop the rest.
  ''' </summary>
  Private Sub frmColExp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    If Modify Then
      If GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
        e.Cancel = True
        Exit Sub
      End If
    End If
    ColExp = Nothing
    RefInfo = Nothing
    On Error Resume Next
    GSelTranslation.GConnectClose()
    GSelNumCounter.GConnectClose()

    GcmbOperation.GConnectClose()
    GcmbSort.GConnectClose()
    GcmbLateFunction.GConnectClose()
    GcmbEarlyFunction.GConnectClose()

  End Sub
End Class
