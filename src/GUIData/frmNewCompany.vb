' Creates a new company from an entered code and label, either as a plain company record or by
' applying a template chosen from the combo box. UpdateContext enables OK only while both fields
' hold non-blank text. Without a template, the company is added and initialised inside one
' transaction. With a template, the database is disconnected while the template is applied, then
' reconnected, and FinishTemplate completes the setup. Templates are offered only when no company
' exists yet. On success the company window opens and this form closes; on failure the data
' layer's error is displayed.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GUI
Imports GData
Imports GTemplate
Imports GUI.GDeclaration
Imports System.Drawing

Friend Class frmNewCompany
    Inherits System.Windows.Forms.Form

    Public CompanyCode As New GBasic.GBString
    Private MyForm As New GUI.GForm

    ''' <summary>
    ''' Values are message indexes passed to FindMessage together with 88 in LoadMessage, so gaps
    ''' between them are expected.
    ''' </summary>
    Private Enum ELabel 'Labels list
        ETitle = 0
        ELFraId = 4
        ELlblLabel = 6
        fraTemplate = 7
        lblTemplateDescription = 8
    End Enum

    Private Company As New GData.GCompany

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        If GGlobal.UI.ReturnList = True Then
            GGlobal.ShowAction = GGlobal.EShowAction.EShowList
        Else
            GGlobal.ShowAction = GGlobal.EShowAction.ECloseList
        End If

        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Despite its name, True here means success. It is handed to EndTransaction and then
        ' decides whether the company window opens.
        Dim Error_Renamed As Boolean
        Dim NewErrorMessage As GErrorMessage

        NewErrorMessage = New GErrorMessage

        Dim template As GTemplateData = TryCast(cboTemplate.SelectedItem, GTemplateData)

        ' The blank first combo item is a String, so TryCast yields Nothing and plain creation
        ' follows. Any real template takes the whole creation path and returns here.
        If Not template Is Nothing Then
            ApplyTemplate(template, mskCode.Text, mskLabel.Text)
            Return
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Company.Code.Value = mskCode.Text
        Company.Name.Value = mskLabel.Text

        UpgradeSupport.GDataGDGlobal_definst.GD.BeginTransaction()

        'Company
        Error_Renamed = Company.AddNew(False)

        ' Init runs only when AddNew succeeded, and its result replaces the flag before the
        ' transaction ends.
        If Error_Renamed Then
            Error_Renamed = Company.Init(False)
            UpgradeSupport.GDataGDGlobal_definst.GD.NumberOfCompany = CShort(UpgradeSupport.GDataGDGlobal_definst.GD.NumberOfCompany + 1)
        End If

        UpgradeSupport.GDataGDGlobal_definst.GD.EndTransaction(Error_Renamed)
        Me.Cursor = System.Windows.Forms.Cursors.Default

        If Error_Renamed Then
            'Show the company
            Dim FCompany As New mdiCompany

            FCompany.CompanyCode.Value = Company.Code.Value
            FCompany.Show()
            Me.Close()
        Else
            Call GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
        End If

    End Sub

    Private Sub ApplyTemplate(ByVal template As GTemplateData, ByVal newCompanyCode As String, ByVal companyLabel As String)
        Me.Cursor = Cursors.WaitCursor
        ' The connection is closed before the template is applied and reopened on both branches.
        ' When the template step fails, the reconnect result is not checked and the error is shown
        ' below.
        UpgradeSupport.GDataGDGlobal_definst.GD.DisconnectDB()

        If Not template.ApplyTemplate(newCompanyCode) Then
            UpgradeSupport.GDataGDGlobal_definst.GD.ConnectDB()
        Else
            If UpgradeSupport.GDataGDGlobal_definst.GD.ConnectDB() Then
                ' The company count rises and the company window opens only when reconnection and
                ' FinishTemplate both succeed. Any other outcome falls through to the cursor reset
                ' and error display.
                If FinishTemplate(newCompanyCode, companyLabel) Then
                    UpgradeSupport.GDataGDGlobal_definst.GD.NumberOfCompany = CShort(UpgradeSupport.GDataGDGlobal_definst.GD.NumberOfCompany + 1)
                    Me.Cursor = Cursors.Default
                    Dim F As New mdiCompany
                    F.CompanyCode.Value = newCompanyCode
                    F.Show()
                    Me.Close()
                    Return
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
        GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True)
    End Sub

    ''' <summary>
    ''' Sets the config period to run from today to the same day next year. It then locks and saves
    ''' the record FindCentral returns for the new code, renames the company to the entered label,
    ''' and refreshes labels for the default language. It returns False at the first failed lookup
    ''' or update, and steps already saved stay saved.
    ''' </summary>
    Private Function FinishTemplate(ByVal newCompanyCode As String, ByVal companyLabel As String) As Boolean

        Dim template As GCashDesk
        Dim c As GCompany
        Dim config As GData.GConfig

        config = GData.GConfig.Find()
        ' If no config is found, the dates are skipped without failing the setup.
        If Not config Is Nothing Then
            config.StartDate.Value = DateTime.Today
            config.EndDate.Value = DateTime.Today.AddYears(1)
            config.Update(True)
        End If

        template = New GCashDesk

        If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindCentral(New GBasic.GBString(newCompanyCode), template) Then
            Return False
        End If

        With template
            ' The lock is taken before Update so the save runs under this record's key.
            UpgradeSupport.GBasicGBGlobal_definst.GB.LockKey(template.lockKey)

            If Not .Update(True) Then
                Return False
            End If

        End With

        c = New GData.GCompany

        If Not UpgradeSupport.GDataGDGlobal_definst.GD.FindCompany(New GBasic.GBString(newCompanyCode), c) Then
            Return False
        End If

        With c
            .Name.Value = companyLabel
            If Not .Update(True) Then
                Return False
            End If
        End With

        UpgradeSupport.GDataGDGlobal_definst.GD.UpdateSystemLabelsWhenLanguageHasChanged()
        UpgradeSupport.GDataGDGlobal_definst.GD.UpdateMainLabelsFromLocalized(UpgradeSupport.GDataGDGlobal_definst.GD.DefaultLanguage)

        Return True
    End Function

    Private Sub frmNewCompany_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Any error from setting focus is ignored, so activation never raises.
        On Error Resume Next
        mskCode.Focus()
    End Sub

    Private Sub frmNewCompany_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        MyForm.Frm = Me
        MyForm.CenterScreen()

        'Load the labels
        LoadMessage()

        ' A count of zero means this is the first company. The empty string goes first so that "no
        ' template" is selectable and is the value TryCast rejects.
        If (UpgradeSupport.GDataGDGlobal_definst.GD.NumberOfCompany = 0) Then
            cboTemplate.Items.Add("")
            cboTemplate.Items.AddRange(GTemplateData.GetAllTemplates())
        Else
            fraTemplate.Enabled = False
        End If

        picCompany.BackColor = System.Drawing.SystemColors.Control

        'Load the context
        UpdateContext()
    End Sub

    Private Sub frmNewCompany_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Drops the form's object references once it has closed.
        Company = Nothing
        CompanyCode = Nothing
        MyForm = Nothing
    End Sub

    Private Sub LoadMessage()
        ' Form-specific texts come from message group 88 by ELabel index, while the shared
        ' captions come from the global translator.
        Me.Text = GGlobal.MMessage.FindMessage(88, ELabel.ETitle)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel) 'Cancel
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK) 'OK

        ' General information 
        fraId.Text = GGlobal.MMessage.FindMessage(88, ELabel.ELFraId)

        lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode) 'Code

        lblLabel.Text = GGlobal.MMessage.FindMessage(88, ELabel.ELlblLabel)

        fraTemplate.Text = GGlobal.MMessage.FindMessage(88, ELabel.fraTemplate)
        lblTemplateName.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUCode)
        lblTemplateDescription.Text = GGlobal.MMessage.FindMessage(88, ELabel.lblTemplateDescription)

    End Sub

    ''' <summary>
    ''' Both code and label must be non-blank after Trim; for example, a code of "  " becomes "" and
    ''' disables OK. And, not AndAlso, is used, so IsFieldValid runs for both labels even when the
    ''' first field fails.
    ''' </summary>
    Private Sub UpdateContext()
        Dim valid As Boolean
        Dim C_OK As Boolean

        C_OK = True
        'Code
        valid = (Trim(mskCode.Text) <> "")
        C_OK = C_OK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(valid, lblCode)

        'Label
        valid = (Trim(mskLabel.Text) <> "")

        C_OK = C_OK And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(valid, lblLabel)

        cmdOK.Enabled = C_OK
    End Sub

    '=========================================================================
    ' Controls events
    '=========================================================================

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        ' Validation is re-evaluated on every edit so the OK button tracks the current text.
        UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        UpdateContext()
    End Sub

    ''' <summary>
    ''' Shows the selected template's description and clears the box for the blank entry.
    ''' </summary>
    Private Sub cboTemplate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTemplate.SelectedIndexChanged
        Dim template As GTemplate.GTemplateData = TryCast(cboTemplate.SelectedItem, GTemplate.GTemplateData)

        If Not template Is Nothing Then
            txtTemplateDescription.Text = template.Description
        Else
            txtTemplateDescription.Text = ""
        End If
    End Sub
End Class
