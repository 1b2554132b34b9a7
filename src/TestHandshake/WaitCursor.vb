''' <summary>
''' Sets a form's wait cursor on construction, and Dispose restores the default cursor, so a Using
''' block scopes it.
''' </summary>
Class WaitCursor
    Implements IDisposable

    Private _form As Form

    Public Sub New(ByVal form As Form)
        _form = form
        form.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub Dispose()  Implements IDisposable.Dispose
        _form.Cursor = Cursors.Default
    End Sub

End Class
