' A dialog that creates a new group for the current company, optionally copied from a model group
' that the caller sets before showing it. On load it records whether a model exists, which picks
' the title and limits the group types the combo offers. Each edit of code, label or type reruns
' the check that enables OK. OK fills and adds the group, links invoicing contract items for the
' invoice group type, then opens mdiGroup with the new group and the model.
#Region "Imports"

Imports GData.GDeclaration
Imports GUI.GDeclaration

#End Region

Friend Class frmNewGroup
	Inherits System.Windows.Forms.Form

#Region "Constants"

  ''' <summary>
  ''' Message ids passed to FindMessage for the group module; ETitleCopy is implicitly 1, the rest
  ''' are set explicitly.
  ''' </summary>
  Private Enum ELabel
    ETitle = 0
    ETitleCopy
    ELFraId = 4
    ELlblType = 6
  End Enum

#End Region

	#Region "Variables Services"
	Private MyForm As New GUI.GForm
	#End Region

	#Region "Variables"
  ''' <summary>
  ''' Must be assigned before Load, since CreateFrom is derived from it there; it is also handed on
  ''' to mdiGroup.
  ''' </summary>
  Public Model As GData.GGroup
  ''' <summary>
  ''' Filled and added on OK, then passed to mdiGroup on success.
  ''' </summary>
  Private Group As New GData.GGroup
  Private CreateFrom As Boolean
	#End Region

	#Region "Events"

  Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

    ' ShowAction tells the code that opened this dialog whether to show its list again or close
    ' it.
    If GGlobal.UI.ReturnList Then
      GGlobal.ShowAction = GGlobal.EShowAction.EShowList
    Else
      GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
    End If
    Me.Close()

  End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

    Dim LError As New GUI.GErrorMessage()
    Dim lContinue As Boolean
    Dim lGroupLink As GBasic.GItemList

    lContinue = True

    '++
    '- Normal Sequence
    '--
    ' Cursor Realtime 
    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

    ' Set Fields and Update Database
    Group.CompanyCode.Value = GGlobal.UI.Company.Code.Value
    Group.Code.Value = mskCode.Text
    Group.Label.Value = mskLabel.Text
    Group.GroupType_Code.Value = GComboType.BoundText

    ' The result of AddNew gates both the invoice linking and the opening of mdiGroup; on failure
    ' GD.Error is displayed and the dialog stays open.
    lContinue = Group.AddNew(True)

    If lContinue And Group.GroupType_Code.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCInvoice).Value Then

      lGroupLink = GData.GContractCustomer.MakeItemListWithInvoicingWithGroup(GGlobal.UI.Company, True)

      For Each lItem As GBasic.GItem In lGroupLink

        ' Each item from the invoicing list is linked to the new group by its Suffix and Code.
        UpgradeSupport.GDataGDGlobal_definst.GD.AddLinkInvoiceGroup(New GBasic.GBString(lItem.Suffix), New GBasic.GBString(lItem.Code), Group, True)

      Next

    End If

    ' Cursor 
    Me.Cursor = System.Windows.Forms.Cursors.Default

    ' The cursor has already been reset, so it returns to normal on both success and failure.
    If lContinue Then
      Dim lForm As New mdiGroup()
      lForm.Group = Group
      lForm.Model = Model
      lForm.Show()
      Me.Close()
    Else
      GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
    End If

  End Sub

	Private Sub frmNewGroup_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

		UpgradeSupport.GUIGUIGlobal_definst.GU.SetFocus(Me.mskCode)

	End Sub

	Private Sub frmNewGroup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' Open Form
		MyForm.Frm = Me
		MyForm.CenterScreen()

    ' Set before LoadMessage and LoadCombo, which both read it.
    CreateFrom = (Model Is Nothing = False)

		' Initialiser les Variables
		LoadMessage()
    LoadCombo()

		' Divers
		picGroup.BackColor = System.Drawing.SystemColors.Control
    Me.MinimumSize = Me.Size

    ' Runs once at load so OK starts disabled until all three fields are filled.
    UpdateContext()

	End Sub

	Private Sub frmNewGroup_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

		' Errors from closing the combo's connection are ignored so closing always completes.
		On Error Resume Next
		GComboType.GConnectClose()

	End Sub

	#End Region

	#Region "Methods"

  Private Sub LoadMessage()

    If CreateFrom = False Then
      Me.Text = GGlobal.MMessage.FindMessage(EModule.EGroup, ELabel.ETitle)

    Else
      Me.Text = GGlobal.MMessage.FindMessage(EModule.EGroup, ELabel.ETitleCopy) & " " & Me.Model.Code.Value
    End If
		cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
    cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
    fraId.Text = GGlobal.MMessage.FindMessage(EModule.EGroup, ELabel.ELFraId)
    lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)

    lblType.Text = GGlobal.MMessage.FindMessage(EModule.EGroup, ELabel.ELlblType)
    lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
   
  End Sub

  Private Sub UpdateContext()

    Dim lResult As Boolean = True

    ' And rather than AndAlso means IsFieldValid runs for all three labels, so each field is
    ' marked even after an earlier one fails.
    lResult = lResult And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
    lResult = lResult And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
    lResult = lResult And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(GComboType.BoundText) <> "", lblType)

    cmdOK.Enabled = lResult

  End Sub

  Private Sub GComboType_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboType.Change

    UpdateContext()

  End Sub

  Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change

    UpdateContext()

  End Sub

  Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change

    UpdateContext()

  End Sub

  Private Sub LoadCombo()

    Dim lSQL As String
    Dim lGroupType As New GData.GGroupType()

    ' TCode, the trimmed code, becomes the combo's BoundText. WHERE 1=1 lets every later filter
    ' begin with AND.
    lSQL = "SELECT ltrim(rtrim(Code)) as TCode,Label As CodeLabel"
    lSQL = lSQL & " FROM GroupType"
    lSQL = lSQL & " WHERE 1=1"

    If CreateFrom Then
      If UpgradeSupport.GDataGDGlobal_definst.GD.FindGroupType(Me.Model.GroupType_Code, lGroupType) Then
        ' When the model's group type is exclusive, a condition on Code built by VBtoSQLDiff is
        ' appended for that type.
        If lGroupType.Exclusive.Value Then
          lSQL = lSQL & " AND Code" & lGroupType.Code.VBtoSQLDiff
        End If
      End If
    End If

    ' The sector group type is filtered out the same way when the company lacks the
    ' SFSectorContract permission.
    If GGlobal.UI.Company.Allow("SFSectorContract") = False Then

      lSQL = lSQL & " AND Code" & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(EGroupTypeCode.EGTCSector).VBtoSQLDiff

    End If

    lSQL = lSQL & " ORDER BY Label"

    ' The combo only receives its connection, query and columns here; BoundText is read later by
    ' UpdateContext and cmdOk_Click.
    GComboType.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
    GComboType.SQL = lSQL
    GComboType.BoundColumn = "TCode"
    GComboType.ListField = "CodeLabel"

  End Sub

  #End Region

End Class
