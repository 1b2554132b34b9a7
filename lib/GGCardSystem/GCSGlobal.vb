''' <summary>
''' The global object of GGCardSystem: every New GCSGlobal gives the same GGCS.
''' </summary>
Public Class GCSGlobal

    Friend Shared ReadOnly Instance As New GGGCardSystem

    Public ReadOnly Property GGCS() As GGGCardSystem
        Get
            Return Instance
        End Get
    End Property

End Class

''' <summary>
''' The card-system component shared by its callers.
''' </summary>
Public Class GGGCardSystem
End Class
