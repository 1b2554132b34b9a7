''' <summary>
''' The global object of GTransmission: every New GTGlobal gives the same GT.
''' </summary>
Public Class GTGlobal

    Private Shared ReadOnly Instance As New GGTransmission

    Public ReadOnly Property GT() As GGTransmission
        Get
            Return Instance
        End Get
    End Property

End Class

''' <summary>
''' The transmission of a cash desk's data to and from the central site.
''' </summary>
Public Class GGTransmission
End Class

''' <summary>
''' The transmission set for a cash desk.
''' </summary>
Public Class GTransmissionConfig
    Public Current As GDeclaration.ECurrentTransmission
End Class

Public NotInheritable Class GDeclaration

    ''' <summary>
    ''' How the data go; the kiosk reads the same numbers as its ETransmissionAutomat.
    ''' </summary>
    Public Enum ECurrentTransmission
        ECTNone = 0
        ECTModem = 1
        ECTNetwork = 2
    End Enum

End Class
