''' <summary>
''' Base class for display drivers. Subclasses implement Init, Clear, the two-line Display and
''' Dispose, and use the GDisplay that is passed to the constructor.
''' </summary>
Public MustInherit Class GDisplayDriver : Implements IDisposable
    Public m_Display As GDisplay

    Public MustOverride Function Init() As Boolean
    Public MustOverride Sub Dispose() Implements IDisposable.Dispose
    Public MustOverride Function Clear() As Boolean
    Public MustOverride Function Display(ByVal Line1 As String, ByVal Line2 As String) As Boolean

    Public Sub New(ByVal Display As GDisplay)
        m_Display = Display
    End Sub
End Class
