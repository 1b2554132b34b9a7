''' <summary>
''' Edits one action of a touch button: its action, its priority (position) and its reference ids
''' (kept as GActionPad.AppendIds writes them). OK writes the values into the action in place.
''' </summary>
Friend Class FormGAction
    Inherits Form

    Private ReadOnly _gAction As GAction
    Private ReadOnly comboBoxAction As New ComboBox
    Private ReadOnly numericPriority As New NumericUpDown
    Private ReadOnly textBoxReferenceIds As New TextBox

    Public Sub New(ByVal action As GAction)
        _gAction = action
        Me.Text = GAction.GetActionPadActionLabel(action.ActionPadAction)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New Size(420, 150)

        comboBoxAction.DropDownStyle = ComboBoxStyle.DropDownList
        comboBoxAction.SetBounds(110, 12, 298, 21)
        For Each value As Torvozo.Services.ActionPadActionEnum In [Enum].GetValues(GetType(Torvozo.Services.ActionPadActionEnum))
            comboBoxAction.Items.Add(New TorvoZo.Windows.Forms.OneToOneRelationStruct(value, GAction.GetActionPadActionLabel(value)))
            If value = action.ActionPadAction Then comboBoxAction.SelectedIndex = comboBoxAction.Items.Count - 1
        Next
        numericPriority.SetBounds(110, 44, 80, 21)
        numericPriority.Maximum = 999
        numericPriority.Value = Math.Max(0, Math.Min(999, action.Priority))
        textBoxReferenceIds.SetBounds(110, 76, 298, 21)
        textBoxReferenceIds.Text = GData.GActionPad.AppendIds(action.ReferenceIds.ToArray())

        Dim buttonOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        buttonOK.SetBounds(252, 114, 75, 23)
        Dim buttonCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        buttonCancel.SetBounds(333, 114, 75, 23)
        Me.AcceptButton = buttonOK
        Me.CancelButton = buttonCancel

        Me.Controls.AddRange(New Control() {NewLabel("Action:", 15), comboBoxAction, _
                                            NewLabel("Priority:", 47), numericPriority, _
                                            NewLabel("References:", 79), textBoxReferenceIds, _
                                            buttonOK, buttonCancel})
    End Sub

    Private Shared Function NewLabel(ByVal text As String, ByVal top As Integer) As Label
        Dim label As New Label With {.Text = text, .AutoSize = True}
        label.Location = New Point(12, top)
        Return label
    End Function

    ''' <summary>
    ''' The edited action (the one given to the constructor).
    ''' </summary>
    Public ReadOnly Property GAction() As GAction
        Get
            Return _gAction
        End Get
    End Property

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If Me.DialogResult = DialogResult.OK AndAlso comboBoxAction.SelectedItem IsNot Nothing Then
            _gAction.ActionPadAction = CType(CType(comboBoxAction.SelectedItem, TorvoZo.Windows.Forms.OneToOneRelationStruct).RelatedObject, Torvozo.Services.ActionPadActionEnum)
            _gAction.Priority = CInt(numericPriority.Value)
            _gAction.ReferenceIds.Clear()
            Dim ids As String() = GData.GActionPad.SplitIds(textBoxReferenceIds.Text)
            If ids IsNot Nothing Then _gAction.ReferenceIds.AddRange(ids)
        End If
    End Sub

End Class
