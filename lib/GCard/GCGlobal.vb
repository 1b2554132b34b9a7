''' <summary>
''' The global object of GCard: every New GCGlobal gives the same GC.
''' </summary>
Public Class GCGlobal

    Friend Shared ReadOnly Instance As New GGCard

    Public ReadOnly Property GC() As GGCard
        Get
            Return Instance
        End Get
    End Property

End Class
