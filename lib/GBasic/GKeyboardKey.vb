''' <summary>
''' A key of the keyboard that an action pad button sends, known by its name (F1, Enter,
''' Escape...: the names of System.Windows.Forms.Keys).
''' </summary>
Public Class GKeyboardKey

    Public ReadOnly Key As Windows.Forms.Keys
    Public ReadOnly Label As String

    Private Sub New(ByVal Key As Windows.Forms.Keys)
        Me.Key = Key
        Label = Key.ToString()
    End Sub

    ''' <summary>
    ''' The key of the name Key (case ignored); Nothing when no key has that name.
    ''' </summary>
    Public Shared Function GetKeyboardKeyFromKey(ByVal Key As String) As GKeyboardKey
        Dim k As Windows.Forms.Keys
        If String.IsNullOrEmpty(Key) OrElse IsNumeric(Key) OrElse Not [Enum].TryParse(Key, True, k) Then Return Nothing
        Return New GKeyboardKey(k)
    End Function

End Class
