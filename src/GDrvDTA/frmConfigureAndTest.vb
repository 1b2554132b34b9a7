' Lets a user pick the partner, contract and data-carrier entry for a GGDrvDTA driver, save them
' or test the driver's status. Load copies the stored values, fills the three combos and
' preselects the stored entries. Every combo change runs UpdateContext, which writes the current
' selection into driver.DriverParam through GetData. OK saves those values, and Cancel puts the
' copied values back. Items across the combos carry the record code as Code and its company code
' as Suffix.
Imports GDta
Imports GDevice

Public Class frmConfigureAndTest
    ''' <summary>
    ''' The caller-supplied driver whose DriverParam values this form reads and overwrites.
    ''' </summary>
    Public driver As GGDrvDTA
    ''' <summary>
    ''' Read in Load and UpdateContext; when False the combos and OK stay disabled and UpdateContext
    ''' returns at once.
    ''' </summary>
    Public allowConfig As Boolean
    ''' <summary>
    ''' The partner loaded by cmbPartner_Change; LoadComboContract and GetData treat Nothing as
    ''' having no partner.
    ''' </summary>
    Private Partner As GDta.GPartner
    ''' <summary>
    ''' Values copied in Load, in the order partner company and code, contract company and code,
    ''' data-carrier company and code; cmdCancel_Click restores them by these indexes.
    ''' </summary>
    Private savedParam() As String
    ''' <summary>
    ''' The numeric values of these members are passed to MMessage.FindMessage as message numbers,
    ''' so changing the order changes the texts shown.
    ''' </summary>
    Private Enum ELabel
        ETitle
        ElblPartner
        ElblContract
        EMsgStatusOK
        EMsgStatusNOK
        EcmdGetStatus
        ElblMICard
    End Enum


    Private Sub frmConfigureAndTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Keep the stored selection so that Cancel can put it back
        savedParam = New String() {driver.DriverParam.Partner_CompanyCode.Value, driver.DriverParam.Partner_Code.Value, _
            driver.DriverParam.Contract_CompanyCode.Value, driver.DriverParam.Contract_Code.Value, _
            driver.DriverParam.DataCarrierInfoCompanyCode.Value, driver.DriverParam.DataCarrierInfoCode.Value}

        'Init Setting Variables
        '----
        Partner = Nothing

        '----
        'Load Message (Change Language)
        '--
        LoadMessage()

        '----
        'Load Data to comboBox
        '--
        'Load Combo Partner
        LoadComboPartner()
        ' A pair is preselected only when both its company code and its code are non-empty.
        If driver.DriverParam.Partner_CompanyCode.Value <> "" And driver.DriverParam.Partner_Code.Value <> "" Then
            Me.cmbPartner.SelectItemByCodeAndSuffix(driver.DriverParam.Partner_Code.Value, driver.DriverParam.Partner_CompanyCode.Value)
        End If

        'Load Combo Contract
        LoadComboContract()
        If driver.DriverParam.Contract_CompanyCode.Value <> "" And driver.DriverParam.Contract_Code.Value <> "" Then
            Me.cmbContract.SelectItemByCodeAndSuffix(driver.DriverParam.Contract_Code.Value, driver.DriverParam.Contract_CompanyCode.Value)
        End If

        'Load Combo MI
        LoadComboMI()
        If driver.DriverParam.DataCarrierInfoCompanyCode.Value <> "" And driver.DriverParam.DataCarrierInfoCode.Value <> "" Then
            Me.cmbMICard.SelectItemByCodeAndSuffix(driver.DriverParam.DataCarrierInfoCode.Value, driver.DriverParam.DataCarrierInfoCompanyCode.Value)
        End If

        ' When configuration is not allowed, UpdateContext exits without changing these, so OK and
        ' the combos stay disabled.
        Me.cmdOK.Enabled = allowConfig
        Me.cmbPartner.Enabled = allowConfig
        Me.cmbContract.Enabled = allowConfig
        Me.cmbMICard.Enabled = allowConfig
        UpdateContext()
    End Sub

    '--
    'Load combo Partner
    Private Sub LoadComboPartner()
        ' Partners are keyed by code with the company code as suffix, matching the
        ' SelectItemByCodeAndSuffix calls in Load.
        Dim newList As New GBasic.GItemList(False, False)
        Dim list As List(Of GDta.GPartner) = GGDta.GetPartners(driver.DriverParam.UserCompanyCode)
        If Not list Is Nothing Then
            For Each Item As GDta.GPartner In list
                ' Only customer-type partners are listed; a Nothing list leaves the combo empty.
                If Item.Type = GDta.GDeclaration.EPartnerType.EPartnerCustomer Then
                    newList.Add(New GBasic.GItem(Item.Code.Value, Item.CompanyCode.Value, Item.Label.Value))
                End If
            Next
        End If

        Me.cmbPartner.SetItemList(newList)
    End Sub

    '--
    'Load combo Contract
    Private Sub LoadComboContract()
        Dim custCont As List(Of GDta.GPartnerContract)
        Dim newList As GBasic.GItemList
        Dim Cont As GDta.GContract
        Dim Item As GBasic.GItem

        'if there's a contract -> Load
        If Partner Is Nothing Then
            ' With no partner chosen, the contract combo is cleared so an earlier partner's
            ' contracts can't stay selectable.
            Me.cmbContract.SetItemList(New GBasic.GItemList(False, False))
            Exit Sub
        End If

        custCont = New List(Of GDta.GPartnerContract)
        custCont = Partner.GetContracts()


        newList = New GBasic.GItemList(False, False)
        ' One GContract instance is reused; Find loads each contract into it, and links whose
        ' contract is not found are skipped.
        Cont = New GDta.GContract

        For Each PartnerContract As GDta.GPartnerContract In custCont
            If Cont.Find(PartnerContract.Contract_CompanyCode, PartnerContract.Contract_Code) Then
                Item = New GBasic.GItem
                Item.Code = Cont.Code.Value
                Item.Suffix = Cont.CompanyCode.Value
                Item.Label = Cont.Label.Value
                newList.Add(Item)
            End If
        Next

        Me.cmbContract.SetItemList(newList)
    End Sub

    Private Sub LoadMessage()
        Me.Text = MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.ETitle) + " " + driver.Printer.LocalPrinterCode.ToString

        Me.cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        Me.cmdGetStatus.Text = MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.EcmdGetStatus)
        Me.lblPartner.Text = MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.ElblPartner)
        Me.lblContract.Text = MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.ElblContract)
        Me.lblMICard.Text = MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.ElblMICard)
    End Sub


    Private Sub LoadComboMI()
        Dim list As GBasic.GItemList
        Dim Compan As GData.GCompany

        ' An empty user company code leaves the data-carrier combo with no items.
        If driver.DriverParam.UserCompanyCode.Value = "" Then
            Me.cmbMICard.SetItemList(New GBasic.GItemList(False, False))
            Exit Sub
        End If

        Compan = New GData.GCompany
        GDataGDGlobal_definst.GD.FindCompany(driver.DriverParam.UserCompanyCode, Compan)

        list = GData.GMoreInfo.MakeItemList(Compan, False)
        Me.cmbMICard.SetItemList(list)
    End Sub

    Private Sub cmbPartner_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmbPartner.Change
        Partner = New GDta.GPartner
        ' The selected suffix is the company code and goes first, as in Partner_CompanyCode,
        ' Partner_Code. When Find fails the contract list keeps its earlier items.
        If Partner.Find(New GBasic.GBString(Me.cmbPartner.GetSelectedSuffix()), New GBasic.GBString(Me.cmbPartner.GetSelectedCode())) Then
            LoadComboContract()
        End If

        UpdateContext()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' When a selection is incomplete the form stays open and nothing is saved.
        If Not GetData() Then
            Exit Sub
        End If
        driver.DriverParam.Save()

        Me.cmbContract.Dispose()
        Me.cmbPartner.Dispose()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the combo selections into driver.DriverParam in order: partner, contract, data
    ''' carrier. It stops at the first empty value, so earlier pairs may already be written. For
    ''' example, with a partner chosen but no contract, the partner values change and False is
    ''' returned.
    ''' </summary>
    Private Function GetData() As Boolean
        Dim suffix As String
        If Partner Is Nothing Then
            Return False
        End If
        suffix = Me.cmbPartner.GetSelectedSuffix()
        ' An empty suffix means nothing usable is selected in that combo.
        If suffix = "" Then
            Return False
        End If
        driver.DriverParam.Partner_CompanyCode.Value = suffix
        driver.DriverParam.Partner_Code.Value = Me.cmbPartner.GetSelectedCode

        suffix = Me.cmbContract.GetSelectedSuffix()
        If suffix = "" Then
            Return False
        End If
        driver.DriverParam.Contract_CompanyCode.Value = suffix
        suffix = Me.cmbContract.GetSelectedCode()
        If suffix = "" Then
            Return False
        End If
        driver.DriverParam.Contract_Code.Value = suffix

        suffix = Me.cmbMICard.GetSelectedSuffix
        If suffix = "" Then
            Return False
        End If
        driver.DriverParam.DataCarrierInfoCompanyCode.Value = suffix

        suffix = Me.cmbMICard.GetSelectedCode
        If suffix = "" Then
            Return False
        End If
        driver.DriverParam.DataCarrierInfoCode.Value = suffix
        Return True
    End Function

    Private Sub UpdateContext()
        Dim IsValid As Boolean

        If Not allowConfig Then
            Exit Sub
        End If

        ' GetData runs on every change, so DriverParam follows the on-screen selection before OK;
        ' this is why Cancel restores savedParam.
        IsValid = GetData()

        IsValid = IsValid And driver.DriverParam.IsValid
        With GUIGUIGlobal_definst.GU
            ' And evaluates every operand, so IsFieldValid runs for all three combos even after
            ' IsValid has become False.
            IsValid = IsValid And .IsFieldValid(Me.cmbMICard.SelectedIndex <> -1, Me.lblMICard)
            IsValid = IsValid And .IsFieldValid(Me.cmbContract.SelectedIndex <> -1, Me.lblContract)
            IsValid = IsValid And .IsFieldValid(Me.cmbPartner.SelectedIndex <> -1, Me.lblPartner)
        End With

        ' Testing the status needs the same complete selection that saving does.
        Me.cmdOK.Enabled = IsValid
        Me.cmdGetStatus.Enabled = IsValid
    End Sub

    Private Sub cmdGetStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetStatus.Click
        Dim status As GDevice.GDeclaration.ERequestStatus
        Me.Cursor = Cursors.WaitCursor
        ' GetData writes the selection into DriverParam without saving, so GetStatus tests the
        ' current choice.
        If Not GetData() Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        status = driver.GetStatus()
        ' The wait cursor is cleared before the message box so it doesn't stay while the user
        ' reads the result.
        Me.Cursor = Cursors.Default

        If status = GDevice.GDeclaration.ERequestStatus.ERSSuccess Then
            MsgBox(MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.EMsgStatusOK), MsgBoxStyle.Information, MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.ETitle))
        Else
            MsgBox(MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.EMsgStatusNOK), MsgBoxStyle.Exclamation, MMessage.FindMessage(GDrvDTA.Translation.TranslationSource.EMMessageDriverDTA, ELabel.ETitle))
        End If
    End Sub

    Private Sub cmbContract_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmbContract.Change
        UpdateContext()
    End Sub

    Private Sub cmbMICard_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles cmbMICard.Change
        UpdateContext()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The restored values are not saved here; they only undo what GetData wrote during
        ' editing.
        If savedParam IsNot Nothing Then
            driver.DriverParam.Partner_CompanyCode.Value = savedParam(0)
            driver.DriverParam.Partner_Code.Value = savedParam(1)
            driver.DriverParam.Contract_CompanyCode.Value = savedParam(2)
            driver.DriverParam.Contract_Code.Value = savedParam(3)
            driver.DriverParam.DataCarrierInfoCompanyCode.Value = savedParam(4)
            driver.DriverParam.DataCarrierInfoCode.Value = savedParam(5)
        End If
        Me.cmbContract.Dispose()
        Me.cmbPartner.Dispose()
        Me.Close()
    End Sub
End Class
