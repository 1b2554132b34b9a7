' Edits one validity record in a dialog. On load it decides whether the record is new and whether
' the current cashier may change it, then fills the controls and loads the record's localized
' labels. Each control change runs UpdateContext, which enables OK only when permissions allow and
' required fields are filled, and sets Modify. OK copies the fields back into the record and,
' inside one data transaction, adds or updates it and rewrites its localized labels. When the
' label text changed, it may also rebuild ticket labels.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmValidity
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Message codes passed to GetMessage, which looks them up in message group 159.
	''' </summary>
	Private Enum EfrmValidity
		ETitle = 0
		EUsage = 1
        ESTicketUp = 2
        ETTicketUp = 3
        ERefUnit = 4
	End Enum
	
	Public Validity As GData.GValidity
	
	Private Create As Boolean
	Private AllowUpd As Boolean
	Private IsOwner As Boolean
	Private Modify As Boolean
	Private LanguageLabels() As GData.GLabelView
	
	Private Sub frmValidity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' A Usage of 0 marks a record not yet stored. Create then shows the editable code mask
        ' instead of the fixed code label.
        Create = (Validity.Usage = 0)

        ' Admins own every record. Other cashiers own only records with no external reference that
        ' belong to the current company.
        If GGlobal.UI.Cashier.IsAdmin Then
            IsOwner = True
        Else
            IsOwner = (String.IsNullOrEmpty(Validity.ExternalRef.Value)) And (GGlobal.UI.Company.Code.Value = Validity.CompanyCode.Value)
        End If
        Me.AllowUpd = GGlobal.UI.Cashier.Allow("SGDUnitUpd")

        Me.GEComboRef.Language = UpgradeSupport.GBasicGBGlobal_definst.GB.Language
        Me.GEComboRef.DatabaseName = UpgradeSupport.GDataGDGlobal_definst.GD.MMessage.Source
        Me.GEComboRef.Domain = CStr(66)

        Me.lblCodeValue.Visible = Not Create
        Me.mskCode.Visible = Create

        ' Format "00" pads the usage, so 7 is shown as "07".
        Me.lblCodeValue.Text = Validity.Usage.ToString("00")
        Me.mskLabel.Text = Validity.Label.Value
        Me.mskRef.Text = Me.Validity.NumberOfRefUnit.Value
        Me.GEComboRef.BoundText = Me.Validity.RefUnit

        ' Loaded once here, then shared with the names manager and written back by
        ' UpdateLanguageLabels.
        Me.LanguageLabels = GData.GValidity.FindAllLabels(Me.Validity.CompanyCode, Me.Validity.Code, Me.Validity.Usage)

        Me.LoadMessage()
        UpdateContext()

        ' Clears any Modify flag set while the controls were being filled, so only user edits lead
        ' to a save.
        Me.Modify = False

    End Sub

    Private Sub LoadMessage()
        Dim Mt As GUI.GTranslator

        Mt = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator

        ' The title is the dialog message, " - ", then either the "new" text or the code followed
        ' by the two-digit usage, plus a read-only marker when editing is not allowed.
        Text = GetMessage(EfrmValidity.ETitle) & " - "

        If Create Then
            Text = Text & Mt.GetCleanMessage(Mt.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew))
        Else
            Text = Text & Validity.Code.Value & Validity.Usage.ToString("00")
        End If

        If Not (IsOwner And Me.AllowUpd) Then
            Text = Text & " " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUReadOnly)
        End If

        Me.cmdOK.Text = Mt.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        Me.cmdCancel.Text = Mt.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        Me.lblLabel.Text = Mt.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)
        Me.lblCode.Text = GetMessage(EfrmValidity.EUsage)
        Me.lblRefUnit.Text = GetMessage(EfrmValidity.ERefUnit)

        Mt = Nothing

    End Sub


    Private Function GetMessage(ByVal code As frmValidity.EfrmValidity) As String

        GetMessage = GGlobal.MMessage.FindMessage(159, CInt(code))

    End Function

    Private Sub UpdateContext()
        Dim Context As Boolean

        ' Every IsFieldValid call below still runs after an earlier failure, because And does not
        ' short-circuit, so each required field is checked against its label.
        Context = (IsOwner And AllowUpd)

        If Create Then
            ' AndAlso keeps CInt from running on an empty code. A code of 0 is rejected because 0
            ' means the record is not created.
            Context = Context And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Not String.IsNullOrEmpty(Me.mskCode.Text.Trim)) AndAlso (CInt(Me.mskCode.Text) <> 0), lblCode)
        End If

        Context = Context And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", Me.lblLabel)

        Context = Context And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not String.IsNullOrEmpty(Me.GEComboRef.BoundText), Me.lblRefUnit)

        cmdOK.Enabled = Context
        ' Localized names can only be managed for a record that is already stored.
        cmdNamesManager.Enabled = Not Create

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click


        Dim Success As Boolean
        Dim Modif As Boolean
        Dim Box As GUI.GMessageBox

        Success = True
        Box = New GUI.GMessageBox
        ' Compares the stored label with the trimmed text before it is overwritten. The result
        ' later decides whether tickets are offered a label rebuild.
        Modif = Me.Validity.Label.Value <> Trim(mskLabel.Text())
        ' With no edits, nothing is written and Success stays True, so the dialog just closes with
        ' OK.
        If Me.Modify Then
            Me.Validity.Label.Value = mskLabel.Text

            If Not String.IsNullOrEmpty(Me.GEComboRef.BoundText) Then
                Me.Validity.RefUnit = CInt(Me.GEComboRef.BoundText)
            Else
                ' An empty unit falls back to month, and an empty count falls back to 0.
                Me.Validity.RefUnit = GData.GDeclaration.ERefUnit.ERUMonth
            End If

            If Not String.IsNullOrEmpty(Me.mskRef.Text) Then
                Me.Validity.NumberOfRefUnit.Value = CDbl(Me.mskRef.Text)
            Else
                Me.Validity.NumberOfRefUnit.Value = 0
            End If

            ' All writes up to EndTransaction share one transaction, which Success then commits or
            ' rolls back.
            UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()

            If Create Then

                ' The usage code is only taken from the mask when creating; existing records keep
                ' theirs.
                Me.Validity.Usage = CInt(Me.mskCode.Text)
                Success = Me.Validity.AddNew(False)

            Else

                Success = Me.Validity.Update(False)

                If Success Then

                    ' Localized labels are rewritten only after the record update succeeds, and
                    ' only on the update path.
                    Success = UpdateLanguageLabels()

                End If

            End If

            If Success And Modif Then
                Dim Tickets As GData.GCollectionGTicket
                Tickets = Me.Validity.GetAllTickets

                If Tickets.Count > 0 Then
                    If MsgBoxResult.Yes = GUI.GMessageBox.Question(GetMessage(EfrmValidity.ESTicketUp), GetMessage(EfrmValidity.ETTicketUp), MsgBoxStyle.OkOnly) Then
                        Success = UpgradeSupport.GDataGDGlobal_definst.GD.RebuildAllTicketLabelFromCategories(Tickets, False)
                    End If
                End If

            End If

            UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(Success)

            End If

        If Success Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            Modify = False
            Close()
        Else
            ' On failure the form stays open with Modify still set, so the user can retry.
            GUI.GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Deletes every localized label and then reinserts the entries whose text is not empty. The
    ''' first failure returns False and leaves the rollback to the transaction opened in
    ''' cmdOK_Click.
    ''' </summary>
    Private Function UpdateLanguageLabels() As Boolean
        Dim LocalizedLabel As GData.GLabelView

        If Not Validity.DeleteLocalizedLabels(False) Then

            Return False

        End If

        For Each LocalizedLabel In LanguageLabels

            If Not String.IsNullOrEmpty(LocalizedLabel.Label) Then

                If Not Validity.AddNewLocalizedLabel(LocalizedLabel, False) Then

                    Return False

                End If

            End If

        Next LocalizedLabel

        Return True

    End Function

    Private Sub mskLabel_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles mskLabel.Change
       
        UpdateContext()
        Me.Modify = True

    End Sub

    Private Sub mskCode_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles mskCode.Change

        UpdateContext()
        Me.Modify = True

    End Sub

    Private Sub cmdNamesManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNamesManager.Click
        Dim Modif As Boolean

        ' Passes whether editing is allowed along with the shared label array. The return value
        ' tells whether anything was changed.
        Modif = frmNamesManager.Display(Me.lblCodeValue.Text, Me.mskLabel.Text, Me.IsOwner And Me.AllowUpd, LanguageLabels)

        If Modif Then

            Me.Modify = True

        End If

    End Sub

    Private Sub mskRef_Change(ByVal Sender As Object, ByVal e As GXNumeric.GNumeric.ChangeEventArgs) Handles mskRef.Change
        UpdateContext()
        Me.Modify = True


    End Sub

    Private Sub GEComboRef_Change(ByVal Sender As Object, ByVal e As System.EventArgs) Handles GEComboRef.Change
        UpdateContext()
        Me.Modify = True
    End Sub
End Class
