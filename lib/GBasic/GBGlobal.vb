''' <summary>
''' The global object of GBasic: GBGlobal.GB (or GB of any New GBGlobal, from VB) is the one
''' GGBasic that every component shares.
''' </summary>
Public Class GBGlobal

    Friend Shared ReadOnly Instance As New GGBasic

    Public Shared ReadOnly Property GB() As GGBasic
        Get
            Return Instance
        End Get
    End Property

End Class

''' <summary>
''' GB reached without GBGlobal: GBasic.GB, or GB where GBasic is imported (a part's own GB comes
''' first).
''' </summary>
Public Module GBasicGlobal

    Public ReadOnly Property GB() As GGBasic
        Get
            Return GBGlobal.Instance
        End Get
    End Property

End Module
