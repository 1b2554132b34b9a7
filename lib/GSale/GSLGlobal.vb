''' <summary>
''' The global object of GSale: every New GSLGlobal gives the same GSL.
''' </summary>
Public Class GSLGlobal

    Friend Shared ReadOnly Instance As New GGSale

    Public ReadOnly Property GSL() As GGSale
        Get
            Return Instance
        End Get
    End Property

End Class
