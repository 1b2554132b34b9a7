' Shows a dialog for creating or editing one period type that belongs to a calendar. Before
' showing it, the caller sets Calendar and Create, and in edit mode also PeriodTypeCode. Load
' fills the fields and titles, and each edit sets Modify and rechecks whether OK may be pressed.
' OK copies the fields into PeriodType and calls AddNew or Update, and a successful create reports
' the new keys back through PeriodTypeCode and PeriodTypeCompanyCode. Cancel sets Cal so that
' Closing can ask for confirmation before edits are dropped.
Option Strict Off
Option Explicit On
Friend Class frmPeriodType
    Inherits System.Windows.Forms.Form
    '*****************************************************************************************************
    '*****************************************************************************************************
    '* System : General Ski System
    '* Module : Calendar
    '* Object : frmPeriodType
    '*****************************************************************************************************

    Public PeriodTypeCode As New GBasic.GBString ' Created period code
    Public PeriodTypeCompanyCode As New GBasic.GBString ' Created period company code
    ''' <summary>
    ''' Filled by FindPeriodType in edit mode, then overwritten from the form fields and the
    ''' calendar when OK saves.
    ''' </summary>
    Public PeriodType As New GData.GPeriodType ' Current period object

    Public Calendar As New GData.GCalendar ' Current calendar object

    ''' <summary>
    ''' Caller-set mode flag that must be assigned before the form loads, because Load, LoadMessage,
    ''' UpdateContext and Closing all branch on it.
    ''' </summary>
    Public Create As Boolean ' True if creation else False
    ''' <summary>
    ''' Load resets this to False after filling the text boxes, so only user edits that come later
    ''' count as modifications.
    ''' </summary>
    Public Modify As Boolean ' True if modifications else False
    ''' <summary>
    ''' Set only by the Cancel button, which lets Closing tell a cancel apart from other ways of
    ''' closing.
    ''' </summary>
    Public Cal As Boolean ' True if cancel

    Private MyForm As New GUI.GForm

    ''' <summary>
    ''' Message numbers that are looked up with FindMessage in the period type message domain.
    ''' </summary>
    Private Enum ELabel
        ETitlePriceCalendar = 0
        ELFraId = 6
        ETitleNewPriceCalendar = 7
        ETitleNewShowCalendar = 8
        ETitleShowCalendar = 9
    End Enum

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cal = True
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Starts as True, so if nothing was modified OK just closes the form without saving.
        Dim Rep As Boolean = True
        Dim TempError As New GUI.GErrorMessage

        If Modify = True Then

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Field initialization
            PeriodType.CompanyCode.Value = Calendar.CompanyCode.Value
            PeriodType.Code.Value = mskCode.Text
            PeriodType.Label.Value = mskLabel.Text
            PeriodType.Calendar_Code.Value = Calendar.Code.Value
            PeriodType.Calendar_Type = Calendar.CType

            ' Create ?
            If Create = True Then
                ' Yes
                Rep = PeriodType.AddNew(True)

                ' When AddNew fails, both keys are cleared, so the caller reads empty codes.
                If Rep = True Then
                    PeriodTypeCode.Value = PeriodType.Code.Value
                    PeriodTypeCompanyCode.Value = PeriodType.CompanyCode.Value
                Else
                    PeriodTypeCode.Value = ""
                    PeriodTypeCompanyCode.Value = ""
                End If
            Else
                ' No
                Rep = PeriodType.Update(True)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        ' Did it work ?
        If Rep = True Then
            ' Yes
            ' Close
            Me.Close()
        Else
            ' No
            ' Display error message
            Call TempError.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
        End If

    End Sub


    '******************************************************************************************************
    '* Event   : Activated
    '* Purpose : Form activation
    '******************************************************************************************************
    Private Sub frmPeriodType_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        ' Focus calls here are allowed to fail silently, and the handler runs again each time the
        ' form is activated.
        On Error Resume Next

        ' First focus
        If Create = True Then
            mskCode.Focus()
        Else
            mskLabel.Focus()
        End If
    End Sub

    Private Sub frmPeriodType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Dim Rep As Boolean

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Form initialization
        MyForm.Frm = Me
        Call MyForm.CenterScreen()

        ' In edit mode the code is shown as a read-only label, because it is the lookup key and
        ' cannot be changed.
        If Create = False Then
            lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            lblCodeValue.Visible = True
            mskCode.Visible = False
            Rep = UpgradeSupport.GDataGDGlobal_definst.GD.FindPeriodType(Calendar.CompanyCode, Calendar.Code, Calendar.CType, PeriodTypeCode, PeriodType)
            ' If the lookup fails, the text boxes stay empty, so UpdateContext leaves OK disabled.
            If Rep = True Then
                lblCodeValue.Text = PeriodType.Code.Value
                mskCode.Text = PeriodType.Code.Value
                mskLabel.Text = PeriodType.Label.Value
            End If
            ' A period type whose calendar belongs to another company than the current one is
            ' shown read-only, with the owning company's code displayed. UpdateContext disables OK
            ' for the same case.
            If (Rep = True) And (GGlobal.UI.Company.Code.Value <> Calendar.CompanyCode.Value) Then
                mskLabel.GEnabled = False
                lblCompanyCode.Visible = True
                lblCompanyCodeValue.Visible = True
                lblCompanyCodeValue.Text = Calendar.CompanyCode.Value
            Else
                lblCompanyCode.Visible = False
                lblCompanyCodeValue.Visible = False
            End If

        Else
            PeriodTypeCode.Value = ""
            PeriodTypeCompanyCode.Value = ""
            lblCodeValue.Visible = False
            mskCode.Visible = True
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False
        End If

        LoadMessage()

        picPT.BackColor = System.Drawing.SystemColors.Control
        ' Setting the text boxes above raises their Change events, which set Modify, so it is
        ' cleared here after loading.
        Modify = False
        Cal = False

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Context's update
        Call UpdateContext()
    End Sub

    Private Sub LoadMessage()
        ' Form's labels initialization
        If Create = True Then
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice Then
                Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPeriodType, ELabel.ETitleNewPriceCalendar)
            Else
                Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPeriodType, ELabel.ETitleNewShowCalendar)
            End If
        Else
            If Calendar.CType = GData.GDeclaration.ECalendarType.ECATPrice Then
                Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPeriodType, ELabel.ETitlePriceCalendar)
            Else
                Me.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPeriodType, ELabel.ETitleShowCalendar)
            End If
            ' In edit mode the period type code is appended to the title.
            Me.Text = Me.Text & " " & PeriodTypeCode.Value
        End If

        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUNew)

        fraId.Text = GGlobal.MMessage.FindMessage(EUIDataDomain.EUIDDPeriodType, ELabel.ELFraId)
        lblCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCode)
        lblCompanyCode.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCompanyCode)
        lblLabel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGULabel)

    End Sub

    ''' <summary>
    ''' Enables OK only when both the code and the label are non-blank after trimming. For example,
    ''' a code of "  " trims to "" and is invalid.
    ''' </summary>
    Private Sub UpdateContext()
        Dim Rep As Boolean = True

        ' Update cmdOK
        Rep = Rep And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Trim(mskCode.Text) <> ""), lblCode)
        ' VB And does not short-circuit, so IsFieldValid runs for both fields even after the first
        ' one fails.
        Rep = Rep And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid((Trim(mskLabel.Text) <> ""), lblLabel)

        ' Editing another company's period type is blocked here even when both fields are valid.
        If Create = False And GGlobal.UI.Company.Code.Value <> Calendar.CompanyCode.Value Then
            Rep = False
        End If

        ' Update of the OK button
        cmdOK.Enabled = Rep

    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        ' Any keystroke marks the form as modified, even one that restores the original text.
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub mskLabel_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskLabel.Change
        Modify = True
        Call UpdateContext()
    End Sub

    Private Sub frmPeriodType_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim TempMessageBox As New GUI.GMessageBox
        Dim Answer As MsgBoxResult

        ' The prompt appears only when an existing period type was edited and the user pressed
        ' Cancel. Creation and OK-driven closes skip it.
        If Modify = True And Cal = True And Create = False Then
            Answer = TempMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel)

            ' Do you want to save ?
            If Answer = MsgBoxResult.No Then
                ' No
                e.Cancel = True
                ' Cal is reset so that a later close that Cancel did not start does not show the
                ' prompt again.
                Cal = False
            End If
        End If
    End Sub
End Class
