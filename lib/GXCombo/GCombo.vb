''' <summary>
''' The older code/label combo of the forms: a GComboBox whose filling can be framed by
''' BeginLoad/EndLoad (no redraw and no Change in between) and whose shown label is defText.
''' </summary>
Public Class GCombo
    Inherits GXComboBox.GComboBox

    Public Sub BeginLoad()
        mLoading = True
        BeginUpdate()
    End Sub

    Public Sub EndLoad()
        EndUpdate()
        mLoading = False
    End Sub

    ''' <summary>
    ''' The label of the selected item.
    ''' </summary>
    Public ReadOnly Property defText() As String
        Get
            Return GetSelectedLabel()
        End Get
    End Property

End Class
