' Edits one numeric counter object that the caller puts in NumCounter before showing the form. On
' load, the form fills its fields from that object and picks create mode when the counter's code
' is empty, otherwise modify mode. Change handlers set Modify and, except the comment box, call
' UpdateContext, which decides whether OK is enabled. OK refuses to save while the current value
' is past the end value; otherwise it copies the fields back and adds or updates the counter.
' Closing asks before discarding unsaved edits, then clears NumCounter and RunningMode.
Option Strict Off
Option Explicit On
Imports GUI
Friend Class frmNumCounter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fixed at load from an empty counter code; selects AddNew over Update in cmdOK_Click.
    ''' </summary>
    Dim GCreate As Boolean ' = True -> create = False -> modify
    Dim Modify As Boolean
    ''' <summary>
    ''' Holds the cashier's "SEUpdate" right; without it UpdateContext never enables OK.
    ''' </summary>
    Dim AllowUpd As Boolean
    ''' <summary>
    ''' Stays False while Load fills the fields, so the change handlers this fires skip
    ''' UpdateContext.
    ''' </summary>
    Dim frmLoaded As Boolean
    ''' <summary>
    ''' In modify mode with this True, OK copies values into NumCounter and closes without calling
    ''' Update. Closing resets it to False.
    ''' </summary>
    Public RunningMode As Boolean
    Public NumCounter As GNumCounter

    ''' <summary>
    ''' Each member's position is the message index used with group 47 in LoadMessage.
    ''' </summary>
    Private Enum EfrmNumCounter
        ETitle
        EfraIdentification
        ElblCode
        ElblLabel
        EcmdOK
        EcmdCancel
        ElblCurrentValue
        ElblEndValue
        ElblStepValue
        ENew
        ElblExceeding
    End Enum

    Private Sub LoadMessage()
        ' The title shows the counter's code, or the "new" message when the code is empty.
        Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ETitle) & " - " & IIf(NumCounter.Code.Value = "", GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ENew), NumCounter.Code.Value)
        cmdOK.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.EcmdOK)
        cmdCancel.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.EcmdCancel)
        lblLabel.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ElblLabel)
        lblCode.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ElblCode)
        lblCurrentValue.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ElblCurrentValue)
        lblEndValue.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ElblEndValue)
        lblStepValue.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ElblStepValue)
        fraIdentification.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.EfraIdentification)
        lblExceeding.Text = GGlobal.MMessage.FindMessage(47, EfrmNumCounter.ElblExceeding)
        lblComment.Text = GGlobal.MMsg.GetGlobalMessage(GDeclaration.EGlobalMessage.EGMComment, False)
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Ok As Boolean
        ' The warning stays up and OK stays disabled until a field change runs UpdateContext,
        ' which hides the warning and enables OK again.
        If IsCurrentValueExceeded() Then
            lblExceeding.Visible = True
            picExceeded.Visible = True
            cmdOK.Enabled = False
        Else
            Ok = True
            NumCounter.CurrentValue.Value = CDbl(GNumCurrentValue.Text)
            ' An empty end value is stored as null. IsCurrentValueExceeded then returns False,
            ' because AllValidValues fails on the empty text.
            If GNumEndValue.Text = "" Then
                NumCounter.EndValue.SetNull()
            Else
                NumCounter.EndValue.Value = CDbl(GNumEndValue.Text)
            End If
            NumCounter.Comment.Value = txtComment.Text
            NumCounter.StepValue.Value = CDbl(GNumStepValue.Text)
            NumCounter.Label.Value = txtLabel.Text
            If GCreate Then
                ' Company and code are written only when creating; in modify mode the code box is
                ' hidden and the code stays as loaded.
                NumCounter.CompanyCode.Value = GGlobal.GGEXPI.Company.Code.Value
                NumCounter.Code.Value = mskCode.Text
                Ok = NumCounter.AddNew(True)
            ElseIf Not RunningMode Then
                Ok = NumCounter.Update(True)
            End If

            If Ok Then
                Modify = False
                Me.Close()
            Else
                ' On a failed add or update the form stays open with its edits, and Modify keeps
                ' its value.
                GErrorMessage.Display(GGlobal.GGEXPI.Error, True, "")
            End If
        End If
    End Sub

    Private Sub frmNumCounter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        frmLoaded = False
        LoadMessage()
        GCreate = (NumCounter.Code.Value = "")
        AllowUpd = GGlobal.GGEXPI.Cashier.Allow("SEUpdate")

        If GCreate Then
            lblCodeValue.Visible = False
        Else
            mskCode.Visible = False
            lblCodeValue.Text = NumCounter.Code.Value
            txtComment.Text = NumCounter.Comment.Value
            txtLabel.Text = NumCounter.Label.Value
            ' A null end value is shown as an empty field rather than a number.
            GNumEndValue.Text = IIf(NumCounter.EndValue.DoubleIsNull(), "", NumCounter.EndValue.Value)
        End If
        ' Step and current values are filled in both modes, so a new counter starts from the
        ' object's own values.
        GNumStepValue.Text = NumCounter.StepValue.Value
        GNumCurrentValue.Text = NumCounter.CurrentValue.Value

        If IsCurrentValueExceeded() Then
            lblExceeding.Visible = True
            picExceeded.Visible = True
        End If

        frmLoaded = True
        UpdateContext()
        ' The size at load becomes the smallest size the user can shrink the form to.
        MinimumSize = Size
        ' Filling the fields above fired the change handlers, so the flag is cleared to avoid a
        ' false unsaved-changes prompt.
        Modify = False
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub mskCode_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskCode.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub txtComment_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtComment.TextChanged
        Modify = True
    End Sub

    Private Sub txtLabel_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLabel.TextChanged
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GNumCurrentValue_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumCurrentValue.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GNumEndValue_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumEndValue.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub GNumStepValue_Change(ByVal eventSender As System.Object, ByVal eventArgs As GXNumeric.GNumeric.ChangeEventArgs) Handles GNumStepValue.Change
        Modify = True
        UpdateContext()
    End Sub

    Private Sub updCurrentValue_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles updCurrentValue.Scroll
        ' Moving the bar to a lower position increments the field, like an up arrow: text "5"
        ' becomes "6". An empty field is left as is, and the new text fires the field's Change
        ' handler.
        If e.NewValue < updCurrentValue.Value Then
            If GNumCurrentValue.Text <> "" Then GNumCurrentValue.Text = CDbl(GNumCurrentValue.Text) + 1.0#
        ElseIf e.NewValue > updCurrentValue.Value Then
            If GNumCurrentValue.Text <> "" Then GNumCurrentValue.Text = CDbl(GNumCurrentValue.Text) - 1.0#
        End If
    End Sub
    Private Sub updEndValue_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles updEndValue.Scroll
        If e.NewValue < updEndValue.Value Then
            If GNumEndValue.Text <> "" Then GNumEndValue.Text = CDbl(GNumEndValue.Text) + 1.0#
        ElseIf e.NewValue > updEndValue.Value Then
            If GNumEndValue.Text <> "" Then GNumEndValue.Text = CDbl(GNumEndValue.Text) - 1.0#
        End If
    End Sub
    Private Sub updStepValue_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles updStepValue.Scroll
        If e.NewValue < updStepValue.Value Then
            If GNumStepValue.Text <> "" Then GNumStepValue.Text = CDbl(GNumStepValue.Text) + 1.0#
        ElseIf e.NewValue > updStepValue.Value Then
            If GNumStepValue.Text <> "" Then GNumStepValue.Text = CDbl(GNumStepValue.Text) - 1.0#
        End If
    End Sub
    Private Sub UpdateContext()
        Dim Valid As Boolean
        If Not frmLoaded Then Exit Sub
        Valid = True
        ' The code is required only in create mode; in modify mode this check always passes.
        Valid = Valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (GCreate And mskCode.Text = ""), lblCode)
        Valid = Valid And UpgradeSupport.GUIGUIGlobal_definst.GU.IsFieldValid(Not (txtLabel.Text = ""), lblLabel)
        ' The three values must all be numeric, or the end value may be empty with the other two
        ' numeric. For example, end "", current "3" and step "1" enable OK.
        cmdOK.Enabled = Valid And AllowUpd And (AllValidValues() Or (GNumEndValue.Text = "" And IsNumeric(GNumCurrentValue.Text) And IsNumeric(GNumStepValue.Text)))
        ' Any edit hides the exceeded warning; only pressing OK shows it again.
        lblExceeding.Visible = False
        picExceeded.Visible = False
    End Sub

    Private Function AllValidValues() As Boolean
        AllValidValues = IsNumeric(GNumEndValue.Text) And IsNumeric(GNumCurrentValue.Text) And IsNumeric(GNumStepValue.Text)
    End Function
    Private Function IsCurrentValueExceeded() As Boolean
        ' With any of the three texts non-numeric, the result stays at the Boolean default of
        ' False.
        If AllValidValues() Then IsCurrentValueExceeded = GGlobal.MNumCounter.IsCurrentValueExceeded(CDbl(GNumCurrentValue.Text), CDbl(GNumEndValue.Text), CDbl(GNumStepValue.Text))
    End Function

    Private Sub frmNumCounter_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Modify Then
            ' Only a No answer keeps the form open; after a successful OK, Modify is False and no
            ' prompt appears.
            If GMessageBox.Display(GUI.GDeclaration.ETypeMessageBox.ETMBCancel) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' NumCounter is cleared here, so the caller must assign it again before the next load,
        ' which reads NumCounter.Code.
        NumCounter = Nothing
        RunningMode = False
    End Sub
End Class
