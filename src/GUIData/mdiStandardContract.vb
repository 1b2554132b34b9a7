' The form edits or creates a standard contract: its label, the price groups linked to it, and the
' one linked group marked as privileged. Init must run before the form loads, because Load reads
' the contract's code and the create-from flag to choose between create mode and edit mode. Load
' fills two disjoint lists: groups already linked (lstPGCustomer) and groups still available
' (lstPG). The add and delete buttons move items between these lists, and the change handlers set
' Modify. OK then writes everything in one transaction, and Closing asks for confirmation while
' Modify is still set.
Imports GData
Imports GUI.GDeclaration
Imports GData.GDeclaration
Imports VB = Microsoft.VisualBasic
Imports GBasic

Friend Class mdiStandardContract
    Inherits System.Windows.Forms.Form
	
	' Full Control:
	' Standard Contract
	
	Private Enum ELabel
            ETitle = 0
            ELFraId = 4
            ELlblCode = 5
            ''' <summary>
            ''' These two have no explicit value, so they count on from ELlblCode: ElblPG is 6 and
            ''' ElblPGCustomer is 7. Inserting a member above them would shift the message indices
            ''' passed to MMessage.FindMessage.
            ''' </summary>
            ElblPG            ' Libellé du groupe de prix
            ElblPGCustomer    ' Libellé du groupe de prix
            ElblLabel = 12
            ''' <summary>
            ''' These are implicit too, following ElblLabel = 12: ElblCodeCC is 13 and EfraSale is
            ''' 14.
            ''' </summary>
            ElblCodeCC
            EfraSale
        End Enum

    ' Contrat modifié
    Dim Contract As New GContract

    ''' <summary>
    ''' Key under which this form is registered in mdiMainForm.MDIs. It is set in
    ''' Form_Initialize_Renamed and removed again in the Closing handler.
    ''' </summary>
    Dim MDIKey As String
    ' Le contrat a été modifié
    Dim Modify As Boolean
    ' Contrat standard de création => TRUE
    Dim GCreate As Boolean
    ''' <summary>
    ''' Set only by Init. When it is True, Load treats the form as a creation even if the contract
    ''' already has a code, so OK calls AddNew with the code typed in mskCode.
    ''' </summary>
    Dim GCreateFrom As Boolean
    ''' <summary>
    ''' Caption fragment built in create mode and inserted by LoadMessage. In edit mode it stays
    ''' unset and adds nothing.
    ''' </summary>
    Dim Title As String

    ''' <summary>
    ''' Cashier right read at Load. It gates the OK button through UpdateContext and the
    ''' unsaved-changes prompt in the Closing handler.
    ''' </summary>
    Dim AllowUpd As Boolean

    ''' <summary>
    ''' Reads through the current Contract. If Contract is Nothing, the Get body assigns nothing, so
    ''' the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property StandardContractCode() As String
        Get
            If Not (Contract Is Nothing) Then
                StandardContractCode = Contract.Code.Value
            End If
        End Get
    End Property
    Public ReadOnly Property StandardContractCompanyCode() As String
        Get
            If Not (Contract Is Nothing) Then
                StandardContractCompanyCode = Contract.CompanyCode.Value
            End If
        End Get
    End Property

    ''' <summary>
    ''' Closing is routed through the Closing handler, which prompts when unsaved changes exist.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        MHelp.DisplayTopic(Handle.ToInt32, "GUIData_Contract.htm")
    End Sub

    ''' <summary>
    ''' Writes only when Modify is set. Otherwise Res stays True and the form simply closes. A
    ''' failure at any step leaves the form open and shows the data layer's error.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Dim Index As Short
        Dim Res As Boolean
        Dim GBCCode As GBString
        Dim GBSuffix As GBString
        Dim PG As GPriceGroup
        Dim Msg As New GUI.GErrorMessage

        Dim Code As String = Nothing
        Dim Suffix As String = Nothing
        Dim PriceGroupcode As String = Nothing
        Dim PriceGroupSuffix As String = Nothing

        Dim ItemDefaultPriceGroup As New GItem

        GBCCode = New GBString
        GBSuffix = New GBString

        ' Sauvegarde des modifications
        Res = True
        If Modify Then
            GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor

            ' Position of the chosen entry in lstPGCustomer. If none is chosen (negative index),
            ' Code and Suffix stay Nothing, and that is what gets written as the privileged price
            ' group.
            Index = GUIGUIGlobal_definst.GU.ExclusiveCheckList.FindSelectedItem(lstPGCustomer)
            If Index >= 0 Then
                With CType(lstPGCustomer.Items.Item(Index), GItem)
                    Code = .Code
                    Suffix = .Suffix
                End With
            End If

            ' Every write below happens between BeginTransaction and the EndTransaction call
            ' further down, which receives the final Res. The header update and all link rows
            ' therefore share one outcome.
            GDataGDGlobal_definst.GD.BeginTransaction()

            Contract.Label.Value = mskLabel.Text

            Contract.PrivilegedPriceGroup.Value = Code
            Contract.PriceGroup_CompanyCode.Value = Suffix

            ' Code and company are assigned only when creating. An update keeps the contract's
            ' existing key, because mskCode is hidden in edit mode.
            If GCreate Then
                Contract.Code.Value = mskCode.Text
                Contract.CompanyCode.Value = UI.Company.Code.Value
                Res = Contract.AddNew(True)
            Else
                Res = Contract.Update(True)
            End If

            If Res Then
                            ' The links are rebuilt from scratch: all existing links are deleted,
                            ' then one link is added per item in lstPGCustomer. Removals in the
                            ' list therefore need no separate delete step.
                            Res = Contract.DeleteAllPG(False)
                            If Res Then
                                For Index = 0 To CShort(lstPGCustomer.Items.Count - 1)
                                    PG = New GPriceGroup

                                    With CType(lstPGCustomer.Items.Item(Index), GItem)
                                        PriceGroupcode = .Code
                                        PriceGroupSuffix = .Suffix
                                    End With

                                    GBCCode.Value = PriceGroupcode
                                    GBSuffix.Value = PriceGroupSuffix
                                    ' Reloads each group by company code and code. If the lookup
                                    ' or the link insert fails, Res becomes False and the loop
                                    ' stops at that item.
                                    Res = GDataGDGlobal_definst.GD.FindPriceGroup(GBSuffix, GBCCode, PG)
                                    If Res Then
                                        Res = Contract.AddLinkPG(PG, False)
                                    End If
                                    PG = Nothing

                                    If Res = False Then
                                        Exit For
                                    End If
                                Next Index
                            End If
                        End If

            ' The extra parentheses pass Res by value, so EndTransaction cannot change the local
            ' result used just below.
            GDataGDGlobal_definst.GD.EndTransaction((Res))
            GGlobal.mdiMainForm.Cursor = Cursors.Default
        End If

        ' Modify is cleared before Close, so the Closing handler does not ask about changes that
        ' were just saved.
        If Res Then
            Modify = False
            Me.Close()
        Else
            ' Affichage du message associé à l'erreur
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
        End If
    End Sub

    ' Initialisation des Constantes et des Variables

    Private Sub Form_Initialize_Renamed()
        ' Str puts a leading space before positive numbers, and Trim removes it. For example, a
        ' counter of 7 gives the key "7". The counter is then incremented, so the next form gets a
        ' different key.
        MDIKey = Trim(Str(GGlobal.mdiMainForm.MDIKey))
        GGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
        GGlobal.mdiMainForm.MDIKey = GGlobal.mdiMainForm.MDIKey + 1
    End Sub

    ''' <summary>
    ''' Must be called before the form is shown. It replaces the GContract created by the field
    ''' initializer, and Load depends on both values.
    ''' </summary>
    Public Sub Init(ByRef StdContract As GContract, ByRef CreateFrom As Boolean)
        Contract = StdContract
        GCreateFrom = CreateFrom
    End Sub


    Private Sub mdiStandardContract_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Config As Boolean

        Config = True

        AllowUpd = UI.Cashier.Allow("SGDStandardContractUpd")

        ' Placer la fenêtre
        GCreate = Contract.Code.Value = "" Or GCreateFrom
        If GCreate Then ' Nouveau contrat standard
            lblCodevalue.Visible = False
            ' IIf picks the create-from or the new-contract message for the caption.
            Title = " " & GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(IIf(GCreateFrom, EGGUIDglobalMessages.EGUCreateFrom, EGGUIDglobalMessages.EGUNew))) & " "
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False
        Else
            mskCode.Visible = False
            lblCodevalue.Text = Contract.Code.Value

            mskLabel.Text = Contract.Label.Value

            mskCode.Text = Contract.Code.Value

            ' Config is always True here, so the test reduces to a company mismatch. A contract
            ' owned by another company opens read-only: editing controls are disabled and the
            ' owning company is displayed.
            If Config And UI.Company.Code.Value <> Contract.CompanyCode.Value Then
                mskLabel.GEnabled = False
                lstPG.Enabled = False
                lstPG.BackColor = System.Drawing.SystemColors.Control
                lstPGCustomer.Enabled = False
                lstPGCustomer.BackColor = System.Drawing.SystemColors.Control
                cmdAddPG.Enabled = False
                cmdDeletePG.Enabled = False

                lblCompanyCode.Visible = True
                lblCompanyCodeValue.Visible = True
                lblCompanyCodeValue.Text = Contract.CompanyCode.Value
            Else
                lblCompanyCode.Visible = False
                lblCompanyCodeValue.Visible = False
            End If
        End If
        ' The order matters: LoadMessage uses Title and AllowUpd set above, and both lists are
        ' filled before UpdateContext evaluates the OK button.
        Call LoadMessage()
        Call LoadLstPGCustomer()
        Call LoadLstPG()

        UpdateContext()

        GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
        GGlobal.mdiMainForm.CenterMDI(Me)
        ' Filling the text boxes and checking list items fires the Change and ItemCheck handlers,
        ' which set Modify. Resetting it here keeps a freshly opened form from counting as
        ' modified.
        Modify = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        GGlobal.mdiMainForm.Cursor = Cursors.Default
    End Sub

    Private Sub mdiStandardContract_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Index As Short

        Dim Msg As New GUI.GMessageBox

        If Modify And AllowUpd Then
            ' Answering No cancels the close and keeps the form registered. Any other answer lets
            ' it close and discards the unsaved edits.
            If GUI.GMessageBox.Display(CType(3, GUI.GDeclaration.ETypeMessageBox)) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Effacer la fenêtre du vecteur des fenêtres MDI
        If GGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then
            GGlobal.mdiMainForm.MDIs.Remove(MDIKey)
        End If


        ' When the application is set to return to lists, the list form is shown once no other
        ' form of this type remains open.
        If GGlobal.UI.ReturnList Then
            If Not GGlobal.mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                GGlobal.ShowFormList(GetType(frmStandardContractList))
            End If
        End If

    End Sub

    Private Sub LoadMessage()
        ' The caption is the fixed title message, then Title, then the contract code. In create
        ' mode the code is empty, or is the source contract's code for a create-from.
        Text = MMessage.FindMessage(EGDFixedCash.EGDStandardContract, ELabel.ETitle) & Title & " " & Contract.Code.Value
        If Not AllowUpd Then
            Text = Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUReadOnly)
        End If
        cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)
        cmdOk.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUConfirm)
        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
        fraId.Text = MMessage.FindMessage(EGDFixedCash.EGDStandardContract, ELabel.ELFraId)
        lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
        lblCompanyCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCompanyCode)
        lblLabel.Text = MMessage.FindMessage(EGDFixedCash.EGDStandardContract, ELabel.ElblLabel)
        lblPG.Text = MMessage.FindMessage(EGDFixedCash.EGDStandardContract, ELabel.ElblPG)
        lblPGCustomer.Text = MMessage.FindMessage(EGDFixedCash.EGDStandardContract, ELabel.ElblPGCustomer)
        ToolTip1.SetToolTip(cmdAddPG, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUAdd)))
        ToolTip1.SetToolTip(cmdDeletePG, GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)))
        fraSale.Text = MMessage.FindMessage(EGDFixedCash.EGDStandardContract, ELabel.EfraSale)
    End Sub

    ''' <summary>
    ''' OK is enabled only when the user has the update right, both label and code are non-blank,
    ''' and, in edit mode, the contract belongs to the current company.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Valid As Boolean
        Valid = AllowUpd
        ' VB's And does not short-circuit, so both IsFieldValid calls run every time, even once
        ' Valid is already False.
        Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        Valid = Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
        If Not GCreate And UI.Company.Code.Value <> Contract.CompanyCode.Value Then Valid = False
        cmdOk.Enabled = Valid
    End Sub

    Private Sub lstPG_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstPG.SelectedIndexChanged
        ' Selecting an available group enables Add. Add is disabled again after each move.
        If lstPG.SelectedIndex <> -1 Then
            cmdAddPG.Enabled = True
            cmdAddPG.Focus()
        End If
    End Sub

    Private Sub lstPG_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstPG.DoubleClick
        ' Double-clicking has the same effect as Add, but only while Add is enabled.
        If cmdAddPG.Enabled Then cmdAddPG_Click(cmdAddPG, New System.EventArgs())
    End Sub

    Private Sub cboDefaultPriceGroup_Click()
        Modify = True
    End Sub

    ''' <summary>
    ''' Fills lstPGCustomer with the groups already linked to this contract, ordered by code, and
    ''' checks the entry that represents the privileged price group.
    ''' </summary>
    Private Sub LoadLstPGCustomer()
        Dim stSQLQuery As String
        Dim ListPriceGroup As GItemList
        Dim Index As Integer
        Dim ItemPriceGroup As GItem

        ListPriceGroup = New GItemList(True, True)
        ItemPriceGroup = New GItem

        stSQLQuery = "SELECT PG.Code, PG.CompanyCode, PG.Label"
        stSQLQuery = stSQLQuery & " FROM ContractPriceGroup as CCPG, PriceGroup as PG"
        stSQLQuery = stSQLQuery & " WHERE CCPG.CompanyCode " & Contract.CompanyCode.VBtoSQLEgal
        stSQLQuery = stSQLQuery & " AND CCPG.Contract_Code " & Contract.Code.VBtoSQLEgal
        stSQLQuery = stSQLQuery & " AND CCPG.PriceGroup_Code=PG.Code"
        stSQLQuery = stSQLQuery & " AND CCPG.PriceGroup_CompanyCode=PG.CompanyCode"
        stSQLQuery = stSQLQuery & " ORDER BY PG.Code ASC"
        ListPriceGroup = GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), stSQLQuery, "Code", "CompanyCode", "Label")

        lstPGCustomer.Items.Clear()

        lstPGCustomer.Items.AddRange(ListPriceGroup.ToArray())

        Index = 0
        For Each ItemPriceGroup In ListPriceGroup
            ' An item is checked when its code and company match the stored privileged group. It
            ' is also checked when it is the only item, so a contract with a single linked group
            ' always has it checked. For example, one linked group that was never marked
            ' privileged still gets checked.
            If (ItemPriceGroup.Code = Contract.PrivilegedPriceGroup.Value And ItemPriceGroup.Suffix = Contract.PriceGroup_CompanyCode.Value) Or lstPGCustomer.Items.Count = 1 Then
                lstPGCustomer.SetItemChecked(Index, True)
            End If
            Index = Index + 1
        Next

        ' With no linked groups there is nothing to delete.
        If ListPriceGroup.Count = 0 Then
            cmdDeletePG.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Fills lstPG with the groups visible in the company configuration, excluding the reserved
    ''' price group and any group already linked to this contract. The two lists therefore never
    ''' share an entry at load.
    ''' </summary>
    Private Sub LoadLstPG()

        Dim stSQLQuery As String
        Dim ListPriceGroup As GItemList

        ListPriceGroup = New GItemList(True, True)

        stSQLQuery = "SELECT PG.Code, PG.CompanyCode, PG.Label"
        stSQLQuery = stSQLQuery & " FROM PriceGroup as PG"
        stSQLQuery = stSQLQuery & " WHERE PG.CompanyCode" & UI.Company.ConfigCodeToSQLEgal(True)
        stSQLQuery = stSQLQuery & " AND PG.Code " & GDataGDGlobal_definst.GD.ReservedPriceGroup.VBtoSQLDiff
        stSQLQuery = stSQLQuery & " AND NOT EXISTS ( Select CCPG.PriceGroup_Code "
        stSQLQuery = stSQLQuery & " FROM ContractPriceGroup as CCPG "
        stSQLQuery = stSQLQuery & " WHERE CCPG.CompanyCode " & Contract.CompanyCode.VBtoSQLEgal
        stSQLQuery = stSQLQuery & " AND CCPG.Contract_Code " & Contract.Code.VBtoSQLEgal
        stSQLQuery = stSQLQuery & " AND CCPG.PriceGroup_CompanyCode=PG.CompanyCode"
        stSQLQuery = stSQLQuery & " AND CCPG.PriceGroup_Code=PG.Code )"

        ListPriceGroup = GGData.MakeItemList(True, UI.Company.IsOtherConfigSuppliers(), stSQLQuery, "Code", "CompanyCode", "Label")
        lstPG.Items.AddRange(ListPriceGroup.ToArray())

    End Sub

    ''' <summary>
    ''' Moves the selected available group into the linked list and selects it there.
    ''' </summary>
    Private Sub cmdAddPG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddPG.Click
        Dim Index As Integer
        Dim PriceGroup As GItem
        Modify = True
        PriceGroup = CType(lstPG.SelectedItem, GItem)
        Index = lstPGCustomer.Items.Add(PriceGroup)

        lstPG.Items.RemoveAt(lstPG.SelectedIndex)
        lstPG.SelectedIndex = -1

        lstPGCustomer.SelectedIndex = Index

        ' The first group added to an empty linked list is checked automatically, so it becomes
        ' the privileged group on save.
        If lstPGCustomer.Items.Count = 1 Then lstPGCustomer.SetItemChecked(0, True)


        cmdAddPG.Enabled = False
        cmdDeletePG.Enabled = True
    End Sub

    Private Sub cmdDeletePG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeletePG.Click
        Dim ItemChecked As Boolean
        Dim PriceGroup As GItem

        ' Erreur pour message box
        Dim Msg As GUI.GMessageBox = New GUI.GMessageBox
        ' Any runtime error in the body jumps to the label at the end, and the handler returns
        ' without finishing the move.
        On Error GoTo Error_cmdPG_Click

        If GUI.GMessageBox.Display(CType(0, GUI.GDeclaration.ETypeMessageBox)) = MsgBoxResult.Yes Then

            Modify = True

            ' The checked state is read before RemoveAt, while the index still points at the
            ' removed item.
            ItemChecked = lstPGCustomer.GetItemChecked(lstPGCustomer.SelectedIndex)

            PriceGroup = CType(lstPGCustomer.SelectedItem, GItem)
            lstPG.Items.Add(PriceGroup)
            lstPGCustomer.Items.RemoveAt(lstPGCustomer.SelectedIndex)
            ' If the removed group was the checked one, the first remaining group takes over the
            ' check. Otherwise the existing check is kept.
            If ItemChecked And lstPGCustomer.Items.Count > 0 Then lstPGCustomer.SetItemChecked(0, True)

            cmdDeletePG.Enabled = lstPGCustomer.Items.Count > 0

        End If
Error_cmdPG_Click:
    End Sub

    Private Sub lstPGCustomer_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstPGCustomer.SelectedIndexChanged

        If lstPGCustomer.Items.Count > 0 Then cmdDeletePG.Enabled = True

    End Sub

    Private Sub lstPGCustomer_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lstPGCustomer.ItemCheck
        ' Static keeps the flag between calls. While MakeExclusiveNotMandatory runs, the flag is
        ' False, so any ItemCheck raised during that call is ignored instead of re-entering it.
        Static Validate As Boolean = True

        If Validate Then
            Modify = True
            Validate = False
            GUIGUIGlobal_definst.GU.ExclusiveCheckList.MakeExclusiveNotMandatory(lstPGCustomer, eventArgs)
            Validate = True
        End If

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        ' Any edit marks the form as modified and re-evaluates whether OK can be used.
        Modify = True
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()
    End Sub

End Class
