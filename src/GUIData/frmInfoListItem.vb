''' <summary>
''' A dialog for creating or editing one item of an info list, together with its per-language
''' labels. Before showing it, the caller sets Create and InfoList, and for an edit also
''' InfoListItemCompanyCode and InfoListItemCode. Load fetches the item, fills the fields and sets
''' the captions. Each text change sets Modify and reruns UpdateContext, which decides whether OK is
''' enabled. OK writes the fields into InfoListItem and adds or updates it. It then rewrites the
''' localized labels in one transaction. After a successful create, InfoListItemCode holds the new
''' code.
''' </summary>
Friend Class frmInfoListItem
    Inherits System.Windows.Forms.Form

    Private MyForm As GUI.GForm = New GUI.GForm()

    Public InfoListItemCode As GBasic.GBString = New GBasic.GBString()
    Public InfoListItemCompanyCode As GBasic.GBString = New GBasic.GBString()
    Public InfoListItem As GData.GInfoListItem = New GData.GInfoListItem()
    Public InfoList As GData.GInfoList = New GData.GInfoList()

    ''' <summary>
    ''' Create selects new-item mode, Modify marks unsaved edits, and Cal records that Cancel
    ''' started the close so Closing can ask for confirmation.
    ''' </summary>
    Public Create As Boolean
    Public Modify As Boolean
    Public Cal As Boolean
    Private LanguageLabels() As GData.GLabelView
    ''' <summary>
    ''' Set only when the names manager accepts changes; without it OK leaves the localized labels
    ''' untouched.
    ''' </summary>
    Private bUpdateLanguageLabels As Boolean

    ''' <summary>
    ''' Values are message numbers within group 106 passed to FindMessage.
    ''' </summary>
    Private Enum ELabel
        ' Labels From GMessage
        ETitle = 0
        ELFraId = 5
        ETitleNew = 6
    End Enum

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Cal = True
        Me.Close()

    End Sub


    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim bReturn As Boolean
        Dim ErrorMsg As GUI.GErrorMessage = New GUI.GErrorMessage()

        bReturn = True

        ' With no edits, bReturn stays True and OK just closes without saving.
        If Modify Then
            GGlobal.mdiMainForm.Cursor = Cursors.WaitCursor

            ' The current company is always written, but UpdateContext keeps OK disabled for
            ' another company's item, so an existing item is never reassigned.
            InfoListItem.CompanyCode.Value = GGlobal.UI.Company.Code.Value

            InfoListItem.Code.Value = mskCode.Text

            InfoListItem.Label.Value = mskLabel.Text

            InfoListItem.InfoList_Code.Value = InfoList.Code.Value

            If Create Then
                bReturn = InfoListItem.AddNew(True)
                If bReturn Then
                    InfoListItemCode.Value = InfoListItem.Code.Value
                Else
                    ' Cleared on a failed create so the caller finds no code.
                    InfoListItemCode.Value = ""
                End If
            Else
                bReturn = InfoListItem.Update(True)
            End If
            ' Labels are rewritten only after the item itself was saved.
            If bReturn And bUpdateLanguageLabels Then
                bReturn = UpdateLanguageLabels()
            End If
            GGlobal.mdiMainForm.Cursor = Cursors.Default

        End If

        If bReturn Then
            Me.Close()
        Else
            ' On failure the form stays open and shows the data layer's last error.
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    Private Sub frmInfoListItem_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        If Create Then
            mskCode.Focus()
        Else
            mskLabel.Focus()
        End If

    End Sub


    Private Sub frmInfoListItem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim bReturn As Boolean

        Me.Cursor = Cursors.WaitCursor

        ' center the screen
        MyForm.Frm = Me
        MyForm.CenterScreen()

        ' In edit mode the code is shown read-only, but mskCode is still filled so the non-blank
        ' check in UpdateContext passes.
        If Not Create Then
            lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            lblCodeValue.Visible = True
            mskCode.Visible = False
            bReturn = GDataGDGlobal_definst.GD.FindInfoListItem(InfoListItemCompanyCode, InfoList.Code, InfoListItemCode, InfoListItem)
            If bReturn Then
                lblCodeValue.Text = InfoListItem.Code.Value
                mskCode.Text = InfoListItem.Code.Value
                mskLabel.Text = InfoListItem.Label.Value
            End If

            ' An item owned by another company gets a locked label and a visible company code.
            If (bReturn And (GGlobal.UI.Company.Code.Value <> InfoListItem.CompanyCode.Value)) Then
                mskLabel.GEnabled = False
                lblCompanyCode.Visible = True
                lblCompanyCodeValue.Visible = True
                lblCompanyCodeValue.Text = InfoListItem.CompanyCode.Value
            Else
                lblCompanyCode.Visible = False
                lblCompanyCodeValue.Visible = False
            End If

            ' Loaded only in edit mode; in create mode the array is not loaded, and the names
            ' manager button is disabled.
            LanguageLabels = GData.GInfoListItem.FindAllLabels(InfoListItem.CompanyCode, InfoListItem.Code, InfoListItem.InfoList_Code)
        Else
            InfoListItemCode.Value = ""
            lblCodeValue.Visible = False
            mskCode.Visible = True
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False
        End If

        LoadMessage()

        picPT.BackColor = System.Drawing.SystemColors.Control

        ' Reset after filling the text boxes, because those assignments raise Change events that
        ' set Modify.
        Modify = False
        Cal = False
        Me.Cursor = Cursors.Default
        UpdateContext()

    End Sub

    Private Sub frmInfoListItem_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim MsgBox As GUI.GMessageBox = New GUI.GMessageBox()

        ' The prompt appears only when an existing item was edited and then cancelled. Answering
        ' No keeps the form open and clears Cal, so a later close through OK is not prompted.
        If (Modify And Cal And (Not Create)) Then
            If (GUI.GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No) Then
                e.Cancel = True
                Cal = False
            End If
        End If

    End Sub

    Private Sub LoadMessage()

        If Create Then
            Text = GGlobal.MMessage.FindMessage(106, ELabel.ETitleNew)
        Else
            Text = GGlobal.MMessage.FindMessage(106, ELabel.ETitle) & " " & InfoListItem.Code.Value
        End If

        cmdCancel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)

        fraId.Text = GGlobal.MMessage.FindMessage(106, ELabel.ELFraId)

        lblCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lblCompanyCode.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        lblLabel.Text = GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)

    End Sub

    Private Sub UpdateContext()
        Dim bEnabled As Boolean

        cmdNamesManager.Enabled = Not Create

        bEnabled = True
        ' And rather than AndAlso, so both fields are always passed to IsFieldValid even when the
        ' first is blank.
        bEnabled = bEnabled And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
        bEnabled = bEnabled And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)

        ' Items of another company can never be saved from here.
        If ((Not Create) And (GGlobal.UI.Company.Code.Value <> InfoListItem.CompanyCode.Value)) Then
            bEnabled = False
        End If

        cmdOK.Enabled = bEnabled

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        UpdateContext()

    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        UpdateContext()

    End Sub

    Private Sub mskNum_Change()
        Modify = True
        UpdateContext()

    End Sub

    Private Sub cmdNamesManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNamesManager.Click
        ' The dialog edits LanguageLabels directly. A True result only flags that they must be
        ' saved on OK.
        If frmNamesManager.Display(InfoListItemCode.Value, mskLabel.Text, True, LanguageLabels) Then
            Modify = True
            bUpdateLanguageLabels = True
        End If
    End Sub

    Private Function UpdateLanguageLabels() As Boolean

        ' All localized labels are deleted and then the non-empty ones are re-added, with
        ' EndTransaction receiving the overall result. For example, three labels with one blank
        ' end as two rows. The first failed add stops the loop and passes False.
        GDataGDGlobal_definst.GD.BeginTransaction()
        UpdateLanguageLabels = InfoListItem.DeleteLocalizedLabels(False)
        If UpdateLanguageLabels Then
            For Each LanguageLabel As GData.GLabelView In LanguageLabels
                ' A blank label leaves that language with no row at all.
                If String.IsNullOrEmpty(LanguageLabel.Label) Then
                    Continue For
                Else
                    UpdateLanguageLabels = InfoListItem.AddNewLocalizedLabel(LanguageLabel, False)
                    If Not UpdateLanguageLabels Then
                        Exit For
                    End If
                End If
            Next
        End If
        GDataGDGlobal_definst.GD.EndTransaction(UpdateLanguageLabels)

    End Function
End Class
