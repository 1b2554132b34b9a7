Option Strict Off
Option Explicit On

''' <summary>
''' The combos, texts, sale-profile lists and enabled state of the cash desk editor.
''' </summary>
Partial Friend Class mdiCashDesk

    ''' <summary>
    ''' Message group 79 (EUIDDCashDesk) holds this form's texts; 34 and 35 are the central-desk
    ''' warning of cmdOk_Click.
    ''' </summary>
    Private Enum ELabel
        ETitle
        EFraId
        ECode
        ELockKey
        ECDType
        EGeo
        ESale
        EOrder
        EFraTrans
        EDG
        EAcc
        EPartAccInv
        EIsAutomat
        ETabGeneral
        ETabAutomat
        ETabSaleProfile
        ESiteProfile
        ENetworkPath
        EKeepPermissionData
        EAutoReceiveInventory
        EAutoSendShift
        EUseFtp
        ELanguages
    End Enum

    Private Function FindMsg(ByVal Label As ELabel) As String
        Return GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDCashDesk, Label)
    End Function

    ''' <summary>
    ''' The code combos are bound to the company's rows: BoundText holds the trimmed code and the
    ''' list shows code and label. The item-list combos get their lists.
    ''' </summary>
    Private Sub LoadCombo()
        Dim OfCompany As String = " WHERE CompanyCode" & GGlobal.UI.Company.Code.VBtoSQLEgal()

        BindCombo(GComboCDType, "CashDeskType", "Label", "")
        BindCombo(GComboGeo, "CashDeskModel", "Label", OfCompany)
        BindCombo(GComboDG, "CashDesk", "Label", OfCompany)
        BindCombo(GComboACC, "CashDesk", "Label", OfCompany)
        BindCombo(GComboPartAccInv, "CashDesk", "Label", OfCompany)
        BindCombo(GComboUser, "Cashier", "Name", OfCompany)
        BindCombo(GComboCashDeskModel, "CashDeskModel", "Label", OfCompany)
        BindCombo(GComboPaymentType, "PaymentType", "Label", OfCompany)
        BindCombo(GComboCashPaymentType, "PaymentType", "Label", OfCompany)

        GComboBoxSiteProfile.SetItemList(GData.GSiteProfile.MakeItemList())
        GComboReloadPriceGroup.SetItemList(GData.GPriceGroup.MakeItemList(GGlobal.UI.Company, GGlobal.UI.Company.IsOtherConfigSuppliers))
        GComboExtensionPriceGroup.SetItemList(GData.GPriceGroup.MakeItemList(GGlobal.UI.Company, GGlobal.UI.Company.IsOtherConfigSuppliers))

        Dim SQL As String = "SELECT Code,Label,CompanyCode FROM TGroup"
        SQL = SQL & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        SQL = SQL & " AND GroupType_Code " & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCPayLater).VBtoSQLEgal()
        SQL = SQL & " ORDER BY Code,CompanyCode"
        GComboPayLaterFilter.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers, SQL, "Code", "CompanyCode", "Label"))
    End Sub

    Private Sub BindCombo(ByVal Combo As GXCombo.GCombo, ByVal Table As String, ByVal LabelField As String, ByVal Where As String)
        Combo.DSN = UpgradeSupport.GDataGDGlobal_definst.GD.DSN
        Combo.SQL = "SELECT ltrim(rtrim(Code)) AS BCode,Code+' '+" & LabelField & " AS CodeLabel FROM " & Table & Where & " ORDER BY Code"
        Combo.BoundColumn = "BCode"
        Combo.ListField = "CodeLabel"
    End Sub

    Private Sub LoadMessage()
        With UpgradeSupport.GUIGUIGlobal_definst.GU.Translator
            Me.Text = FindMsg(ELabel.ETitle) & " " & CashDesk.Code.Value
            ' The read-only suffix shows whenever ownership or rights keep OK disabled.
            If Not IsOwner Or Not AllowUpd Then
                Me.Text = Me.Text & " " & .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
            End If
            cmdOK.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
            cmdCancel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
            cmdHelp.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUHelp)
            lblLabel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
            cmdAdd.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUAdd)
            cmdDel.Text = .GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUDelete)
        End With
        fraId.Text = FindMsg(ELabel.EFraId)
        lblCode.Text = FindMsg(ELabel.ECode)
        lblLockKey.Text = FindMsg(ELabel.ELockKey)
        lblCDType.Text = FindMsg(ELabel.ECDType)
        lblGeo.Text = FindMsg(ELabel.EGeo)
        chkSale.Text = FindMsg(ELabel.ESale)
        chkOrder.Text = FindMsg(ELabel.EOrder)
        fraTrans.Text = FindMsg(ELabel.EFraTrans)
        lblDG.Text = FindMsg(ELabel.EDG)
        lblAcc.Text = FindMsg(ELabel.EAcc)
        lblPartAccInv.Text = FindMsg(ELabel.EPartAccInv)
        chkIsAutomat.Text = FindMsg(ELabel.EIsAutomat)
        _SSTab1_TabPage0.Text = FindMsg(ELabel.ETabGeneral)
        _SSTab1_TabPage1.Text = FindMsg(ELabel.ETabAutomat)
        _SSTab1_TabPage2.Text = FindMsg(ELabel.ETabSaleProfile)
        lblSiteProfile.Text = FindMsg(ELabel.ESiteProfile)
        lblNetworkPath.Text = FindMsg(ELabel.ENetworkPath)
        chkKeepPermissionData.Text = FindMsg(ELabel.EKeepPermissionData)
        chkAutoReceiveInventory.Text = FindMsg(ELabel.EAutoReceiveInventory)
        chkAutoSendShift.Text = FindMsg(ELabel.EAutoSendShift)
        chkUseFtp.Text = FindMsg(ELabel.EUseFtp)
        grpLanguages.Text = FindMsg(ELabel.ELanguages)
        optAutomatDisplayModeSingle.Text = FindMsgAutomatDisplaymode(GData.GDeclaration.EAutomatDisplayMode.SingleScreen)
        optAutomatDisplayMode3Screen.Text = FindMsgAutomatDisplaymode(GData.GDeclaration.EAutomatDisplayMode.ThreeScreen)
        optAutomatDisplayMode4Screen.Text = FindMsgAutomatDisplaymode(GData.GDeclaration.EAutomatDisplayMode.FourScreen)
    End Sub

    ''' <summary>
    ''' Splits the company's cash desk models into the desk's sale profiles (CashDeskModelsIN,
    ''' shown in LstSaleProfDst) and the others (CashDeskModelsOUT, shown in lstSaleProfSrc).
    ''' </summary>
    Private Sub LoadList()
        Dim Linked As New List(Of GBasic.GCodeAndCompany)
        If Not Create Then Linked = CashDesk.GetSaleProfiles()

        CashDeskModelsIN = New GBasic.GItemList(True, True)
        CashDeskModelsOUT = New GBasic.GItemList(True, True)
        For Each Item As GBasic.GItem In GData.GCashDeskModel.MakeItemList(GGlobal.UI.Company)
            If Linked.Contains(New GBasic.GCodeAndCompany(Item.Code, Item.Suffix)) Then
                CashDeskModelsIN.Add(Item)
            Else
                CashDeskModelsOUT.Add(Item)
            End If
        Next
        ShowSaleProfiles()
    End Sub

    Private Sub ShowSaleProfiles()
        lstSaleProfSrc.Items.Clear()
        LstSaleProfDst.Items.Clear()
        For Each Item As GBasic.GItem In CashDeskModelsOUT
            lstSaleProfSrc.Items.Add(Item)
        Next
        For Each Item As GBasic.GItem In CashDeskModelsIN
            LstSaleProfDst.Items.Add(Item)
        Next
    End Sub

    ''' <summary>
    ''' OK needs update rights, ownership, a code on create and a label. The automat settings are
    ''' enabled only for an automat.
    ''' </summary>
    Private Sub UpdateContext()
        If Not formLoaded Or _insideUpdateContext Then Exit Sub
        _insideUpdateContext = True

        Dim Ok As Boolean = AllowUpd And IsOwner
        If Create Then
            Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
        End If
        Ok = Ok And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        cmdOK.Enabled = Ok

        grpScheduling.Enabled = bIsAutomat
        grpVendingMachineOptions.Enabled = bIsAutomat
        grpPaylaterOptions.Enabled = bIsAutomat
        grpProductSelection.Enabled = bIsAutomat
        grpLanguages.Enabled = bIsAutomat
        GComboReloadPriceGroup.GEnabled = bIsAutomat And chkAReloadEnabled.Checked
        GComboExtensionPriceGroup.GEnabled = bIsAutomat And chkAExtensionEnabled.Checked
        GComboPayLaterFilter.GEnabled = bIsAutomat And chkAPayLaterEnabled.Checked

        cmdUp.Enabled = lstLanguages.SelectedIndex > 0
        cmdDown.Enabled = lstLanguages.SelectedIndex >= 0 And lstLanguages.SelectedIndex < lstLanguages.Items.Count - 1
        cmdAdd.Enabled = IsOwner And lstSaleProfSrc.SelectedIndex >= 0
        cmdDel.Enabled = IsOwner And LstSaleProfDst.SelectedIndex >= 0

        _insideUpdateContext = False
    End Sub

    ''' <summary>
    ''' Any change of a field marks the desk changed, so closing asks before losing it.
    ''' </summary>
    Private Sub Field_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change, mskLabel.Change, mskLockKey.Change, mskChangeValidity.Change, mskStopCashDesk.Change, mskSendTransactions.Change, mskRestartHour.Change, mskStartHour.Change, GComboCDType.Change, GComboGeo.Change, GComboDG.Change, GComboACC.Change, GComboPartAccInv.Change, GComboUser.Change, GComboCashDeskModel.Change, GComboPaymentType.Change, GComboCashPaymentType.Change, GComboBoxSiteProfile.Change, GComboReloadPriceGroup.Change, GComboExtensionPriceGroup.Change, GComboPayLaterFilter.Change, txtNetworkPath.TextChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub Check_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSale.CheckedChanged, chkKeepPermissionData.CheckedChanged, chkReceiptRequired.CheckedChanged, chkForceDeposit.CheckedChanged, chkDisplayTermAmount.CheckedChanged, chkAutomatSendOnDisk.CheckedChanged, chkAReloadEnabled.CheckedChanged, chkAExtensionEnabled.CheckedChanged, chkAPayLaterEnabled.CheckedChanged, chkAutoSendShift.CheckedChanged, chkAutoReceiveInventory.CheckedChanged, chkUseFtp.CheckedChanged, optAutomatDisplayModeSingle.CheckedChanged, optAutomatDisplayMode3Screen.CheckedChanged, optAutomatDisplayMode4Screen.CheckedChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub chkIsAutomat_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIsAutomat.CheckedChanged
        bIsAutomat = chkIsAutomat.Checked
        Modify = True
        UpdateContext()
    End Sub

    Private Sub lstLanguages_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstLanguages.ItemCheck
        Modify = True
    End Sub

    Private Sub List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLanguages.SelectedIndexChanged, lstSaleProfSrc.SelectedIndexChanged, LstSaleProfDst.SelectedIndexChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Moves the chosen cash desk model into the desk's sale profiles.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click, lstSaleProfSrc.DoubleClick
        Dim Item As GBasic.GItem = TryCast(lstSaleProfSrc.SelectedItem, GBasic.GItem)
        If Item Is Nothing Or Not IsOwner Then Exit Sub
        CashDeskModelsOUT.Collection.Remove(Item)
        CashDeskModelsIN.Add(Item)
        ShowSaleProfiles()
        Modify = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Moves the chosen sale profile back among the other cash desk models.
    ''' </summary>
    Private Sub cmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click, LstSaleProfDst.DoubleClick
        Dim Item As GBasic.GItem = TryCast(LstSaleProfDst.SelectedItem, GBasic.GItem)
        If Item Is Nothing Or Not IsOwner Then Exit Sub
        CashDeskModelsIN.Collection.Remove(Item)
        CashDeskModelsOUT.Add(Item)
        ShowSaleProfiles()
        Modify = True
        UpdateContext()
    End Sub

    Private Sub cmdBrowseNetworkPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowseNetworkPath.Click
        Using Dialog As New System.Windows.Forms.FolderBrowserDialog
            Dialog.SelectedPath = txtNetworkPath.Text
            If Dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then txtNetworkPath.Text = Dialog.SelectedPath
        End Using
    End Sub

End Class
