''' <summary>
''' Creates a discount price group, either from scratch or as a copy of an existing group. The
''' caller sets Copy, PriceGroupCode and PriceGroupCompanyCode before the form loads. Load fills the
''' three combos, and in copy mode it looks up the source group and preselects its base price group,
''' calendar and group. Every change to the code, the label or a required combo calls UpdateContext,
''' which decides whether OK is enabled. OK builds PriceGroup from the fields, inserts it (and in
''' copy mode may also copy prices inside one transaction), then opens the discount editor on the
''' new group.
''' </summary>
Friend Class frmNewPriceGroupDiscount
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each value is passed as the second argument of GGlobal.MMessage.FindMessage(16, ...) in
    ''' LoadMessage to fetch a caption.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETitleCopy = 1
        ELFraId = 4
        ELlblPriceGroup = 6
        ELlblCalendar = 8
        ElblGroup = 9
    End Enum
    Dim MyForm As New GUI.GForm

    ''' <summary>
    ''' Together with PriceGroupCompanyCode this identifies the source group in copy mode; Load and
    ''' LoadMessage read it, so it must be set before the form is shown.
    ''' </summary>
    Public PriceGroupCode As New GBasic.GBString
    Public PriceGroupCompanyCode As New GBasic.GBString

    ''' <summary>
    ''' Set by the caller; it switches the title, the combo preselection in Load and the insert path
    ''' in cmdOk_Click.
    ''' </summary>
    Public Copy As Boolean
    ''' <summary>
    ''' Rebuilt from the form fields on every OK click, so each optional field is explicitly set or
    ''' cleared there to avoid stale values.
    ''' </summary>
    Private PriceGroup As New GData.GPriceGroup
    ''' <summary>
    ''' Filled by FindPriceGroup in Load, and only when Copy is True.
    ''' </summary>
    Private CopyPriceGroup As New GData.GPriceGroup

    ''' <summary>
    ''' Tells the caller through GGlobal.ShowAction whether to show the list again or close it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        If GGlobal.UI.ReturnList Then
            GGlobal.ShowAction = GGlobal.EShowAction.EShowList
        Else
            GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
        End If
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Ret As Boolean
        Dim ErrorMessage As New GUI.GErrorMessage
        Dim priceGroup1 As New GData.GPriceGroup
        Dim priceGroup2 As New GData.GPriceGroup
        Dim priceGroup3 As New GData.GPriceGroup
        Dim CopyPrice As Boolean
        Ret = True
        CopyPrice = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The company code always comes from the current UI company, while the base, calendar and
        ' group references take their company from the combo suffix.
        PriceGroup.CompanyCode.Value = GGlobal.UI.Company.Code.Value
        PriceGroup.Code.Value = mskCode.Text
        PriceGroup.Label.Value = mskLabel.Text
        PriceGroup.PGType = GData.GDeclaration.EPriceGroupType.EPGDiscount
        PriceGroup.BPriceGroup_Code.Value = GComboPriceGroup.GetSelectedCode()
        PriceGroup.BPriceGroup_CompanyCode.Value = GComboPriceGroup.GetSelectedSuffix()
        ' UpdateContext keeps OK disabled until a calendar is chosen, so this branch normally
        ' runs.
        If GComboCalendar.SelectedIndex <> -1 Then
            PriceGroup.Calendar_Code.Value = GComboCalendar.GetSelectedCode()
            PriceGroup.Calendar_CompanyCode.Value = GComboCalendar.GetSelectedSuffix()
            PriceGroup.Calendar_Type = GData.GDeclaration.ECalendarType.ECATDayCode
        End If

        ' The group is optional; without a selection all three references are blanked.
        If GComboGroup.SelectedIndex <> -1 Then
            PriceGroup.Group_Code.Value = GComboGroup.GetSelectedCode()
            PriceGroup.Group_Type.Value = UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTARIF).Value
            PriceGroup.Group_CompanyCode.Value = GComboGroup.GetSelectedSuffix()
        Else
            PriceGroup.Group_Code.Value = ""
            PriceGroup.Group_Type.Value = ""
            PriceGroup.Group_CompanyCode.Value = ""
        End If
        ' Ret is always True at this point.
        If Ret Then
            If Copy Then
                ' The insert and the optional price copy share one transaction, and EndTransaction
                ' receives the final Ret, so the outcome of both steps decides how it ends.
                UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()
                ' Sale and Loyalty are not on this form; they come straight from the source group.
                PriceGroup.Sale.Value = CopyPriceGroup.Sale.Value
                PriceGroup.Loyalty.Value = CopyPriceGroup.Loyalty.Value
                Ret = PriceGroup.AddNew(False)
                ' Prices are copied when the base price group is unchanged. If the base changed,
                ' they are copied only when both base groups have the same calendar type, code and
                ' company. Example: the source base B1 uses calendar CAL1 and the new base B2 also
                ' uses CAL1, so prices are copied; if B2 used CAL2, the group is created without
                ' prices and Ret stays True.
                If Ret And (CopyPriceGroup.BPriceGroup_Code.Value <> PriceGroup.BPriceGroup_Code.Value Or CopyPriceGroup.BPriceGroup_CompanyCode.Value <> PriceGroup.BPriceGroup_CompanyCode.Value) Then
                    ' If either base group lookup fails, Ret becomes False and the transaction
                    ' ends with False.
                    Ret = UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(CopyPriceGroup.BPriceGroup_CompanyCode, CopyPriceGroup.BPriceGroup_Code, priceGroup1)
                    If Ret Then
                        Ret = UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(PriceGroup.BPriceGroup_CompanyCode, PriceGroup.BPriceGroup_Code, priceGroup2)
                    End If
                    If Ret Then
                        If (priceGroup1.Calendar_Type = priceGroup2.Calendar_Type And priceGroup1.Calendar_Code.Value = priceGroup2.Calendar_Code.Value And priceGroup1.Calendar_CompanyCode.Value = priceGroup2.Calendar_CompanyCode.Value) Then
                            CopyPrice = True
                        End If
                    End If
                Else
                    CopyPrice = True
                End If
                If Ret And CopyPrice Then
                    Ret = PriceGroup.CopyPrices(CopyPriceGroup, False)
                End If
                UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(Ret)
            Else
                ' In non-copy mode the insert is a single AddNew call with no explicit transaction
                ' here.
                Ret = PriceGroup.AddNew(True)
            End If
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' On success the editor is opened on the new group's keys before this form closes.
        If Ret Then
            Dim NewPriceGroup As New mdiPriceGroupDiscount
            NewPriceGroup.PriceGroupCode.Value = PriceGroup.Code.Value
            NewPriceGroup.PriceGroupCompanyCode.Value = PriceGroup.CompanyCode.Value
            NewPriceGroup.Show()
            Me.Close()
        Else
            ' The message comes from GD.Error, which is filled by whichever data call failed.
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error)
        End If

    End Sub


    ''' <summary>
    ''' The order matters: Frm must be set before CenterScreen, and the combos must be filled before
    ''' SelectItemByCodeAndSuffix can match items. UpdateContext runs last so the OK state reflects
    ''' any preselection.
    ''' </summary>
    Private Sub frmNewPriceGroupDiscount_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        MyForm.CenterScreen()
        LoadIcon()
        LoadMessage()
        LoadCombo()
        If Copy Then
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindPriceGroup(PriceGroupCompanyCode, PriceGroupCode, CopyPriceGroup) Then
                GComboPriceGroup.SelectItemByCodeAndSuffix(CopyPriceGroup.BPriceGroup_Code.Value, CopyPriceGroup.BPriceGroup_CompanyCode.Value)
                GComboCalendar.SelectItemByCodeAndSuffix(CopyPriceGroup.Calendar_Code.Value, CopyPriceGroup.Calendar_CompanyCode.Value)
                GComboGroup.SelectItemByCodeAndSuffix(CopyPriceGroup.Group_Code.Value, CopyPriceGroup.Group_CompanyCode.Value)
            End If
        End If
        UpdateContext()
        picMoney.BackColor = System.Drawing.SystemColors.Control
    End Sub

    ''' <summary>
    ''' All three lists are limited to the company configuration through ConfigCodeToSQLEgal. The
    ''' group list takes only the tariff group type, the same code cmdOk_Click stores. The base list
    ''' takes only described price groups, and each enum type is concatenated into the SQL as its
    ''' numeric value.
    ''' </summary>
    Private Sub LoadCombo()
        Dim Query As String
        Dim Type1 As GData.GDeclaration.EPriceGroupType
        Dim QueryCalendar As String
        Dim Type As GData.GDeclaration.ECalendarType
        Dim QueryGroupType As String = ""

        QueryGroupType = "SELECT Code,Label,CompanyCode"
        QueryGroupType = QueryGroupType & " FROM TGroup "
        QueryGroupType = QueryGroupType & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        QueryGroupType = QueryGroupType & " AND GroupType_Code " & UpgradeSupport.GDataGDGlobal_definst.GD.GetGroupTypeCode(GData.GDeclaration.EGroupTypeCode.EGTCTARIF).VBtoSQLEgal()
        QueryGroupType = QueryGroupType & " ORDER BY Code,CompanyCode"


        ' CompanyCode is given as the suffix column, which is why GetSelectedSuffix supplies the
        ' company codes in cmdOk_Click.
        GComboGroup.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), QueryGroupType, "Code", "CompanyCode", "Label"))

        Type = GData.GDeclaration.ECalendarType.ECATDayCode
        QueryCalendar = "SELECT Code,Label,CompanyCode"
        QueryCalendar = QueryCalendar & " FROM Calendar "
        QueryCalendar = QueryCalendar & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        QueryCalendar = QueryCalendar & " AND Type=" & Type
        QueryCalendar = QueryCalendar & " ORDER BY Code,CompanyCode"

        GComboCalendar.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), QueryCalendar, "Code", "CompanyCode", "Label"))

        Type1 = GData.GDeclaration.EPriceGroupType.EPGDescribed
        Query = " Select Code,Label,CompanyCode"
        Query = Query & " from PriceGroup "
        Query = Query & " where CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Query = Query & " and Type=" & Type1
        Query = Query & " order by Code,CompanyCode"

        GComboPriceGroup.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), Query, "Code", "CompanyCode", "Label"))
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets each Dispose run even if an earlier one raises.
    ''' </summary>
    Private Sub frmNewPriceGroupDiscount_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        On Error Resume Next
        GComboPriceGroup.Dispose()
        GComboCalendar.Dispose()
        GComboGroup.Dispose()
    End Sub

    ''' <summary>
    ''' The same resource name supplies both the window icon and the 32x32 picture.
    ''' </summary>
    Private Sub LoadIcon()
        Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.PriceCategory-New")
        picMoney.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.PriceCategory-New", 32, 32)
    End Sub
    ''' <summary>
    ''' In copy mode the title gets the source group's code appended.
    ''' </summary>
    Private Sub LoadMessage()
        If Not Copy Then
            Me.Text = GGlobal.MMessage.FindMessage(16, ELabel.ETitle)
        Else
            Me.Text = GGlobal.MMessage.FindMessage(16, ELabel.ETitleCopy) & " " & PriceGroupCode.Value
        End If
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        fraId.Text = GGlobal.MMessage.FindMessage(16, ELabel.ELFraId)
        lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lblPriceGroup.Text = GGlobal.MMessage.FindMessage(16, ELabel.ELlblPriceGroup)
        lblCalendar.Text = GGlobal.MMessage.FindMessage(16, ELabel.ELlblCalendar)
        lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        lblGroup.Text = GGlobal.MMessage.FindMessage(16, ELabel.ElblGroup)
    End Sub

    ''' <summary>
    ''' OK is enabled only when the trimmed code and label are non-empty and a calendar and a base
    ''' price group are selected; the group is optional. VB's And does not short-circuit, so
    ''' IsFieldValid is called for all four fields even after one fails.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Enabled As Boolean
        Enabled = True
        Enabled = Enabled And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
        Enabled = Enabled And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
        Enabled = Enabled And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(GComboCalendar.SelectedIndex <> -1, lblCalendar)
        Enabled = Enabled And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(GComboPriceGroup.SelectedIndex <> -1, lblPriceGroup)
        cmdOK.Enabled = Enabled
    End Sub

    ''' <summary>
    ''' Only the required fields have change handlers; GComboGroup has none because it never affects
    ''' the OK state.
    ''' </summary>
    Private Sub GComboCalendar_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCalendar.Change
        UpdateContext()
    End Sub

    Private Sub GComboPriceGroup_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboPriceGroup.Change
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        UpdateContext()
    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        UpdateContext()
    End Sub
End Class
