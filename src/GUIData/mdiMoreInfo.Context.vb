' Keeps the more-info editing form's controls in step with the selected type and decides whether
' OK can be pressed. UpdateContext drives the flow: for a non-system entry it applies visibility,
' then enabled state, then numeric sign rules for the chosen type, and then validates the entered
' values. Validation fills a local GMoreInfo with the selected type and the entered values, checks
' each value with its IsValidStringValue, and ANDs every result into one flag. SetAllEnabled locks
' or unlocks all type-specific inputs, and EraseControls resets every input that does not belong
' to a given type. Form state read here includes Create, AllowUpd, IsOwner, mb_isSysMI and
' constraintFormatItem.
Imports GUI
Imports GData
Imports GData.GDeclaration
Imports GXECombo
Imports GXNumeric
Imports GXListBox
Imports GXMask
Imports GBasic
Imports System.Text.RegularExpressions

Partial Friend Class mdiMoreInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes the form state from scratch on each call and ends by enabling cmdOK only if every
    ''' check passed. Non-short-circuit And is used throughout, so IsFieldValid is still called for
    ''' later fields after an earlier one has failed.
    ''' </summary>
    Private Sub UpdateContext()
      Dim lb_Valid As Boolean
      Dim lb_NoMin As Boolean
      Dim lb_NoMax As Boolean
      Dim lb_NoDefault As Boolean
      Dim lb_ValidMinLength As Boolean
      Dim lb_ValidMaxLength As Boolean
      '
      cmdNamesManager.Enabled = Not Create
      '
      lb_Valid = AllowUpd
      ' Trim makes a code or label made only of spaces count as empty.
      lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskCode.Text) <> "", lblCode)
      lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(Trim(mskLabel.Text) <> "", lblLabel)
      '
      chkVisible.Visible = mb_isSysMI
      '
      If mb_isSysMI Then
        TableLayoutCaptureAttribute.Visible = False
        ' System entries show no type-specific capture area and every type-specific input is
        ' locked.
        SetAllEnabled(False)
      Else
        Dim miSelectedType As GData.GDeclaration.EMoreInfoType = GData.GDeclaration.EMoreInfoType.EMITNone
        Dim bef = GEComboType.BoundText <> "" ' BoundText n'est pas vide
        If bef Then
          ' BoundText holds the enum's numeric text, which is converted implicitly to
          ' EMoreInfoType. An empty BoundText leaves the type at EMITNone.
          miSelectedType = GEComboType.BoundText
        End If
        ' The order matters: visibility comes first, then enabled state, which reads checkboxes
        ' and the format combo, then the sign rule for the numeric inputs.
        UpdateVisibleControlContext(miSelectedType)  'Rend visibles les contrôles à afficher
        UpdateEnabledControlContext(miSelectedType) 'Rend enabled les contrôles à activer
        UpdateControlContext(miSelectedType)
      End If
      '
      Dim validateValue As Boolean
      ' A non-owner can never confirm: the flag is forced to False and the label, visibility
      ' checkbox and all type inputs are locked.
      If Not (IsOwner) Then
        lb_Valid = False
        mskLabel.GEnabled = False
        mskLabel.Enabled = False
        chkVisible.Enabled = False
        SetAllEnabled(False)
      Else
        ' An owner must pick a real type; both an empty BoundText and the numeric text of EMITNone
        ' are rejected against lblType.
        lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid( _
                Trim(GEComboType.BoundText) <> "" And _
                GEComboType.BoundText <> CStr(EMoreInfoType.EMITNone), _
                lblType)
      End If ' Lors de la creation
      If lb_Valid Then
        ' The type is read again because the earlier variable exists only inside the Else block
        ' above.
        Dim miSelectedType As GData.GDeclaration.EMoreInfoType = GData.GDeclaration.EMoreInfoType.EMITNone
        Dim bef = GEComboType.BoundText <> "" ' BoundText n'est pas vide
        If bef Then
          miSelectedType = GEComboType.BoundText
        End If
        ' Every value label is first reported valid. Only the fields of the selected type are
        ' checked again below, so the labels of other types keep this valid state.
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblMaxNum)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblMinNum)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblDefaultNum)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblCalendar)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblMaxDateTime)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblMinDateTime)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblDefaultDateTime)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblDefaultBoolean)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblList)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblMaxLength)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblMinLength)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblConstraint)
        GUIGUIGlobal_definst.GU.IsFieldValid(True, lblDefaultText)
        '
        Dim moreInfo As New GData.GMoreInfo
        ' This object is used only for validation and is discarded when the method returns. Its
        ' type decides how IsValidStringValue judges each string.
        moreInfo.MIType = miSelectedType
        '
        Select Case miSelectedType
            Case EMoreInfoType.EMITInteger, EMoreInfoType.EMITUlong, EMoreInfoType.EMITLong
                ' An empty minimum means no bound and always passes. validateValue is still
                ' computed but is ignored by the If.
                lb_NoMin = (gNumMinValue.Text = "")
                validateValue = moreInfo.IsValidStringValue(gNumMinValue.Text) = GMoreInfo.EMIValidationStatus.OK
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoMin, True, validateValue), lblMinNum)
                ' The text is stored even when invalid. Minimum, maximum and default are not
                ' compared with each other here.
                moreInfo.MinValue.Value = gNumMinValue.Text
                '
                lb_NoMax = (gNumMaxValue.Text = "")
                validateValue = moreInfo.IsValidStringValue(gNumMaxValue.Text) = GMoreInfo.EMIValidationStatus.OK
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoMax, True, validateValue), lblMaxNum)
                moreInfo.MaxValue.Value = gNumMaxValue.Text
                '
                lb_NoDefault = (gNumDefaultValue.Text = "")
                validateValue = moreInfo.IsValidStringValue(gNumDefaultValue.Text) = GMoreInfo.EMIValidationStatus.OK
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoDefault, True, validateValue), lblDefaultNum)
                moreInfo.DefaultValue.Value = gNumDefaultValue.Text
            Case EMoreInfoType.EMITDate, EMoreInfoType.EMITDateTime
                ' A date counts as absent when the mask is empty or shows the NODATE value that
                ' EraseControls writes.
                lb_NoMin = (gMskMinDate.Text = "" OrElse gMskMinDate.Text = GUIGUIGlobal_definst.GU.NODATE)
                ' A present date must pass both the GMoreInfo check and the date-mask check.
                validateValue = moreInfo.IsValidStringValue(gMskMinDate.Text) = GMoreInfo.EMIValidationStatus.OK _
                                And GUIGUIGlobal_definst.GU.IsDateFieldValid(gMskMinDate.Text)
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoMin, True, validateValue), lblMinDateTime)
                moreInfo.MinValue.Value = gMskMinDate.Text
                '
                lb_NoMax = (gMskMaxDate.Text = "" OrElse gMskMaxDate.Text = GUIGUIGlobal_definst.GU.NODATE)
                validateValue = moreInfo.IsValidStringValue(gMskMaxDate.Text) = GMoreInfo.EMIValidationStatus.OK _
                                And GUIGUIGlobal_definst.GU.IsDateFieldValid(gMskMaxDate.Text)
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoMax, True, validateValue), lblMaxDateTime)
                moreInfo.MaxValue.Value = gMskMaxDate.Text
                '
                lb_NoDefault = (gMskDefaultDate.Text = "" OrElse gMskDefaultDate.Text = GUIGUIGlobal_definst.GU.NODATE)
                validateValue = moreInfo.IsValidStringValue(gMskDefaultDate.Text) = GMoreInfo.EMIValidationStatus.OK _
                                And GUIGUIGlobal_definst.GU.IsDateFieldValid(gMskDefaultDate.Text)
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoDefault, True, validateValue), lblDefaultDateTime)
                moreInfo.DefaultValue.Value = gMskDefaultDate.Text
                ' The time parts are checked only when all three dates passed, so a bad date is
                ' reported without also reporting on its time.
                If lb_Valid Then
                  If miSelectedType = EMoreInfoType.EMITDateTime Then
                    ' For DateTime the date-only values stored above are replaced below by
                    ' combined "date time" strings.
                    moreInfo.MinValue.Value = ""
                    moreInfo.MaxValue.Value = ""
                    moreInfo.DefaultValue.Value = ""
                    '
                    lb_NoMin = lb_NoMin And (gMskMinTime.Text = "" OrElse gMskMinTime.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC)
                    validateValue = moreInfo.IsValidStringValue(gMskMinDate.Text & " " & gMskMinTime.Text) = GMoreInfo.EMIValidationStatus.OK _
                                    And GUIGUIGlobal_definst.GU.IsTimeFieldValid(gMskMinTime.Text, "00:00:00")
                    lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoMin, True, validateValue), lblMinDateTime)
                    moreInfo.MinValue.Value = gMskMinDate.Text & " " & gMskMinTime.Text
                    '
                    lb_NoMax = lb_NoMax And (gMskMaxTime.Text = "" OrElse gMskMaxTime.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC)
                    validateValue = moreInfo.IsValidStringValue(gMskMaxDate.Text & " " & gMskMaxTime.Text) = GMoreInfo.EMIValidationStatus.OK _
                                    And GUIGUIGlobal_definst.GU.IsTimeFieldValid(gMskMaxTime.Text, "00:00:00")
                    lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoMax, True, validateValue), lblMaxDateTime)
                    moreInfo.MaxValue.Value = gMskMaxDate.Text & " " & gMskMaxTime.Text
                    '
                    lb_NoDefault = lb_NoDefault And (gMskDefaultTime.Text = "" OrElse gMskDefaultTime.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC)
                    validateValue = moreInfo.IsValidStringValue(gMskDefaultDate.Text & " " & gMskDefaultTime.Text) = GMoreInfo.EMIValidationStatus.OK _
                                    And GUIGUIGlobal_definst.GU.IsTimeFieldValid(gMskDefaultTime.Text, "00:00:00")
                    lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoDefault, True, validateValue), lblDefaultDateTime)
                    moreInfo.DefaultValue.Value = gMskDefaultDate.Text & " " & gMskDefaultTime.Text
                  End If
                End If
            Case EMoreInfoType.EMITShow
                ' Show needs a calendar selected; SelectedIndex -1 means none.
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(gComboCalendar.SelectedIndex <> -1, lblCalendar)
            Case EMoreInfoType.EMITBoolean
                ' A boolean default is either checked or not, so it cannot be invalid.
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(True, lblDefaultBoolean)
            Case EMoreInfoType.EMITList, EMoreInfoType.EMITText
                ' List shares all of the Text checks below and adds a required list selection. It
                ' also copies the list's codes and its free-entry flag onto moreInfo.
                If miSelectedType = EMoreInfoType.EMITList Then
                  lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(gComboList.SelectedIndex <> -1, lblList)
                  moreInfo.InfoList_CompanyCode.Value = Me.gComboList.GetSelectedSuffix()
                  moreInfo.InfoListCode.Value = Me.gComboList.GetSelectedCode()
                  moreInfo.FreeEdit.Value = chkListOutside.Checked
                End If
                ' The pattern is checked only for the RegExpr constraint kind with a non-empty
                ' text. Building a Regex raises an exception on bad syntax, and that exception
                ' marks lblConstraint invalid.
                If comboFormatType.SelectedItem IsNot Nothing AndAlso CDbl(CType(comboFormatType.SelectedItem, GBasic.GItem).Code) = EConstraintType.RegExpr AndAlso Not String.IsNullOrEmpty(gMskConstraint.Text) Then
                    Try
                        Dim regpattern As Regex = New Regex(gMskConstraint.Text)
                        lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(True, lblConstraint)
                    Catch ex As Exception
                        lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(False, lblConstraint)
                    End Try
                End If
                Dim minlen As Short
                ' The minimum length must parse as a Short in the range 0 to MAX_STORABLE_LENGTH.
                ' An empty or non-numeric text fails TryParse, which leaves minlen at 0, and that
                ' 0 is still stored.
                lb_ValidMinLength = Short.TryParse(gNumMinLength.Text, minlen) AndAlso minlen >= 0 AndAlso minlen <= GMoreInfo.MAX_STORABLE_LENGTH
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(lb_ValidMinLength, lblMinLength)
                moreInfo.MinLength = minlen

                Dim maxlen As Short
                ' The maximum length must be at least 1, unlike the minimum, and no larger than
                ' MAX_STORABLE_LENGTH.
                lb_ValidMaxLength = Short.TryParse(gNumMaxLength.Text, maxlen) AndAlso maxlen > 0 AndAlso maxlen <= GMoreInfo.MAX_STORABLE_LENGTH
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(lb_ValidMaxLength, lblMaxLength)
                moreInfo.MaxLength = maxlen

                ' Lengths are compared only when both parsed, and a failure is reported on
                ' lblMaxLength. For example, min 10 and max 5 fails, while min 5 and max 5 passes.
                If lb_ValidMinLength Then
                    If lb_ValidMaxLength Then
                        lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(minlen <= maxlen, lblMaxLength)
                    End If
                End If

                '
                lb_NoDefault = (gMskDefaultText.Text = "")
                ' The lengths, and for a list its codes, are set on moreInfo before this
                ' default-text check runs. An empty default passes without this check.
                validateValue = moreInfo.IsValidStringValue(gMskDefaultText.Text) = GMoreInfo.EMIValidationStatus.OK
                lb_Valid = lb_Valid And GUIGUIGlobal_definst.GU.IsFieldValid(If(lb_NoDefault, True, validateValue), lblDefaultText)
                moreInfo.DefaultValue.Value = gMskDefaultText.Text
            Case EMoreInfoType.EMITNone
                'Default case : no control enabled
        End Select
      End If
      ' This is the only place cmdOK is enabled or disabled.
      cmdOK.Enabled = lb_Valid
    End Sub
    ''' <summary>
    ''' Shows the panel for the given type and hides the others. EMITNone hides the whole capture
    ''' area. The time masks appear only for DateTime, and the date panel serves both Date and
    ''' DateTime.
    ''' </summary>
    Private Sub UpdateVisibleControlContext(ByVal moreInfoType As GData.GDeclaration.EMoreInfoType)
        TableLayoutCaptureAttribute.Visible = moreInfoType <> MoreInfoType.EMITNone
        panelNumeric.Visible = (moreInfoType = MoreInfoType.EMITInteger _
                          Or moreInfoType = MoreInfoType.EMITLong _
                          Or moreInfoType = MoreInfoType.EMITUlong)
        panelPerformance.Visible = (moreInfoType = MoreInfoType.EMITShow)
        panelDateTime.Visible = (moreInfoType = MoreInfoType.EMITDateTime _
                          Or moreInfoType = MoreInfoType.EMITDate)
        gMskMinTime.Visible = moreInfoType = MoreInfoType.EMITDateTime
        gMskMaxTime.Visible = moreInfoType = MoreInfoType.EMITDateTime
        gMskDefaultTime.Visible = moreInfoType = MoreInfoType.EMITDateTime
        panelBoolean.Visible = (moreInfoType = MoreInfoType.EMITBoolean)
        TableLayoutText.Visible = (moreInfoType = MoreInfoType.EMITText Or moreInfoType = MoreInfoType.EMITList)
        ' The inner text panels are updated only while the text layout is shown. For other types
        ' they keep their previous visibility but are hidden with their parent.
        If TableLayoutText.Visible Then
            panelListHeader.Visible = (moreInfoType = MoreInfoType.EMITList)
            panelStringHeader.Visible = (moreInfoType = MoreInfoType.EMITText)
            TableLayoutTextLength.Visible = (moreInfoType = MoreInfoType.EMITText Or moreInfoType = MoreInfoType.EMITList)
            panelStringFormat.Visible = (moreInfoType = MoreInfoType.EMITText)
            If panelStringFormat.Visible AndAlso comboFormatType.SelectedItem IsNot Nothing Then
                ' The constraint kind sets the layout. Format hides the button and gives the mask
                ' the combo's full size. RegExpr shows the button and makes the mask 43 pixels
                ' narrower and one pixel shorter, so the button fits beside it.
                Select Case CInt(CType(comboFormatType.SelectedItem, GBasic.GItem).Code)
                    Case EConstraintType.Format
                        Me.cmdConstraint.Visible = False
                        gMskConstraint.Size = Me.comboFormatType.Size
                    Case EConstraintType.RegExpr
                        Me.cmdConstraint.Visible = True
                        gMskConstraint.Size = New System.Drawing.Size(Me.comboFormatType.Size.Width - 43, Me.comboFormatType.Size.Height - 1)
                End Select
            End If
            panelTextDefault.Visible = (moreInfoType = MoreInfoType.EMITText Or moreInfoType = MoreInfoType.EMITList)
        End If
    End Sub
    ''' <summary>
    ''' Sets which inputs can be edited from the type and the current checkbox and combo values.
    ''' Each GEnabled value is then copied to Enabled.
    ''' </summary>
    Private Sub UpdateEnabledControlContext(ByVal moreInfoType As GData.GDeclaration.EMoreInfoType)
      ' The process combo is locked for None, Photo and Show. For Photo and Show, EraseControls
      ' resets it to EMIPNone.
      GEComboProcess.GEnabled = (moreInfoType <> MoreInfoType.EMITNone _
                             And moreInfoType <> MoreInfoType.EMITPhoto _
                             And moreInfoType <> GData.GDeclaration.EMoreInfoType.EMITShow)
      ' Lengths can be edited for single-line Text, or for a List that allows entries outside it.
      ' Multi-line text and closed lists leave the lengths locked.
      Dim length_enabled As Boolean = (moreInfoType = MoreInfoType.EMITText AndAlso chkStringMultiLine.Checked = False) _
                                      OrElse (moreInfoType = MoreInfoType.EMITList AndAlso chkListOutside.Checked = True)
      gNumMaxLength.GEnabled = length_enabled
      gNumMinLength.GEnabled = length_enabled
      comboFormatType.Enabled = Not chkStringMultiLine.Checked
      ' The constraint input and its button need single-line text, plus either IsNewCashDesk or a
      ' selected format whose code matches constraintFormatItem's code.
      Dim constraint_enabled As Boolean = Not chkStringMultiLine.Checked AndAlso (GGBasic.IsNewCashDesk OrElse (comboFormatType.SelectedItem IsNot Nothing AndAlso CType(comboFormatType.SelectedItem, GBasic.GItem).Code = constraintFormatItem.Code))
      gMskConstraint.GEnabled = constraint_enabled
      cmdConstraint.Enabled = constraint_enabled
      '
      GEComboProcess.Enabled = GEComboProcess.GEnabled
      gNumMaxLength.Enabled = gNumMaxLength.GEnabled
      gNumMinLength.Enabled = gNumMinLength.GEnabled
      gMskConstraint.Enabled = gMskConstraint.GEnabled
    End Sub
    Private Sub UpdateControlContext(ByVal moreInfoType As GData.GDeclaration.EMoreInfoType)
      ' Negative values are allowed for Integer and Long but not Ulong. Every other type also sets
      ' the flag to False.
      gNumMinValue.Negative = ((moreInfoType = EMoreInfoType.EMITInteger) Or (moreInfoType = EMoreInfoType.EMITLong))
      gNumMaxValue.Negative = ((moreInfoType = EMoreInfoType.EMITInteger) Or (moreInfoType = EMoreInfoType.EMITLong))
      gNumDefaultValue.Negative = ((moreInfoType = EMoreInfoType.EMITInteger) Or (moreInfoType = EMoreInfoType.EMITLong))
    End Sub
    ''' <summary>
    ''' Applies one enabled state to every type-specific input. Checkboxes, comboFormatType and
    ''' cmdConstraint get only Enabled. The other inputs get GEnabled and then Enabled copied from
    ''' it. The parameter is only read.
    ''' </summary>
    Private Sub SetAllEnabled(ByRef pb_enabled As Boolean)
        GEComboType.GEnabled = pb_enabled
        GEComboProcess.GEnabled = pb_enabled
        gNumMinValue.GEnabled = pb_enabled
        gNumMaxValue.GEnabled = pb_enabled
        gNumDefaultValue.GEnabled = pb_enabled
        gComboCalendar.GEnabled = pb_enabled
        gMskMinDate.GEnabled = pb_enabled
        gMskMinTime.GEnabled = pb_enabled
        gMskMaxDate.GEnabled = pb_enabled
        gMskMaxTime.GEnabled = pb_enabled
        gMskDefaultDate.GEnabled = pb_enabled
        gMskDefaultTime.GEnabled = pb_enabled
        chkDefaultBoolean.Enabled = pb_enabled
        gComboList.GEnabled = pb_enabled
        chkListOutside.Enabled = pb_enabled
        chkStringMultiLine.Enabled = pb_enabled
        gNumMaxLength.GEnabled = pb_enabled
        gNumMinLength.GEnabled = pb_enabled
        comboFormatType.Enabled = pb_enabled
        gMskConstraint.GEnabled = pb_enabled
        cmdConstraint.Enabled = pb_enabled
        gMskDefaultText.GEnabled = pb_enabled
        '
        GEComboType.Enabled = GEComboType.GEnabled
        GEComboProcess.Enabled = GEComboProcess.GEnabled
        gNumMinValue.Enabled = gNumMinValue.GEnabled
        gNumMaxValue.Enabled = gNumMaxValue.GEnabled
        gNumDefaultValue.Enabled = gNumDefaultValue.GEnabled
        gComboCalendar.Enabled = gComboCalendar.GEnabled
        gMskMinDate.Enabled = gMskMinDate.GEnabled
        gMskMinTime.Enabled = gMskMinTime.GEnabled
        gMskMaxDate.Enabled = gMskMaxDate.GEnabled
        gMskMaxTime.Enabled = gMskMaxTime.GEnabled
        gMskDefaultDate.Enabled = gMskDefaultDate.GEnabled
        gMskDefaultTime.Enabled = gMskDefaultTime.GEnabled
        gComboList.Enabled = gComboList.GEnabled
        gNumMaxLength.Enabled = gNumMaxLength.GEnabled
        gNumMinLength.Enabled = gNumMinLength.GEnabled
        gMskConstraint.Enabled = gMskConstraint.GEnabled
        gMskDefaultText.Enabled = gMskDefaultText.GEnabled
    End Sub
    ''' <summary>
    ''' Resets every input that does not belong to p_MIType, leaving the inputs of that type alone.
    ''' Each assignment runs only when the current value differs from the reset value.
    ''' </summary>
    Private Sub EraseControls(ByRef p_MIType As GData.GDeclaration.EMoreInfoType)

        'Numeric
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITInteger _
      And p_MIType <> GData.GDeclaration.EMoreInfoType.EMITLong _
      And p_MIType <> GData.GDeclaration.EMoreInfoType.EMITUlong Then
            If gNumMinValue.Text <> "" Then
                gNumMinValue.Text = ""
            End If
            If gNumMaxValue.Text <> "" Then
                gNumMaxValue.Text = ""
            End If
            If gNumDefaultValue.Text <> "" Then
                gNumDefaultValue.Text = ""
            End If
        End If

        'Calendar
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITShow Then
            If gComboCalendar.Text <> "" Then
                gComboCalendar.Text = ""
            End If
        End If

        'Date/Time
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITDate _
      And p_MIType <> GData.GDeclaration.EMoreInfoType.EMITDateTime Then
            ' Date masks are reset to the NODATE value, not to an empty string. UpdateContext
            ' treats NODATE as "no bound".
            If gMskMinDate.Text <> GUIGUIGlobal_definst.GU.NODATE Then
                gMskMinDate.Text = GUIGUIGlobal_definst.GU.NODATE
            End If
            If gMskMaxDate.Text <> GUIGUIGlobal_definst.GU.NODATE Then
                gMskMaxDate.Text = GUIGUIGlobal_definst.GU.NODATE
            End If
            If gMskDefaultDate.Text <> GUIGUIGlobal_definst.GU.NODATE Then
                gMskDefaultDate.Text = GUIGUIGlobal_definst.GU.NODATE
            End If
            If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITDateTime Then
                If gMskMinTime.Text <> GUIGUIGlobal_definst.GU.NOHOURMINSEC Then
                    gMskMinTime.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC
                End If
                If gMskMaxTime.Text <> GUIGUIGlobal_definst.GU.NOHOURMINSEC Then
                    gMskMaxTime.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC
                End If
                If gMskDefaultTime.Text <> GUIGUIGlobal_definst.GU.NOHOURMINSEC Then
                    gMskDefaultTime.Text = GUIGUIGlobal_definst.GU.NOHOURMINSEC
                End If
            End If
        End If

        'Boolean
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITBoolean Then
            If chkDefaultBoolean.Checked Then
                chkDefaultBoolean.Checked = False
            End If
        End If

        'List
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITList Then
            If gComboList.Text <> "" Then
                gComboList.Text = ""
            End If
            If chkListOutside.Checked Then
                chkListOutside.Checked = False
            End If
        End If

        'String
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITText Then
            If chkStringMultiLine.Checked Then
                chkStringMultiLine.Checked = False
            End If
            ' Any constraint kind other than Format is replaced by constraintFormatItem. An empty
            ' selection is left as it is.
            If comboFormatType.SelectedItem IsNot Nothing AndAlso CDbl(CType(comboFormatType.SelectedItem, GBasic.GItem).Code) <> EConstraintType.Format Then
                comboFormatType.SelectedItem = constraintFormatItem
            End If
            If gMskConstraint.Text <> "" Then
                gMskConstraint.Text = ""
            End If
        End If

        'Text Length
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITText _
      And p_MIType <> GData.GDeclaration.EMoreInfoType.EMITList Then
            ' The reset lengths, 0 and MAX_STORABLE_LENGTH, fall inside the ranges UpdateContext
            ' accepts, so switching to Text or List starts with valid lengths.
            If gNumMinLength.Text <> "0" Then
                gNumMinLength.Text = "0"
            End If
            If gNumMaxLength.Text <> GMoreInfo.MAX_STORABLE_LENGTH.ToString() Then
                gNumMaxLength.Text = GMoreInfo.MAX_STORABLE_LENGTH.ToString()
            End If
        End If

        'Text
        If p_MIType <> GData.GDeclaration.EMoreInfoType.EMITText _
      And p_MIType <> GData.GDeclaration.EMoreInfoType.EMITList Then
            If gMskDefaultText.Text <> "" Then
                gMskDefaultText.Text = ""
            End If
        End If

        ' Photo and Show cannot use a process, which matches the locked process combo in
        ' UpdateEnabledControlContext. The combo is therefore set back to EMIPNone.
        If p_MIType = GData.GDeclaration.EMoreInfoType.EMITPhoto _
      Or p_MIType = GData.GDeclaration.EMoreInfoType.EMITShow Then
            If GEComboProcess.BoundText <> CStr(GData.GDeclaration.EMoreInfoProcess.EMIPNone) Then
                GEComboProcess.BoundText = CStr(GData.GDeclaration.EMoreInfoProcess.EMIPNone)
            End If
        End If


    End Sub

End Class
