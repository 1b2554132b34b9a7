' Lets the user create or edit one customer type record: its code, label, optional minimum and
' maximum age, and its localized labels. Load reads the existing record by company and code, fills
' the controls, and works out ownership and update permission. Every edit handler sets Modify and
' calls UpdateContext, which decides whether OK is enabled. OK writes the fields back and either
' adds the record or, inside one transaction, updates it, may rebuild dependent ticket labels, and
' rewrites the localized labels. Closing asks before discarding edits, unregisters the form from
' the main window and may reopen the list.
Imports GData
Imports GData.GCustomerType
Imports GData.GCustomerCategory
Imports GData.GEnterpriseLevel
Imports GData.GLoyaltyScheme
Imports GData.GCountryCode
Imports GData.GCollection
Imports GUI
Imports GUI.GDeclaration
Imports GUI.GMessageBox
Imports TorvoZo.Internationalization.IPFLabelManager
Imports TorvoZo.Internationalization.FGCulture
Imports TorvoZo.Internationalization.IFGAsXText
Imports GBasic

Friend Class mdiCustomerType
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller fills these before the form loads in edit mode, and Load passes them to
    ''' FindCustomerType to fetch the record.
    ''' </summary>
    Public CustomerTypeCode As New GBasic.GBString
    Public CustomerTypeCompanyCode As New GBasic.GBString
    Private CustomerType As New GCustomerType
    ''' <summary>
    ''' The caller sets this before Load: True gives a blank record with an editable code, False
    ''' edits an existing record.
    ''' </summary>
    Public Create As Boolean
    ''' <summary>
    ''' Set by every change handler and by the names manager, then cleared at the end of Load and
    ''' after a successful save; it gates both the save in OK and the exit prompt.
    ''' </summary>
    Private Modify As Boolean
    Private STicketUp, TTicketUp As String
    Private MDIKey As String
    ''' <summary>
    ''' True in create mode, for admins, or when the record has no external reference and belongs to
    ''' the current company; without it OK stays disabled and the title is marked read-only.
    ''' </summary>
    Private IsOwner As Boolean
    Private AllowUpd As Boolean

    ''' <summary>
    ''' Localized labels read in edit mode, handed to the names manager dialog and written back by
    ''' UpdateLanguageLabels.
    ''' </summary>
    Private LanguageLabels() As GData.GLabelView
    Private bUpdateLanguageLabels As Boolean

    ''' <summary>
    ''' Message numbers within message group 19, looked up through FindMessage.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETitleNew = 1
        ELFraId = 5
        ESTicketUp = 8
        ETTicketUp = 9
        ELAgeMin = 10
        ELAgeMax = 11
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = gGlobal.mdiMainForm
        gGlobal.mdiMainForm.Show()
        Form_Initialize_Renamed()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        gGlobal.MHelp.DisplayTopic(CInt(Me.Handle.ToInt32), "GUIData_CustomerType.htm")
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim ErrGErrorMessage As New GErrorMessage
        Dim MsgBox As New GMessageBox

        Dim DoCloseOnNo, NameTicket As Boolean
        Dim bRet As Boolean = True

        If Modify Then

            gGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
            CustomerType.CompanyCode.Value = gGlobal.UI.Company.Code.Value

            CustomerType.Code.Value = mskCode.Text

            ' Only an edit that changes the label can make ticket labels built from this type
            ' stale, so only that case asks about rebuilding them.
            If (Not (Create) And CustomerType.Label.Value <> Trim(Me.mskLabel.Text)) Then
                NameTicket = True
            Else
                NameTicket = False
            End If

            CustomerType.Label.Value = mskLabel.Text

            ' An empty age box is stored as -1, meaning no bound; Load skips filling a box whose
            ' stored value is -1.
            If GmskAgeMin.Text <> "" Then
                CustomerType.AgeMin = CInt(GmskAgeMin.Text)
            Else
                CustomerType.AgeMin = -1
            End If

            If gmskAgeMax.Text <> "" Then
                CustomerType.AgeMax = CInt(gmskAgeMax.Text)
            Else
                CustomerType.AgeMax = -1
            End If

            ' New records are added outside any transaction, and the ticket rebuild and localized
            ' label steps apply only to edits.
            If Create Then
                bRet = CustomerType.AddNew(True)
            Else
                ' The update, the optional ticket rebuild and the label rewrite share one
                ' transaction, and EndTransaction receives their combined result.
                GDataGDGlobal_definst.GD.BeginTransaction()
                bRet = CustomerType.Update(False)

                If bRet And NameTicket Then
                    Dim Tickets As GData.GCollectionGTicket = CustomerType.GetAllTickets
                    If Tickets.Count > 0 Then
                        ' DoCloseOnNo is set once the user agreed and the rebuild ran, so if a
                        ' later step fails the error is shown and the form still closes.
                        If GMessageBox.Question(STicketUp, TTicketUp, MsgBoxStyle.OkOnly) = MsgBoxResult.Yes Then
                            bRet = GDataGDGlobal_definst.GD.RebuildAllTicketLabelFromCategories(Tickets, False)
                            DoCloseOnNo = True
                        End If
                    End If
                End If

                If bRet And Me.bUpdateLanguageLabels Then
                    bRet = Me.UpdateLanguageLabels()
                End If

                GDataGDGlobal_definst.GD.EndTransaction(bRet)
            End If

            gGlobal.mdiMainForm.Cursor = Cursors.Default
        End If

        ' Modify is cleared before closing so the Closing handler skips its exit prompt; with no
        ' edits bRet stays True and the form simply closes.
        If bRet Then
            Modify = False
            Me.Close()

        Else

            GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            If DoCloseOnNo Then Me.Close()

        End If

    End Sub

    Private Sub mdiCustomerType_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        ' Focus failures are ignored so activation never raises an error.
        On Error Resume Next

        If Create Then
            Me.mskCode.Focus()
        Else
            Me.mskLabel.Focus()
        End If

    End Sub

    Private Sub Form_Initialize_Renamed()

        ' The main form's counter supplies a unique key: with a counter of 7, Str gives " 7", Trim
        ' makes "7", and the counter becomes 8 for the next form.
        MDIKey = Trim(Str(gGlobal.mdiMainForm.MDIKey))
        gGlobal.mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)

        gGlobal.mdiMainForm.MDIKey = gGlobal.mdiMainForm.MDIKey + 1
    End Sub

    Private Sub mdiCustomerType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' A cashier without this permission gets a read-only form, because UpdateContext starts
        ' from AllowUpd.
        AllowUpd = gGlobal.UI.Cashier.Allow("SGDCustomerTypeUpd")
        gGlobal.mdiMainForm.Cursor = Cursors.WaitCursor
        gGlobal.mdiMainForm.CenterMDI(Me)

        ' The mask is five "A" characters for long product codes and one otherwise, which limits
        ' how long a code can be.
        Me.mskCode.Mask = New String("A", IIf(GDataGDGlobal_definst.GD.IsLongProductCode, 5, 1))

        If Not (Create) Then
            lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            lblCodeValue.Visible = True
            mskCode.Visible = False
            ' If the lookup fails, the controls stay empty and IsOwner stays False, so OK remains
            ' disabled and the title shows read-only.
            If GDataGDGlobal_definst.GD.FindCustomerType(Me.CustomerTypeCompanyCode, Me.CustomerTypeCode, CustomerType) Then
                Me.lblCodeValue.Text = CustomerType.Code.Value
                Me.mskCode.Text = CustomerType.Code.Value
                Me.mskLabel.Text = CustomerType.Label.Value
                If CustomerType.AgeMax <> -1 Then Me.gmskAgeMax.Text = CustomerType.AgeMax.ToString()
                If CustomerType.AgeMin <> -1 Then Me.GmskAgeMin.Text = CustomerType.AgeMin.ToString()
                LanguageLabels = GData.GCustomerType.FindAllLabels(CustomerType.CompanyCode, CustomerType.Code)
                If gGlobal.UI.Cashier.IsAdmin Then
                    IsOwner = True
                Else
                    ' A non-admin owns only records that have no external reference and belong to
                    ' the current company.
                    IsOwner = (String.IsNullOrEmpty(CustomerType.ExternalRef.Value)) And (gGlobal.UI.Company.Code.Value = CustomerType.CompanyCode.Value)
                End If
                If IsOwner Then
                    Me.lblCompanyCode.Visible = True
                    Me.lblCompanyCodeValue.Visible = True
                    Me.lblCompanyCodeValue.Text = CustomerType.CompanyCode.Value
                Else
                    Me.lblCompanyCode.Visible = False
                    Me.lblCompanyCodeValue.Visible = False
                End If
            End If
        Else
            IsOwner = True
            lblCodeValue.Visible = False
            mskCode.Visible = True
            Me.lblCompanyCode.Visible = False
            Me.lblCompanyCodeValue.Visible = False
        End If

        ' This order matters: LoadMessage reads IsOwner, AllowUpd and the record code, and
        ' UpdateContext checks the filled controls.
        Me.LoadIcon()
        Me.LoadMessage()
        Me.UpdateContext()

        picCustomerType.BackColor = System.Drawing.SystemColors.Control

        ' Filling the controls above can raise their Change handlers, which set Modify; resetting
        ' it keeps an untouched form from prompting on exit.
        bUpdateLanguageLabels = False
        Modify = False

        ' The designed size becomes the minimum before the form is maximized.
        Me.MinimumSize = Me.Size
        Me.WindowState = FormWindowState.Maximized
        gGlobal.mdiMainForm.Cursor = Cursors.Default
    End Sub

    Private Sub mdiCustomerType_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim MsgBox As New GMessageBox

        ' Only unsaved edits to an existing record by a permitted user prompt; answering No
        ' cancels the close.
        If Modify And Not Create And AllowUpd Then
            If GMessageBox.Display(ETypeMessageBox.ETMBExit) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        If gGlobal.mdiMainForm.MDIs.Contains(MDIKey) Then gGlobal.mdiMainForm.MDIs.Remove(MDIKey)

        ' When returning to lists is on and the main form reports no open form of this type, this
        ' form hides and the customer type list is shown.
        If gGlobal.UI.ReturnList Then
            If Not gGlobal.mdiMainForm.IsOpen(Me.GetType) Then
                Me.Hide()
                gGlobal.ShowFormList(GetType(GUIData.frmCustomerTypeList))
            End If
        End If
    End Sub

    Private Sub LoadIcon()

        If Create Then
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Actions.ConsumerCategory-New")
            picCustomerType.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Actions.ConsumerCategory-New", 32, 32)
        Else
            Me.Icon = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetIcon("TorvoZo.Resources.Objects.ConsumerCategory")
            picCustomerType.Image = TorvoZo.Resources.ResourceAccessorNew.MyInstance.GetBitmap("TorvoZo.Resources.Objects.ConsumerCategory", 32, 32)
        End If
    End Sub

    Private Sub LoadMessage()

        If Create Then
            Me.Text = gGlobal.MMessage.FindMessage(19, ELabel.ETitleNew)
        Else
            Me.Text = gGlobal.MMessage.FindMessage(19, ELabel.ETitle) & " " & CustomerType.Code.Value
        End If

        ' The title is marked read-only when the user lacks ownership or update permission.
        If Not IsOwner Or Not AllowUpd Then
            Me.Text = Me.Text & " " & GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUReadOnly)
        End If

        Me.cmdHelp.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUHelp)
        Me.cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
        Me.cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUConfirm)
        Me.fraId.Text = gGlobal.MMessage.FindMessage(19, ELabel.ELFraId)
        Me.lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)

        Me.lblCompanyCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCompanyCode)

        Me.lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGULabel)
        Me.lblAgeMin.Text = gGlobal.MMessage.FindMessage(19, ELabel.ELAgeMin)
        Me.lblAgeMax.Text = gGlobal.MMessage.FindMessage(19, ELabel.ELAgeMax)

        Me.STicketUp = gGlobal.MMessage.FindMessage(19, ELabel.ESTicketUp)
        Me.TTicketUp = gGlobal.MMessage.FindMessage(19, ELabel.ETTicketUp)
    End Sub

    ''' <summary>
    ''' OK is enabled only with update permission, a non-blank code and label, a maximum above the
    ''' minimum when both ages are given, and ownership. Plain And evaluates every IsFieldValid call
    ''' even after bOk is already False. Example: min 18 and max 18 fails because 18 &gt; 18 is
    ''' False.
    ''' </summary>
    Private Sub UpdateContext()

        Dim bOk As Boolean

        bOk = AllowUpd

        bOk = bOk And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
        bOk = bOk And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)

        If GmskAgeMin.Text <> "" And gmskAgeMax.Text <> "" Then
            bOk = bOk And GUIGUIGlobal_definst.GU.IsFieldValid((CInt(gmskAgeMax.Text) > CInt(GmskAgeMin.Text)), lblAgeMin)
        End If

        ' The names manager works only on an existing record.
        cmdNamesManager.Enabled = Not (Create)
        bOk = bOk And IsOwner

        cmdOK.Enabled = bOk

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        Me.UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        Me.UpdateContext()
    End Sub

    Private Sub cmdNamesManager_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNamesManager.Click
        ' A True result from the dialog flags the labels so that OK rewrites them inside its
        ' transaction.
        If GUIData.frmNamesManager.Display(CustomerType.Code.Value, Me.mskLabel.Text, IsOwner And AllowUpd, LanguageLabels) Then
            Modify = True
            bUpdateLanguageLabels = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes every localized label of the record, then adds back each non-empty one, so labels
    ''' cleared in the dialog are removed. Any failing call returns False at once, and cmdOK passes
    ''' that result to EndTransaction.
    ''' </summary>
    Private Function UpdateLanguageLabels() As Boolean
        Dim Label As GLabelView
        If Not CustomerType.DeleteLocalizedLabels(False) Then
            Return False
        End If
        For Each Label In Me.LanguageLabels
            If (Not String.IsNullOrEmpty(Label.Label)) AndAlso (Not CustomerType.AddNewLocalizedLabel(Label, False)) Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub GmskAgeMin_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles GmskAgeMin.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub gmskAgeMax_Change(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles gmskAgeMax.Change
        Modify = True
        UpdateContext()
    End Sub

End Class
