' Shows a modal dialog for editing one GCoderHeating's print strobe, erase strobe, fast erase
' strobe, pressure and metamorphosis flag. ShowMe stores the arguments in the form's fields before
' showing it, so the Load handler can read them to translate labels, apply defaults and clamp each
' spinner to its CoderFamily setting's range. Edits are written back to the passed object only
' when OK is pressed, so Cancel leaves it unchanged. Toggling the metamorphosis box rebuilds the
' spinners and keeps the values already entered.
Imports GData.GDataProxy
Imports GData.GCoderHeating_Functions
Imports GData.GSupportType_Functions
Imports GData
Imports GBasic

Public Class frmCoderHeating
    Private _coderHeating As GCoderHeating
    Private _supportType As GSupportType
    ''' <summary>
    ''' When False, UpdateContext disables OK, making the dialog read-only.
    ''' </summary>
    Private _allowUpdate As Boolean
    Private _bCreate As Boolean
    ''' <summary>
    ''' Set only at the end of Load, so UpdateContext has no effect before then.
    ''' </summary>
    Private _bFormLoaded As Boolean

    ''' <summary>
    ''' Message number 234 is the group for this form, and an ELabel ordinal selects the text within
    ''' it.
    ''' </summary>
    Private Shared Function FindMsg(ByVal num As ELabel) As String
        Return GGlobal.MMessage.FindMessage(234, num)
    End Function

    ''' <summary>
    ''' Returns True only when the dialog closed with OK. By then cmdOK_Click has already updated
    ''' coderHeating in place.
    ''' </summary>
    Public Shared Function ShowMe(ByVal supportType As GSupportType, ByVal coderHeating As GCoderHeating, _
        ByVal bCreate As Boolean, ByVal allowUpdate As Boolean) As Boolean
        Dim visu As New frmCoderHeating

        visu._coderHeating = coderHeating
        visu._supportType = supportType
        visu._bCreate = bCreate
        visu._allowUpdate = allowUpdate

        Dim Result As System.Windows.Forms.DialogResult = visu.ShowDialog()
        visu.Dispose()
        If (Result <> System.Windows.Forms.DialogResult.OK) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Writes into the caller's object. CInt converts each spinner's Decimal value to an
        ' Integer.
        With _coderHeating
            .UseMetamorphosis = chkMetamorphosis.Checked
            .PrintStrobe = CInt(updPrintStrobe.Value)
            .EraseStrobe = CInt(updEraseStrobe.Value)
            .FastEraseStrobe = CInt(updFastEraseStrobe.Value)
            .Pressure = CInt(updPressure.Value)
        End With

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmCoderHeating_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadMessages()

        ' A new record starts without metamorphosis. Media that is not ThermoRewrite forces it off
        ' as well and locks the related controls.
        If _bCreate Then
            _coderHeating.UseMetamorphosis = False
        End If

        If Not _supportType.Kind.IsThermoRewrite Then
            _coderHeating.UseMetamorphosis = False
            chkMetamorphosis.Enabled = False
            lblEraseStrobe.Enabled = False
            updEraseStrobe.Enabled = False
        End If
        ' If this changes the box's state, CheckedChanged runs InitCoderSettings(False) first. The
        ' call with True that follows then re-seeds the spinners from the object.
        chkMetamorphosis.Checked = _coderHeating.UseMetamorphosis

        Call InitCoderSettings(True)
        _bFormLoaded = True
        UpdateContext()
    End Sub

    ''' <summary>
    ''' bInitValue True loads values from the object, or the defaults when creating. False keeps the
    ''' values shown and re-clamps them to the current ranges.
    ''' </summary>
    Private Sub InitCoderSettings(ByVal bInitValue As Boolean)
        updFastEraseStrobe.Enabled = chkMetamorphosis.Checked
        lblFastEraseStrobe.Enabled = chkMetamorphosis.Checked

        ' With metamorphosis on, the print strobe uses the FastPrintStrobe limits instead of
        ' PrintStrobe.
        If chkMetamorphosis.Checked Then
            InitNumericUpDown(updPrintStrobe, _coderHeating.CoderFamily.FastPrintStrobe, _coderHeating.PrintStrobe, bInitValue, _coderHeating.CoderFamily.FastPrintStrobe.DefaultValue)
        Else
            Dim defaultValue As Integer
            defaultValue = _coderHeating.CoderFamily.PrintStrobe.DefaultValue
            ' The mkThermo and cfLynx combination overrides the family default of 88. The same
            ' pair overrides the pressure default of 4. Both overrides apply only when creating.
            If _supportType.Kind.Value = GDevice.GDeclaration.MediaKindEnum.mkThermo And _coderHeating.CoderFamily.Value = GDevice.GDeclaration.CoderFamilyEnum.cfLynx Then
                defaultValue = 88
            End If
            InitNumericUpDown(updPrintStrobe, _coderHeating.CoderFamily.PrintStrobe, _coderHeating.PrintStrobe, bInitValue, defaultValue)
        End If
        InitNumericUpDown(updEraseStrobe, _coderHeating.CoderFamily.EraseStrobe, _coderHeating.EraseStrobe, bInitValue, _coderHeating.CoderFamily.EraseStrobe.DefaultValue)
        InitNumericUpDown(updFastEraseStrobe, _coderHeating.CoderFamily.FastEraseStrobe, _coderHeating.FastEraseStrobe, bInitValue, _coderHeating.CoderFamily.FastEraseStrobe.DefaultValue)
        If _coderHeating.CoderFamily.Pressure IsNot Nothing Then
            Dim defaultValue As Integer
            defaultValue = _coderHeating.CoderFamily.Pressure.DefaultValue
            If _supportType.Kind.Value = GDevice.GDeclaration.MediaKindEnum.mkThermo And _coderHeating.CoderFamily.Value = GDevice.GDeclaration.CoderFamilyEnum.cfLynx Then
                defaultValue = 4
            End If

            InitNumericUpDown(updPressure, _coderHeating.CoderFamily.Pressure, _coderHeating.Pressure, bInitValue, defaultValue)
        Else
            ' A family without a Pressure setting hides the pressure controls. InitNumericUpDown
            ' is not called for them.
            updPressure.Visible = False
            lblPressure.Visible = False
        End If
    End Sub

    Private Sub InitNumericUpDown(ByVal updown As NumericUpDown, ByVal coderSetting As GDevice.CoderSetting, ByVal value As Integer, ByVal bInitValue As Boolean, ByVal defaultValue As Integer)
        ' A missing setting leaves the control's range and value untouched.
        If coderSetting Is Nothing Then
            Exit Sub
        End If

        If bInitValue Then
            If _bCreate Then
                value = defaultValue
            End If
        Else
            value = CInt(updown.Value)
        End If

        ' The fallback is the setting's own DefaultValue, not the defaultValue argument. Example:
        ' switching the print strobe to a range of 0 to 100 while it shows 120 resets it to that
        ' setting's DefaultValue.
        If value < coderSetting.MinValue Or value > coderSetting.MaxValue Then
            value = coderSetting.DefaultValue
        End If

        ' Value is already clamped, so assigning it after Minimum and Maximum cannot fall outside
        ' the range.
        updown.Minimum = coderSetting.MinValue
        updown.Maximum = coderSetting.MaxValue
        updown.Value = value
    End Sub

    Private Sub UpdateContext()
        If _bFormLoaded Then
            Me.cmdOK.Enabled = _allowUpdate
        End If
    End Sub

    Private Enum ELabel
        Caption
        lblCoderFamily
        lblPrintStrobe
        lblEraseStrobe
        lblFastEraseStrobe
        lblPressure
        chkMetamorphosis
    End Enum

    Private Sub LoadMessages()
        cmdOK.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)

        Text = FindMsg(ELabel.Caption) + " - " + _coderHeating.CoderFamily.ToString

        ' When the cash desk is found, its label and code are added to the caption.
        If Not String.IsNullOrEmpty(_coderHeating.cashDesk_Code) Then
            Dim cd As GCashDesk = GDataProxy.GetCashDesk(New GCodeAndCompany(_coderHeating.cashDesk_Code, _coderHeating.CashDesk_CompanyCode))
            If Not cd Is Nothing Then
                Text = Text + " - " + cd.Label.Value + " (" + cd.Code.Value + ")"
            End If
        End If

        lblPrintStrobe.Text = FindMsg(ELabel.lblPrintStrobe)
        lblEraseStrobe.Text = FindMsg(ELabel.lblEraseStrobe)
        lblFastEraseStrobe.Text = FindMsg(ELabel.lblFastEraseStrobe)
        lblPressure.Text = FindMsg(ELabel.lblPressure)
        chkMetamorphosis.Text = FindMsg(ELabel.chkMetamorphosis)
    End Sub

    ''' <summary>
    ''' Passes False so that values typed before toggling are kept and only re-checked against the
    ''' new range.
    ''' </summary>
    Private Sub chkMetamorphosis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMetamorphosis.CheckedChanged
        Call InitCoderSettings(False)
    End Sub
End Class
