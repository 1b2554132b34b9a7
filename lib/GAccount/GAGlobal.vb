''' <summary>
''' The global object of GAccount: GAGlobal.GA, or (New GAGlobal).GA, is always the same GA.
''' </summary>
Public Class GAGlobal

    Private Shared ReadOnly Instance As New GGAccount

    Public Shared ReadOnly Property GA() As GGAccount
        Get
            Return Instance
        End Get
    End Property

End Class
