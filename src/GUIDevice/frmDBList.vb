' Pop-up list that acts as a drop-down editor over the current cell of a C1TrueDBGrid. ShowList
' builds the form, places it just below the cell with the column's width, and blocks in
' ShowDialog. Hovering moves the selection, a click or Enter confirms it, and Escape cancels. The
' caller gets the selected item, or Nothing when the dialog did not end with OK.
Option Strict On
Option Explicit On
Imports C1.Win.C1TrueDBGrid

Public Class frmDBList

    ''' <summary>
    ''' showEmptyString puts a blank entry first so the user can choose no value; without a default
    ''' item the first entry is selected.
    ''' </summary>
    Public Shared Function ShowList(ByVal dbgrid As C1TrueDBGrid, ByVal title As String, _
                                    ByVal items() As Object, ByVal defaultItem As Object, _
                                    ByVal showEmptyString As Boolean) As Object
        Dim frmObject As New frmDBList
        Dim CellPos As Point = GetCurrentCellLocation(dbgrid)

        With frmObject
            .Text = title
            .StartPosition = FormStartPosition.Manual
            .SetDesktopLocation(CellPos.X, CellPos.Y)

            If showEmptyString Then
                .lstItems.Items.Add(String.Empty)
            End If

            .lstItems.Items.AddRange(items)

            If defaultItem IsNot Nothing Then
                .lstItems.SelectedItem = defaultItem
            ElseIf .lstItems.Items.Count > 0 Then
                .lstItems.SelectedIndex = 0
            End If

            .ClientSize = New Size(GetCurrentColumnWidth(dbgrid), .lstItems.PreferredHeight)
        End With

        ' Return reads SelectedItem before the Finally block disposes the form.
        Try
            If frmObject.ShowDialog <> Windows.Forms.DialogResult.OK Then Return Nothing

            Return frmObject.lstItems.SelectedItem
        Finally
            frmObject.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' x adds the record selector width to the widths of the visible columns left of the current
    ''' one, and y is the bottom of the current row, so the list opens just beneath the cell.
    ''' Example: selector 20, visible columns 0 and 1 of widths 80 and 100, Col 2 gives x 200, which
    ''' PointToScreen then converts to screen pixels.
    ''' </summary>
    Private Shared Function GetCurrentCellLocation(ByVal DBGrid As C1TrueDBGrid) As Point
        Dim x, y, i As Integer

        With DBGrid
            ' Get x-coordinate
            x = 0
            If .RecordSelectors Then
                x += .RecordSelectorWidth
            End If
            For i = 0 To .Col - 1
                If .Splits(0).DisplayColumns(i).Visible Then
                    x += .Splits(0).DisplayColumns(i).Width
                End If
            Next

            ' Get y-coordinate
            y = .RowTop(.Row) + .RowHeight()
        End With

        Return DBGrid.PointToScreen(New Point(x, y))
    End Function

    ''' <summary>
    ''' When the last column stretches to the right edge, its width is what the grid leaves after
    ''' the selector and the other visible columns. Example: grid 500, selector 20, other columns 80
    ''' and 100 give 300. Otherwise the column's own width is used.
    ''' </summary>
    Private Shared Function GetCurrentColumnWidth(ByVal DBGrid As C1TrueDBGrid) As Integer
        Dim colIndex As Integer = DBGrid.Col
        Dim index As Integer

        If DBGrid.Splits(0).ExtendRightColumn And _
           colIndex = DBGrid.Splits(0).DisplayColumns.Count - 1 Then
            GetCurrentColumnWidth = DBGrid.Width
            If DBGrid.RecordSelectors Then
                GetCurrentColumnWidth -= DBGrid.RecordSelectorWidth
            End If
            For index = 0 To DBGrid.Splits(0).DisplayColumns.Count - 2
                If DBGrid.Splits(0).DisplayColumns(index).Visible Then
                    GetCurrentColumnWidth -= DBGrid.Splits(0).DisplayColumns(index).Width
                End If
            Next
        Else
            GetCurrentColumnWidth = DBGrid.Splits(0).DisplayColumns(colIndex).Width
        End If
    End Function

    Private Sub lstItems_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstItems.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End If
    End Sub

    Private Sub lstItems_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstItems.KeyPress
        ' Enter is marked handled so the list does not also process it.
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            ChooseOk()
        End If
    End Sub

    Private Sub lstItems_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstItems.MouseClick
        ChooseOk()
    End Sub

    Private Sub ChooseOk()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub lstItems_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstItems.MouseMove
        ' IndexFromPoint returns -1 below the last item, which clears the selection; a click there
        ' then confirms with no item selected.
        lstItems.SelectedIndex = lstItems.IndexFromPoint(e.Location)
    End Sub
End Class
