''' <summary>
''' The global object of GBasic: every New GBGlobal gives the same GB.
''' </summary>
Public Class GBGlobal

    Friend Shared ReadOnly Instance As New GGBasic

    Public ReadOnly Property GB() As GGBasic
        Get
            Return Instance
        End Get
    End Property

End Class
