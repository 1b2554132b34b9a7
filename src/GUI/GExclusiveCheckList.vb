' Makes a CheckedListBox act as a single choice when its ItemCheck handler calls these methods.
' FindSelectedItem returns the first checked index, or -1 when none is checked.
Option Explicit
Public Class GExclusiveCheckList

Private mUnchecking As Boolean

Public Sub MakeExclusive(ByRef LstBox As System.Windows.Forms.CheckedListBox, _
                         ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs)
  Dim L As Short
  Dim i As Integer
  
  i = eventArgs.Index
  If i >= LstBox.Items.Count Then Exit Sub

  ' SetItemChecked below raises ItemCheck again, which re-enters here, and the flag makes those
  ' nested calls return at once. An already checked item is forced to stay checked, so clicking it
  ' does not clear the choice.
  If mUnchecking Then Exit Sub
  If eventArgs.CurrentValue = System.Windows.Forms.CheckState.Checked Then
    eventArgs.NewValue = System.Windows.Forms.CheckState.Checked
    Exit Sub
  End If
  
  mUnchecking = True
  Try
  With LstBox
  For L = 0 To .Items.Count - 1
     If L <> eventArgs.Index And LstBox.GetItemChecked(L) Then
        LstBox.SetItemChecked(L, False)
     End If
  Next L
  End With
  Finally
    mUnchecking = False
  End Try

End Sub

''' <summary>
''' Clears the other items without the keep-checked rule, so the user can leave no item checked.
''' </summary>
Public Sub MakeExclusiveNotMandatory(ByRef LstBox As System.Windows.Forms.CheckedListBox, _
                                     ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs)
  Dim L As Short
  Dim i As Integer
  
  i = eventArgs.Index
  If i >= LstBox.Items.Count Then Exit Sub

  With LstBox
  For L = 0 To .Items.Count - 1
     If L <> eventArgs.Index And LstBox.GetItemChecked(L) Then
        LstBox.SetItemChecked(L, False)
     End If
  Next L
  End With

End Sub


Public Function FindSelectedItem(ByRef LstBox As System.Windows.Forms.CheckedListBox) As Short
  Dim L As Short
  
   For L = 0 To LstBox.Items.Count - 1
     If LstBox.GetItemChecked(L) Then
        FindSelectedItem = L
        Exit Function
     End If
  Next L
  
  FindSelectedItem = -1
End Function
End Class
