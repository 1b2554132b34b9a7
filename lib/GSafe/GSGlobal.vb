''' <summary>
''' The global object of GSafe: every New GSGlobal gives the same GSA. The module GSafeGlobal gives
''' it as GSafe.GSA too.
''' </summary>
Public Class GSGlobal

    Friend Shared ReadOnly Instance As New GGSafe

    Public Shared ReadOnly Property GSA() As GGSafe
        Get
            Return Instance
        End Get
    End Property

End Class

Public Module GSafeGlobal

    Public ReadOnly Property GSA() As GGSafe
        Get
            Return GSGlobal.Instance
        End Get
    End Property

End Module
