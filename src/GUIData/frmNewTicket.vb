' Creates a new simple ticket from a chosen product type, customer type, unit and minimum unit,
' either from scratch or as a copy of an existing ticket. Load fills the three combos from the
' database and, in copy mode, reads the source ticket into CopyTicket and preselects its combos.
' UpdateContext runs again on every combo or mask change and enables OK only while all four fields
' hold a value. OK builds Ticket, writes its label from the three selections, and inserts it
' inside one transaction, together with the source's settings and child lists when copying. On
' success it opens the ticket in mdiTicket and closes; on failure it shows the data layer's error
' and stays open.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmNewTicket
    Inherits System.Windows.Forms.Form

    'V2.3.0
    Private Enum ELabel
        ETitle = 0
        ETitleCopy
        ''' <summary>
        ''' The numbering jumps to 4, so the titles use message numbers 0 and 1 of group 33 and the
        ''' four field captions use 4 through 7.
        ''' </summary>
        ELlblProductType = 4
        ELlblCustomerType
        ELlblUnit
        ELlblMinUnit
    End Enum

    'V2.3.0
    Public Copy As Boolean
    ''' <summary>
    ''' TicketCode, TicketCompanyCode and TicketMinunit name the source ticket and are read only
    ''' when Copy is set, by FindTicket in Load and by the copy title, so the caller must set them
    ''' and Copy before the form loads.
    ''' </summary>
    Public TicketCode As New GBasic.GBString
    Public TicketCompanyCode As New GBasic.GBString
    Public TicketMinunit As Short

    'V2.3.0
    Private Ticket As New GData.GTicket
    ''' <summary>
    ''' Filled by FindTicket in Load in copy mode; OK then reads its settings and passes it to the
    ''' Copy* calls that duplicate its child lists.
    ''' </summary>
    Private CopyTicket As New GData.GTicket

    ''' <summary>
    ''' Bound to this form in Load only to center it on screen.
    ''' </summary>
    Private MyForm As New GUI.GForm

    ''' <summary>
    ''' Reports the outcome to the caller through the shared GGlobal.ShowAction: show the list again
    ''' when the UI asked to return to it, otherwise close it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        'V2.3.0
        If GGlobal.UI.ReturnList Then 'V3.1.0
            GGlobal.ShowAction = GGlobal.EShowAction.EShowList 'V3.0.0
        Else 'V3.1.0
            GGlobal.ShowAction = GGlobal.EShowAction.ECloseList 'V3.1.0
        End If 'V3.1.0
        Call Me.Close()

    End Sub

    ''' <summary>
    ''' Inserts the ticket and opens it for editing; all database work between BeginTransaction and
    ''' EndTransaction succeeds or fails as one result held in vResult.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        'V2.3.0
        Dim vTransactionBegun As Boolean = True
        Cursor = Cursors.WaitCursor
        ' Each OK builds its ticket anew: the code made for a refused choice is not kept for the next.
        Ticket = New GData.GTicket

        Ticket.CompanyCode.Value = GGlobal.UI.Company.Code.Value 'V3.1.0

        'V3.1.41
        Ticket.CustomerType_Code.Value = GComboCustomer.GetSelectedCode()
        ' Each combo item carries the row's Code and its CompanyCode as suffix, so every reference
        ' keeps the company code of the row it was picked from.
        Ticket.CustomerType_CompanyCode.Value = GComboCustomer.GetSelectedSuffix()

        Ticket.ProductType_Code.Value = GComboProduct.GetSelectedCode()
        Ticket.ProductType_CompanyCode.Value = GComboProduct.GetSelectedSuffix()

        Ticket.Unit_Code.Value = GComboUnit.GetSelectedCode()
        Ticket.Unit_CompanyCode.Value = GComboUnit.GetSelectedSuffix()

        ' A new ticket always starts as a simple ticket that covers a single unit value.
        Ticket.TType = GData.GDeclaration.ETicketType.ETTSimpleTicket
        Ticket.MinUnit = mskMinUnit.Text
        ' MinUnit comes from the mask text by implicit conversion; equal bounds make the range one
        ' value, for example 3 gives 3..3.
        Ticket.MaxUnit = Ticket.MinUnit

        Dim vLabel As String
        Dim vValidity As New GData.GValidity
        Dim vResult As Boolean
        Dim vResultSearch As Boolean
        Dim vKey2 As Short
        vLabel = Trim(GComboProduct.GetSelectedLabel())


        ' The combo label begins with the item's code, or with its company code when other
        ' configuration suppliers are shown, and that prefix is cut off. For example, with code
        ' "AB" and label "AB Adult", Mid starts at 3, which gives " Adult" and then "Adult" once
        ' trimmed.
        If GGlobal.UI.Company.IsOtherConfigSuppliers() Then
            vKey2 = InStr(vLabel, Ticket.ProductType_CompanyCode.Value)
            vLabel = Mid(vLabel, vKey2 + Len(Ticket.ProductType_CompanyCode.Value))
        Else
            vLabel = Mid(vLabel, Len(Ticket.ProductType_Code.Value) + 1)
        End If

        Ticket.Label.Value = Trim(vLabel) 'V2.2.0

        vLabel = Trim(GComboCustomer.GetSelectedLabel())
        If GGlobal.UI.Company.IsOtherConfigSuppliers() Then
            vKey2 = InStr(vLabel, Ticket.CustomerType_CompanyCode.Value)
            vLabel = Mid(vLabel, vKey2 + Len(Ticket.CustomerType_CompanyCode.Value))
        Else
            vLabel = Mid(vLabel, Len(Ticket.CustomerType_Code.Value) + 1)
        End If
        ' The label grows as product, customer and unit text separated by spaces, for example
        ' "Adult Weekday Day".
        Ticket.Label.Value = Ticket.Label.Value & " " & Trim(vLabel) 'V2.2.0

        ' A validity label found for this unit and minimum unit replaces the combo text as the
        ' unit part of the label.
        vResultSearch = UpgradeSupport.GDataGDGlobal_definst.GD.FindValidity(Ticket.Unit_CompanyCode, Ticket.Unit_Code, Ticket.MinUnit, vValidity)
        If vResultSearch Then
            vLabel = vValidity.Label.Value
        Else
            vLabel = Trim(GComboUnit.GetSelectedLabel())
            If GGlobal.UI.Company.IsOtherConfigSuppliers() Then
                vKey2 = InStr(vLabel, Ticket.Unit_CompanyCode.Value)
                vLabel = Mid(vLabel, vKey2 + Len(Ticket.Unit_CompanyCode.Value))
            Else
                vLabel = Mid(vLabel, Len(Ticket.Unit_Code.Value) + 1)
            End If
        End If

        Ticket.Label.Value = Ticket.Label.Value & " " & Trim(vLabel)

        'V3.1.25
        Ticket.Tax_CompanyCode.Value = Ticket.CompanyCode.Value
        ' Default tax for a new ticket; in copy mode it is replaced by the source's tax code and
        ' company.
        Ticket.TaxCode.Value = "EXO"

        'Transaction
        vTransactionBegun = UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction


        ' Copy mode copies the source's settings onto the new ticket field by field, while
        ' product, customer, unit, units and label stay those chosen in this form.
        If vTransactionBegun And Copy Then
            Ticket.Calendar_Code.Value = CopyTicket.Calendar_Code.Value
            Ticket.Calendar_Type.Value = CopyTicket.Calendar_Type.Value
            Ticket.Calendar_CompanyCode.Value = CopyTicket.Calendar_CompanyCode.Value

            Ticket.DefaultPrice.Value = CopyTicket.DefaultPrice.Value
            Ticket.Discount.Value = CopyTicket.Discount.Value

            Ticket.ValidityDate.Value = CopyTicket.ValidityDate.Value
            Ticket.EndSeason.Value = CopyTicket.EndSeason.Value

            Ticket.Duration.Value = CopyTicket.Duration.Value
            Ticket.DurationUnit = CopyTicket.DurationUnit

            Ticket.OnePrinting.Value = CopyTicket.OnePrinting.Value
            Ticket.Duplicate.Value = CopyTicket.Duplicate.Value
            Ticket.PriceMode = CopyTicket.PriceMode
            Ticket.Printable.Value = CopyTicket.Printable.Value
            Ticket.ProrataPrice.Value = CopyTicket.ProrataPrice.Value

            Ticket.Support_Code.Value = CopyTicket.Support_Code.Value
            Ticket.Support_CompanyCode.Value = CopyTicket.Support_CompanyCode.Value
            Ticket.TaxCode.Value = CopyTicket.TaxCode.Value
            Ticket.Tax_CompanyCode.Value = CopyTicket.Tax_CompanyCode.Value
            Ticket.Valid.Value = CopyTicket.Valid.Value
            Ticket.VariableSupport.Value = CopyTicket.VariableSupport.Value

            Ticket.ValidityDateType = CopyTicket.ValidityDateType
            ' The end validity reference is copied only when validity ends on a date of the
            ' reference list; otherwise it keeps its default.
            If Ticket.ValidityDateType = GData.GDeclaration.EValidityDateMode.EVDMReferenceList Then 'V3.1.17
                Ticket.EndValidityReference_CompanyCode.Value = CopyTicket.EndValidityReference_CompanyCode.Value
                Ticket.EndValidityReference_Code.Value = CopyTicket.EndValidityReference_Code.Value
            End If
            Ticket.CRetraining.Value = CopyTicket.CRetraining.Value
            Ticket.CDuplicate.Value = CopyTicket.CDuplicate.Value
            Ticket.CSupport_CompanyCode.Value = CopyTicket.CSupport_CompanyCode.Value
            Ticket.CSupport_Code.Value = CopyTicket.CSupport_Code.Value
            Ticket.CVariableSupport.Value = CopyTicket.CVariableSupport.Value
            Ticket.SaleValidityRule = CopyTicket.SaleValidityRule
            'V3.1.24
            Ticket.RefundTicket_Code.Value = CopyTicket.RefundTicket_Code.Value
            Ticket.RefundTicket_CompanyCode.Value = CopyTicket.RefundTicket_CompanyCode.Value
            Ticket.RefundTicket_MinUnit.Value = CopyTicket.RefundTicket_MinUnit.Value

            Ticket.ReloadGroupTicket_Code.Value = CopyTicket.ReloadGroupTicket_Code.Value
            Ticket.ReloadGroupTicket_CompanyCode.Value = CopyTicket.ReloadGroupTicket_CompanyCode.Value

            Ticket.PermissionNumberOfUnits.Value = CopyTicket.PermissionNumberOfUnits.Value
            Ticket.PermissionType = CopyTicket.PermissionType

            Ticket.PaylaterContractOver_CompanyCode.Value = CopyTicket.PaylaterContractOver_CompanyCode.Value
            Ticket.PaylaterContractOver_Code.Value = CopyTicket.PaylaterContractOver_Code.Value
            Ticket.PaylaterContractOver_Type = CopyTicket.PaylaterContractOver_Type
            Ticket.PaylaterContractRefund_CompanyCode.Value = CopyTicket.PaylaterContractRefund_CompanyCode.Value
            Ticket.PaylaterContractRefund_Code.Value = CopyTicket.PaylaterContractRefund_Code.Value
            Ticket.PaylaterContractRefund_Type = CopyTicket.PaylaterContractRefund_Type

            Ticket.B2CRequired.Value = CopyTicket.B2CRequired.Value 'V3.1.29
            Ticket.LinkedCancelable.Value = CopyTicket.LinkedCancelable.Value
            Ticket.TomorrowSaleAllowed.Value = CopyTicket.TomorrowSaleAllowed.Value


            Ticket.DuplicatePrintingFormat_Code.Value = CopyTicket.DuplicatePrintingFormat_Code.Value
            Ticket.DuplicatePrintingFormat_CompanyCode.Value = CopyTicket.DuplicatePrintingFormat_CompanyCode.Value
            Ticket.DepositAllowed.Value = CopyTicket.DepositAllowed.Value

            ' The ticket is inserted first. Each following copy runs only while every earlier step
            ' succeeded, so the first failure skips the rest and leaves vResult False.
            vResult = Ticket.AddNew(False)

            If vResult = True Then
                vResult = Ticket.CopyPrintingFormats(CopyTicket, False)
            End If

            If vResult = True Then
                vResult = Ticket.CopyMoreInfos(CopyTicket, False)
            End If

            If vResult = True Then
                vResult = Ticket.CopyLinkTickets(CopyTicket, False)
            End If

            If vResult = True Then
                vResult = Ticket.CopySupports(CopyTicket, False)
            End If
        Else

            If vTransactionBegun Then
                vResult = Ticket.AddNew(False)
            End If
        End If


        ' Called in every case, with the overall result, so the insert and all copies are ended
        ' together.
        UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(vResult)


        Cursor = Cursors.Default


        ' The new ticket is handed to the ticket window as its only entry before this form closes.
        If vResult = True Then
            Dim vDialog As New GUIData.mdiTicket
            vDialog.Ticks.Add(Ticket, Nothing, Nothing, Nothing)
            vDialog.TicketOrParamTicket = True
            vDialog.Show()

            Call Me.Close()
        Else
            ' The form stays open, so the user can change the selections and press OK again.
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' In copy mode the combos are already set and the minimum unit is cleared, so focus goes to
    ''' the field left to fill. Focus errors are ignored.
    ''' </summary>
    Private Sub frmNewTicket_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        If Copy Then
            mskMinUnit.Focus()
        Else

            'V3.1.27
            GComboProduct.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The order matters: the combos must be loaded before the copy source can be selected in them,
    ''' the copy title needs CopyTicket, and UpdateContext comes last to set the initial OK state.
    ''' </summary>
    Private Sub frmNewTicket_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'V2.3.0
        'V3.1.27
        MyForm.Frm = Me
        MyForm.CenterScreen()

        LoadIcon()

        LoadCombo()
        'Mask
        mskMinUnit.Text = 1
        ' Long product codes allow five alphanumeric characters in each combo, otherwise one.
        GComboProduct.Mask = New String("A"c, IIf(UpgradeSupport.GDataGDGlobal_definst.GD.IsLongProductCode, 5, 1))
        GComboCustomer.Mask = New String("A"c, IIf(UpgradeSupport.GDataGDGlobal_definst.GD.IsLongProductCode, 5, 1))
        GComboUnit.Mask = New String("A"c, IIf(UpgradeSupport.GDataGDGlobal_definst.GD.IsLongProductCode, 5, 1))
        If Copy Then
            If UpgradeSupport.GDataGDGlobal_definst.GD.FindTicket(TicketCompanyCode, TicketCode, TicketMinunit, CopyTicket) Then
                ' The minimum unit is cleared in copy mode, which keeps OK disabled until a new
                ' value is typed; if the source is not found, the default of 1 stays.
                mskMinUnit.Text = ""
                GComboProduct.SelectItemByCodeAndSuffix(CopyTicket.ProductType_Code.Value, CopyTicket.ProductType_CompanyCode.Value)
                GComboCustomer.SelectItemByCodeAndSuffix(CopyTicket.CustomerType_Code.Value, CopyTicket.CustomerType_CompanyCode.Value) 'V2.3.0
                GComboUnit.SelectItemByCodeAndSuffix(CopyTicket.Unit_Code.Value, CopyTicket.Unit_CompanyCode.Value)
            End If
        End If

        LoadMessage()

        picTicket.BackColor = SystemColors.Control

        UpdateContext()

    End Sub

    ''' <summary>
    ''' Fills the three combos from the same query shape. ConfigCodeToSQLEgal(True) completes the
    ''' WHERE clause on CompanyCode, rows are ordered by Code, and MakeItemList maps the Code,
    ''' CompanyCode and Label columns into items.
    ''' </summary>
    Private Sub LoadCombo()

        'V2.3.0
        Dim vRS1 As String
        vRS1 = "SELECT Code,Label,CompanyCode"
        vRS1 = vRS1 & " FROM ProductType "
        vRS1 = vRS1 & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        vRS1 = vRS1 & " ORDER BY Code"

        GComboProduct.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), vRS1, "Code", "CompanyCode", "Label"))

        Dim vRS2 As String
        vRS2 = "SELECT Code,Label,CompanyCode"
        vRS2 = vRS2 & " FROM CustomerType "
        vRS2 = vRS2 & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        vRS2 = vRS2 & " ORDER BY Code"

        GComboCustomer.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), vRS2, "Code", "CompanyCode", "Label"))


        Dim vRS3 As String
        vRS3 = "SELECT Code ,Label,CompanyCode "
        vRS3 = vRS3 & " FROM Unit "
        vRS3 = vRS3 & " WHERE CompanyCode " & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        vRS3 = vRS3 & " ORDER BY Code"

        GComboUnit.SetItemList(GData.GGData.MakeItemList(True, GGlobal.UI.Company.IsOtherConfigSuppliers(), vRS3, "Code", "CompanyCode", "Label"))

    End Sub


    ''' <summary>
    ''' Disposes the three combos when the form closes; any error during disposal is ignored.
    ''' </summary>
    Private Sub frmNewTicket_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        On Error Resume Next

        'V2.3.0
        GComboProduct.Dispose()
        GComboCustomer.Dispose()
        GComboUnit.Dispose()

    End Sub

    ''' <summary>
    ''' Window icon and the 32 by 32 picture both use the same resource name.
    ''' </summary>
    Private Sub LoadIcon()

        Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.Product-New")
        picTicket.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.Product-New", 32, 32)

    End Sub

    ''' <summary>
    ''' Texts come from message group 33, indexed by ELabel. The copy title appends the source code
    ''' and its unit range, for example "T1 2..5" for min unit 2 and source max unit 5.
    ''' </summary>
    Private Sub LoadMessage()

        'Titre
        If Copy = False Then
            Text = GGlobal.MMessage.FindMessage(33, ELabel.ETitle)
        Else
            Text = GGlobal.MMessage.FindMessage(33, ELabel.ETitleCopy) & " " & TicketCode.Value & " " & TicketMinunit & ".." & CopyTicket.MaxUnit
        End If

        'CmdOK
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK) 'NewLe Call Label

        'CmdCancel
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel) 'NewLe Call Label


        'Composants
        lblProductType.Text = GGlobal.MMessage.FindMessage(33, ELabel.ELlblProductType)
        lblCustomerType.Text = GGlobal.MMessage.FindMessage(33, ELabel.ELlblCustomerType)
        lblUnit.Text = GGlobal.MMessage.FindMessage(33, ELabel.ELlblUnit)
        lblMinUnit.Text = GGlobal.MMessage.FindMessage(33, ELabel.ELlblMinUnit)


    End Sub

    ''' <summary>
    ''' Each IsFieldValid call receives a condition and the caption of its field. Since VB's And
    ''' evaluates both sides, every field is checked and marked even after one fails. OK is enabled
    ''' only when all three combos show a label and the minimum unit is neither empty nor "0".
    ''' </summary>
    Private Sub UpdateContext()

        Dim vOKContext As Boolean
        vOKContext = True

        vOKContext = vOKContext And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(GComboProduct.GetSelectedLabel()) <> "", lblProductType)
        vOKContext = vOKContext And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(GComboCustomer.GetSelectedLabel()) <> "", lblCustomerType)
        vOKContext = vOKContext And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(GComboUnit.GetSelectedLabel()) <> "", lblUnit)

        vOKContext = vOKContext And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskMinUnit.Text) <> "" And Trim(mskMinUnit.Text) <> "0", lblMinUnit)
        cmdOK.Enabled = vOKContext

    End Sub

    ''' <summary>
    ''' All four Change handlers re-run UpdateContext, so the OK state follows each edit.
    ''' </summary>
    Private Sub GComboCustomer_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboCustomer.Change
        UpdateContext()
    End Sub

    Private Sub GComboProduct_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboProduct.Change
        UpdateContext()
    End Sub

    Private Sub GComboUnit_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GComboUnit.Change
        UpdateContext()
    End Sub

    Private Sub mskMinUnit_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskMinUnit.Change
        UpdateContext()
    End Sub

    Private Sub GComboProduct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) 

    End Sub
End Class
