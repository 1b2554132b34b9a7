' Edits one "more info" field definition: on load it either fetches an existing record or starts a
' new one, then fills the controls that match the field's type. On OK it writes those control
' values back into MoreInfo by type, validates the default value, and adds or updates the record.
' The form keeps its state in fields shared across handlers (Create, Modify, FirstTime, IsOwner,
' AllowUpd, MDIKey). Load clears Modify only after every control is filled. Closing asks for
' confirmation only when Modify is set, the record is not new and AllowUpd is true, and it always
' removes the form's key from the main form's MDI collection.
Imports GBasic
Imports GData
Imports GUI

Partial Friend Class mdiMoreInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes without saving; any prompt about unsaved changes comes from the Closing handler.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Opens this form's help topic, passing the window handle as a 32-bit integer owner.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        MHelp.DisplayTopic(Me.Handle.ToInt32, "GUIData_MoreInfo.htm")
    End Sub


    ''' <summary>
    ''' Closes at once when nothing was modified. Otherwise it copies the controls into MoreInfo,
    ''' validates the default, and saves. The form closes only if every step succeeds.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        If Modify Then

            Dim bValid As Boolean

            ' The wait cursor is restored after the save attempt, whatever its outcome.
            mdiMainForm.Cursor = Cursors.WaitCursor

            ' The type comes from the combo's bound text; CShort throws if that text is empty or
            ' not numeric.
            MoreInfo.MIType = CShort(GEComboType.BoundText)
            ' The company code is set only for a new record, so an existing record keeps its
            ' owning company.
            If Create Then MoreInfo.CompanyCode.Value = UI.Company.Code.Value

            MoreInfo.Code.Value = mskCode.Text
            MoreInfo.Label.Value = mskLabel.Text
            ' Visible is stored as True whenever the checkbox is hidden; otherwise it follows the
            ' check state.
            MoreInfo.Visible.Value = Not chkVisible.Visible Or chkVisible.CheckState = CheckState.Checked
            MoreInfo.ProcessType = CShort(GEComboProcess.BoundText)
            MoreInfo.PersonalData.Value = chkPersonalData.Checked

            'Saving
            Select Case MoreInfo.MIType

                ' Each bound and the default are cleared before parsing. An empty or unparsable
                ' box therefore stores an empty string instead of keeping the old value. For
                ' example, min text "abc" fails TryParse and MinValue stays "".
                Case GData.GDeclaration.EMoreInfoType.EMITInteger

                    MoreInfo.MinValue.Value = ""
                    MoreInfo.MaxValue.Value = ""
                    MoreInfo.DefaultValue.Value = ""
                    Dim i As Integer
                    If Integer.TryParse(gNumMinValue.Text, i) Then MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(i)
                    If Integer.TryParse(gNumMaxValue.Text, i) Then MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(i)
                    If Integer.TryParse(gNumDefaultValue.Text, i) Then MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(i)

                ' Same pattern as Integer, but parsed as Long so values beyond the Int32 range are
                ' kept.
                Case GData.GDeclaration.EMoreInfoType.EMITLong

                    MoreInfo.MinValue.Value = ""
                    MoreInfo.MaxValue.Value = ""
                    MoreInfo.DefaultValue.Value = ""
                    Dim i As Long
                    If Long.TryParse(gNumMinValue.Text, i) Then MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(i)
                    If Long.TryParse(gNumMaxValue.Text, i) Then MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(i)
                    If Long.TryParse(gNumDefaultValue.Text, i) Then MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(i)

                ' Parsed as ULong, so negative text such as "-5" fails TryParse and leaves that
                ' bound empty.
                Case GData.GDeclaration.EMoreInfoType.EMITUlong

                    MoreInfo.MinValue.Value = ""
                    MoreInfo.MaxValue.Value = ""
                    MoreInfo.DefaultValue.Value = ""
                    Dim i As ULong
                    If ULong.TryParse(gNumMinValue.Text, i) Then MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(i)
                    If ULong.TryParse(gNumMaxValue.Text, i) Then MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(i)
                    If ULong.TryParse(gNumDefaultValue.Text, i) Then MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(i)

                ' The selected calendar's code and suffix become the list reference; this type has
                ' no default.
                Case GData.GDeclaration.EMoreInfoType.EMITShow

                    MoreInfo.InfoList_CompanyCode.Value = gComboCalendar.GetSelectedSuffix()
                    MoreInfo.InfoListCode.Value = gComboCalendar.GetSelectedCode()
                    MoreInfo.DefaultValue.Value = ""

                ' The date part is always stored first in EMITDate form. If the matching time box
                ' also parses, that value is overwritten with an EMITDateTime string that combines
                ' the date box's day with the time box's hour, minute and second. An unparsable
                ' time box silently leaves the date-only value.
                Case GData.GDeclaration.EMoreInfoType.EMITDate, GData.GDeclaration.EMoreInfoType.EMITDateTime

                    MoreInfo.MinValue.Value = ""
                    MoreInfo.MaxValue.Value = ""
                    MoreInfo.DefaultValue.Value = ""
                    ' tm_Date and tm_Time are reused for all three pairs; each TryParse overwrites
                    ' them.
                    Dim tm_Date, tm_Time As Date
                    If Date.TryParse(gMskMinDate.Text, tm_Date) Then
                        MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(New Date(tm_Date.Year, tm_Date.Month, tm_Date.Day), GData.GDeclaration.EMoreInfoType.EMITDate)
                        If Date.TryParse(gMskMinTime.Text, tm_Time) Then MoreInfo.MinValue.Value = GMoreInfo.GetStringValue(New Date(tm_Date.Year, tm_Date.Month, tm_Date.Day, tm_Time.Hour, tm_Time.Minute, tm_Time.Second), GData.GDeclaration.EMoreInfoType.EMITDateTime)
                    End If
                    If Date.TryParse(gMskMaxDate.Text, tm_Date) Then
                        MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(New Date(tm_Date.Year, tm_Date.Month, tm_Date.Day), GData.GDeclaration.EMoreInfoType.EMITDate)
                        If Date.TryParse(gMskMaxTime.Text, tm_Time) Then MoreInfo.MaxValue.Value = GMoreInfo.GetStringValue(New Date(tm_Date.Year, tm_Date.Month, tm_Date.Day, tm_Time.Hour, tm_Time.Minute, tm_Time.Second), GData.GDeclaration.EMoreInfoType.EMITDateTime)
                    End If
                    If Date.TryParse(gMskDefaultDate.Text, tm_Date) Then
                        MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(New Date(tm_Date.Year, tm_Date.Month, tm_Date.Day), GData.GDeclaration.EMoreInfoType.EMITDate)
                        If Date.TryParse(gMskDefaultTime.Text, tm_Time) Then MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(New Date(tm_Date.Year, tm_Date.Month, tm_Date.Day, tm_Time.Hour, tm_Time.Minute, tm_Time.Second), GData.GDeclaration.EMoreInfoType.EMITDateTime)
                    End If

                ' A Boolean field stores only a default, taken from the checkbox.
                Case GData.GDeclaration.EMoreInfoType.EMITBoolean

                    MoreInfo.DefaultValue.Value = GMoreInfo.GetStringValue(chkDefaultBoolean.Checked)

                ' Text and List share the length bounds and the free-text default; CShort throws
                ' if a length box is empty or not numeric.
                Case GData.GDeclaration.EMoreInfoType.EMITText, GData.GDeclaration.EMoreInfoType.EMITList

                    MoreInfo.MinLength = CShort(gNumMinLength.Text)
                    MoreInfo.MaxLength = CShort(gNumMaxLength.Text)
                    MoreInfo.DefaultValue.Value = gMskDefaultText.Text

                    ' A List field refers to the info list picked in gComboList; FreeEdit allows
                    ' values outside that list.
                    If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITList Then

                        MoreInfo.InfoList_CompanyCode.Value = gComboList.GetSelectedSuffix()
                        MoreInfo.InfoListCode.Value = gComboList.GetSelectedCode()
                        MoreInfo.FreeEdit.Value = chkListOutside.Checked

                    Else

                        MoreInfo.MultiLine.Value = chkStringMultiLine.Checked

                        ' Format and regular expression are mutually exclusive, so saving one
                        ' clears the other. With no constraint type selected, both keep their
                        ' previous values.
                        If Not comboFormatType.SelectedItem Is Nothing Then
                            ' The selected item's Code is converted to an integer and then to the
                            ' constraint enum.
                            Select Case CType(CInt(CType(comboFormatType.SelectedItem, GItem).Code), EConstraintType)
                                Case EConstraintType.Format
                                    MoreInfo.Format.Value = gMskConstraint.Text
                                    MoreInfo.RegExp.Value = ""
                                Case EConstraintType.RegExpr
                                    MoreInfo.Format.Value = ""
                                    MoreInfo.RegExp.Value = gMskConstraint.Text
                            End Select
                        End If

                    End If

                ' A Photo field has no default.
                Case GData.GDeclaration.EMoreInfoType.EMITPhoto
                    MoreInfo.DefaultValue.Value = ""
            End Select

            ' An empty default skips validation and counts as OK.
            Dim res As GMoreInfo.EMIValidationStatus = GMoreInfo.EMIValidationStatus.OK
            If MoreInfo.DefaultValue.Value <> "" Then
                res = MoreInfo.IsValidStringValue(MoreInfo.DefaultValue.Value)
            End If

            ' bValid starts as the validation result and is replaced by the save result in the OK
            ' branch. In the other branches it stays False, so the form stays open.
            bValid = res = GMoreInfo.EMIValidationStatus.OK
            Select Case res

                Case GMoreInfo.EMIValidationStatus.OK
                    If Create Then
                        bValid = MoreInfo.AddNew(True)
                    Else
                        bValid = MoreInfo.Update(True)
                    End If

                    ' Language labels are written only after a successful save and only when
                    ' bUpdateLanguageLabels is set.
                    If bValid And bUpdateLanguageLabels Then
                        bValid = UpdateLanguageLabels()
                    End If

                    If Not bValid Then
                        ' A failure in either the save or the label update shows the data layer's
                        ' current error.
                        GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
                    End If

                ' MultiLine status gets its own message, number 23; every other non-OK status
                ' shares the constraints message.
                Case GMoreInfo.EMIValidationStatus.MultiLine
                    Dim tm_Msg As String = MMessage.FindMessage(EMessage.EMoreInfo, 23)
                    Dim tm_Title As String = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.EErrorDefaultTitle)
                    MsgBox(tm_Msg, MsgBoxStyle.Exclamation, tm_Title)

                Case Else
                    Dim tm_Msg As String = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.EErrorDefaultWithConstraints)
                    Dim tm_Title As String = MMessage.FindMessage(EMessage.EMoreInfo, ELabel.EErrorDefaultTitle)
                    MsgBox(tm_Msg, MsgBoxStyle.Exclamation, tm_Title)

            End Select

            mdiMainForm.Cursor = Cursors.Default

            ' Modify is cleared before Close so the Closing handler does not ask to discard
            ' changes that were just saved.
            If bValid Then

                Modify = False
                Me.Close()

            End If

        Else

            Me.Close()

        End If

    End Sub


    ''' <summary>
    ''' Refreshes the context on every activation. Focus is set only on the first activation after
    ''' Load: to the code box for a new record, or to the label box when editing, since the code is
    ''' then shown read-only.
    ''' </summary>
    Private Sub mdiMoreInfo_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        UpdateContext()

        If FirstTime Then

            FirstTime = False

            If Create Then
                Me.mskCode.Focus()
            Else
                Me.mskLabel.Focus()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Takes this form's key from the main form's counter, registers the form under it, and
    ''' increments the counter so the next form gets a distinct key. With a counter of 3, Str gives
    ''' " 3", Trim makes it "3", and the counter becomes 4.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()

        MDIKey = Trim(Str(mdiMainForm.MDIKey))

        mdiMainForm.MDIs.Add(Me, MDIKey, Nothing, Nothing)
        mdiMainForm.MDIKey = mdiMainForm.MDIKey + 1

    End Sub

    ''' <summary>
    ''' Loads the record, fills the controls for its type, applies the owner restrictions, and only
    ''' then clears Modify and maximizes the form.
    ''' </summary>
    Private Sub mdiMoreInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Size = New Size(659, 446)

        ' AllowUpd comes from the current cashier's permission; Closing uses it to decide whether
        ' to prompt.
        AllowUpd = UI.Cashier.Allow("SGDMoreInfoUpd")

        mdiMainForm.Cursor = Cursors.WaitCursor

        mdiMainForm.CenterMDI(Me)

        'Get more info
        If Create Then
            ' A new record is always owned by whoever creates it.
            IsOwner = True
        ElseIf Not UpgradeSupport.GDataGDGlobal_definst.GD.FindMoreInfo(MoreInfoCompanyCode, MoreInfoCode, MoreInfo) Then
            GErrorMessage.Display(UpgradeSupport.GDataGDGlobal_definst.GD.Error, True, "", "", Nothing)
            Create = True
        End If

        'Initialize Contexts
        FirstTime = True

        LoadCombo()

        ' These default length bounds are overwritten below for an existing Text or List field.
        Me.gNumMinLength.Text = "0"
        Me.gNumMaxLength.Text = GMoreInfo.MAX_STORABLE_LENGTH.ToString

        If Not Create Then

            ' The type is selected before any field controls are filled.
            GEComboType.BoundText = CStr(MoreInfo.MIType)

            'Get MoreInfo
            lblCodeValue.Text = MoreInfo.Code.Value
            mskCode.Text = MoreInfo.Code.Value
            mskLabel.Text = MoreInfo.Label.Value
            chkVisible.Checked = MoreInfo.Visible.Value
            chkPersonalData.Checked = MoreInfo.PersonalData.Value

            ' All language labels are loaded so they can be written back by UpdateLanguageLabels
            ' on save.
            LanguageLabels = GMoreInfo.FindAllLabels(MoreInfo.CompanyCode, MoreInfo.Code)

            Select Case MoreInfo.MIType
                Case GData.GDeclaration.EMoreInfoType.EMITBoolean
                    Dim tm_Check As Boolean
                    If GMoreInfo.GetValue(MoreInfo.DefaultValue.Value, tm_Check) Then chkDefaultBoolean.Checked = tm_Check

                Case GData.GDeclaration.EMoreInfoType.EMITDate, GData.GDeclaration.EMoreInfoType.EMITDateTime

                    Dim tm_Date As Date
                    ' GetValue parses the stored string according to the type; the time boxes are
                    ' filled only for DateTime.
                    If GMoreInfo.GetValue(MoreInfo.MinValue.Value, MoreInfo.MIType, tm_Date) Then
                        gMskMinDate.Text = New GBDate(tm_Date).DateFormatString
                        If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITDateTime Then gMskMinTime.Text = New GBDate(tm_Date).TimeFormatString
                    End If
                    If GMoreInfo.GetValue(MoreInfo.MaxValue.Value, MoreInfo.MIType, tm_Date) Then
                        gMskMaxDate.Text = New GBDate(tm_Date).DateFormatString
                        If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITDateTime Then gMskMaxTime.Text = New GBDate(tm_Date).TimeFormatString
                    End If
                    If GMoreInfo.GetValue(MoreInfo.DefaultValue.Value, MoreInfo.MIType, tm_Date) Then
                        gMskDefaultDate.Text = New GBDate(tm_Date).DateFormatString
                        If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITDateTime Then gMskDefaultTime.Text = New GBDate(tm_Date).TimeFormatString
                    End If

                Case GData.GDeclaration.EMoreInfoType.EMITShow
                    gComboCalendar.SelectItemByCodeAndSuffix(MoreInfo.InfoListCode.Value, MoreInfo.InfoList_CompanyCode.Value)

                Case GData.GDeclaration.EMoreInfoType.EMITInteger
                    ' Each box is set only when its stored value parses, so an empty stored bound
                    ' leaves the box unchanged. tm_Value is reset before each call.
                    Dim tm_Value As Integer = 0
                    If GMoreInfo.GetValue(MoreInfo.MinValue.Value, tm_Value) Then gNumMinValue.Text = CStr(tm_Value)
                    tm_Value = 0
                    If GMoreInfo.GetValue(MoreInfo.MaxValue.Value, tm_Value) Then gNumMaxValue.Text = CStr(tm_Value)
                    tm_Value = 0
                    If GMoreInfo.GetValue(MoreInfo.DefaultValue.Value, tm_Value) Then gNumDefaultValue.Text = CStr(tm_Value)
                Case GData.GDeclaration.EMoreInfoType.EMITLong
                    Dim tm_Value As Long = 0
                    If GMoreInfo.GetValue(MoreInfo.MinValue.Value, tm_Value) Then gNumMinValue.Text = CStr(tm_Value)
                    tm_Value = 0
                    If GMoreInfo.GetValue(MoreInfo.MaxValue.Value, tm_Value) Then gNumMaxValue.Text = CStr(tm_Value)
                    tm_Value = 0
                    If GMoreInfo.GetValue(MoreInfo.DefaultValue.Value, tm_Value) Then gNumDefaultValue.Text = CStr(tm_Value)
                Case GData.GDeclaration.EMoreInfoType.EMITUlong
                    Dim tm_Value As ULong = 0
                    If GMoreInfo.GetValue(MoreInfo.MinValue.Value, tm_Value) Then gNumMinValue.Text = CStr(tm_Value)
                    tm_Value = 0
                    If GMoreInfo.GetValue(MoreInfo.MaxValue.Value, tm_Value) Then gNumMaxValue.Text = CStr(tm_Value)
                    tm_Value = 0
                    If GMoreInfo.GetValue(MoreInfo.DefaultValue.Value, tm_Value) Then gNumDefaultValue.Text = CStr(tm_Value)

                Case GData.GDeclaration.EMoreInfoType.EMITText, GData.GDeclaration.EMoreInfoType.EMITList

                    If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITList Then
                        gComboList.SelectItemByCodeAndSuffix(MoreInfo.InfoListCode.Value, MoreInfo.InfoList_CompanyCode.Value)
                        chkListOutside.Checked = MoreInfo.FreeEdit.Value
                    ElseIf MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.EMITText Then
                        chkStringMultiLine.Checked = MoreInfo.MultiLine.Value
                        ' Format is selected if it has a value, otherwise RegExp if it has one,
                        ' otherwise Format by default. The constraint box shows whichever of the
                        ' two is non-empty.
                        If MoreInfo.Format.Value <> "" Then
                            comboFormatType.SelectedItem = constraintFormatItem
                        ElseIf MoreInfo.RegExp.Value <> "" Then
                            comboFormatType.SelectedItem = constraintRegExpr
                        Else
                            comboFormatType.SelectedItem = constraintFormatItem
                        End If

                        If MoreInfo.Format.Value <> "" Then
                            Me.gMskConstraint.Text = MoreInfo.Format.Value
                        ElseIf MoreInfo.RegExp.Value <> "" Then
                            Me.gMskConstraint.Text = MoreInfo.RegExp.Value
                        End If
                    End If

                    Me.gNumMinLength.Text = CStr(MoreInfo.MinLength)
                    Me.gNumMaxLength.Text = CStr(MoreInfo.MaxLength)

                    ' The default text box cannot accept more characters than the field's maximum
                    ' length.
                    Me.gMskDefaultText.MaxLength = MoreInfo.MaxLength
                    Me.gMskDefaultText.Text = MoreInfo.DefaultValue.Value
            End Select

            GEComboProcess.BoundText = CStr(MoreInfo.ProcessType)
            mb_isSysMI = MoreInfo.InfoSys.Value

            ' The user owns the record if they are an admin, or if it has no external reference
            ' and belongs to the current company. A non-owner sees the owning company code, and
            ' the label, visibility, personal-data and all other inputs are disabled.
            IsOwner = UI.Cashier.IsAdmin() OrElse (String.IsNullOrEmpty(MoreInfo.ExternalRef.Value) And UI.Company.Code.Value = MoreInfo.CompanyCode.Value)

            If IsOwner Then
                Me.lblCompanyCode.Visible = False
                Me.lblCompanyCodeValue.Visible = False
            Else
                Me.lblCompanyCode.Visible = True
                Me.lblCompanyCodeValue.Visible = True

                Me.lblCompanyCodeValue.Text = MoreInfo.CompanyCode.Value

                Me.mskLabel.GEnabled = False
                mskLabel.Enabled = Me.mskLabel.GEnabled

                Me.chkVisible.Enabled = False
                Me.chkPersonalData.Enabled = False

                SetAllEnabled(False)
            End If
        End If

        ' Create mode shows an editable code box and defaults the type to Text and the process to
        ' Single.
        If Create Then
            Me.lblCodeValue.Visible = False
            mskCode.Visible = True

            'Other values
            lblCompanyCode.Visible = False
            lblCompanyCodeValue.Visible = False

            GEComboType.BoundText = CStr(GData.GDeclaration.EMoreInfoType.EMITText)

            GEComboProcess.BoundText = CStr(GData.GDeclaration.EMoreInfoProcess.EMIPSingle)
            mb_isSysMI = False
        Else
            Me.lblCodeValue.BackColor = System.Drawing.SystemColors.Control
            Me.lblCodeValue.Visible = True
            mskCode.Visible = False
        End If

        LoadIcon()

        LoadMessage()

        UpdateContext()

        'Backcolor light grey
        Me.picInfo.BackColor = System.Drawing.SystemColors.Control

        ' Modify is cleared after all controls are filled, so only later edits count as changes.
        Modify = False

        ' The minimum size is fixed to the loaded size before the form is maximized.
        Me.MinimumSize = Me.Size
        Me.WindowState = FormWindowState.Maximized
        mdiMainForm.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Asks for confirmation only when an existing record was modified and the user may update it;
    ''' answering No cancels the close.
    ''' </summary>
    Private Sub mdiMoreInfo_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        If Modify And Not Create And AllowUpd Then

            If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then

                e.Cancel = True
                Exit Sub

            End If

        End If

        ' Errors are ignored during disposal so one failing control does not stop the remaining
        ' cleanup; normal error handling resumes afterwards.
        On Error Resume Next

        gComboList.Dispose()
        gComboCalendar.Dispose()
        GEComboProcess.GConnectClose()
        GEComboType.GConnectClose()

        On Error GoTo 0

        ' Removes this form's key from the main form's collection.
        If mdiMainForm.MDIs.Contains(MDIKey) Then

            mdiMainForm.MDIs.Remove(MDIKey)

        End If

        ' When ReturnList is set and the main form reports no open form of this type, this form
        ' hides and the list form is shown.
        If UI.ReturnList Then

            If Not mdiMainForm.IsOpen(Me.GetType()) Then

                Me.Hide()
                GGlobal.ShowFormList(GetType(frmMoreInfoList))

            End If

        End If

    End Sub


End Class
