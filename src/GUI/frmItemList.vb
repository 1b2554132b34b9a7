''' <summary>
''' A list picker dialog. Init takes its size, position, captions and list options from an
''' AskItemsParams, fills the list through LoadList and then applies any default selection. Each
''' keystroke in the filter box rebuilds the list, and each selection change enables OK only while
''' something is selected. On OK, selectedItems receives the chosen entries, with the optional blank
''' row returned as Nothing. Cancel leaves selectedItems empty. Init must run before the form is
''' shown, because every handler reads _params.
''' </summary>
Friend Class frmItemList
    ''' <summary>
    ''' Starts as an empty array, so a caller reading it after the dialog closes never gets Nothing.
    ''' </summary>
    Public selectedItems() As Object = New List(Of Object)().ToArray
    Private _params As AskItemsParams

    Public Sub Init(ByVal params As AskItemsParams)
        _params = params

        ' A zero or negative width or height keeps the designer size. The location is used only
        ' when X and Y are both positive; otherwise the form opens centered.
        If params.Size.Height > 0 And params.Size.Width > 0 Then
            Me.Size = params.Size
        End If
        If params.Location.X > 0 And params.Location.Y > 0 Then
            Me.StartPosition = Windows.Forms.FormStartPosition.Manual
            Me.SetDesktopLocation(params.Location.X, params.Location.Y)
        Else
            Me.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        End If

        Me.Text = params.FormTitle
        Me.lblListTitle.Text = params.ListTitle
        If params.Icon Is Nothing Then
            Me.ShowIcon = False
        Else
            Me.Icon = params.Icon
        End If
        Me.myListBox.SelectionMode = params.SelectionMode
        Me.myListBox.Sorted = params.SortList
        Me.lblListTitle.Visible = Not String.IsNullOrEmpty(params.ListTitle)
        Me.txtFilter.Visible = params.ShowFilter


        Me.LoadList()
        Me.LoadMessage()

        ' SelectFirstItem wins over DefaultSelectedItems, which are then ignored.
        If _params.SelectFirstItem Then
            If Me.myListBox.Items.Count > 0 Then Me.myListBox.SelectedIndex = 0
            Return
        End If

        If params.DefaultSelectedItems Is Nothing OrElse params.DefaultSelectedItems.Count <= 0 Then
            Return
        End If

        For Each defaultItem In params.DefaultSelectedItems
            ' A Nothing default selects the blank row at index 0, the reverse of how cmdOK_Click
            ' turns that row into Nothing.
            If defaultItem Is Nothing And _params.AllowEmptyLine Then
                Me.myListBox.SelectedIndex = 0
            Else
                Me.myListBox.SelectedItems.Add(defaultItem)
            End If
        Next
        Return
    End Sub


    Private Sub LoadList()
        Me.myListBox.Items.Clear()

        ' The blank row is added first so that it sits at index 0, which Init and cmdOK_Click rely
        ' on. It stays even while a filter is active.
        If _params.AllowEmptyLine Then
            Me.myListBox.Items.Add(String.Empty)
        End If

        If _params.List IsNot Nothing Then
            ' The filter is a case-insensitive substring match on ToString. For example, typing
            ' "ab" keeps "CAB".
            If Me.txtFilter.Text.Trim <> "" Then
                For Each anItem In _params.List
                    If anItem.ToString.ToUpper.Contains(Me.txtFilter.Text.ToUpper.Trim) Then
                        Me.myListBox.Items.Add(anItem)
                    End If
                Next
            Else
                For Each item In _params.List
                    Me.myListBox.Items.Add(item)
                Next
            End If
        End If

        ' Clearing the items drops the selection, so the OK state must be recomputed.
        Me.UpdateContext()
    End Sub


    Private Sub UpdateContext()
        Me.cmdOK.Enabled = (Me.myListBox.SelectedItems.Count > 0)
    End Sub

    Private Sub LoadMessage()
        With GGlobal.GUII.Translator
            cmdOK.Text = .GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
            cmdCancel.Text = .GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        End With
    End Sub

    Private Sub myListBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles myListBox.DoubleClick
        ' A double-click confirms only in single-selection mode and only when OK is enabled.
        If Me.myListBox.SelectionMode = SelectionMode.One And Me.cmdOK.Enabled Then
            Me.cmdOK.PerformClick()
        End If
    End Sub

    Private Sub list_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myListBox.SelectedIndexChanged
        Me.UpdateContext()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.selectedItems = New List(Of Object)().ToArray
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim selectedItemsList As New List(Of Object)

        For Each selectedItem In Me.myListBox.SelectedItems
            ' The blank row is recognised by its position, and it is handed back to the caller as
            ' Nothing.
            If _params.AllowEmptyLine AndAlso myListBox.Items.IndexOf(selectedItem) = 0 Then
                selectedItemsList.Add(Nothing)
            Else
                selectedItemsList.Add(selectedItem)
            End If
        Next
        Me.selectedItems = selectedItemsList.ToArray

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' Each change reloads the list, so any selection made before filtering is lost.
    ''' </summary>
    Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
        Me.LoadList()
    End Sub
End Class
