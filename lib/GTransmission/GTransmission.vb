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

    Private GD As GData.GGData

    ''' <summary>
    ''' Starts the data of the suite that the transmission reads.
    ''' </summary>
    Public Function Init() As Boolean
        GD = (New GData.GDGlobal).GD
        Return GD.Init()
    End Function

    ''' <summary>
    ''' The transmission set for the cash desk CompanyCode/Code: its data go over the network to
    ''' the desk's NetworkPath, or not at all when it has none. False when the desk is unknown.
    ''' </summary>
    Public Function FindTransmissionConfig(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Config As GTransmissionConfig) As Boolean
        Dim CashDesk As New GData.GCashDesk
        If Not GD.FindCashDesk(CompanyCode, Code, CashDesk) Then Return False
        Config.NetworkPath.Value = CashDesk.NetworkPath.Value
        Config.Current = If(Config.NetworkPath.Value <> "", GDeclaration.ECurrentTransmission.ECTNetwork, GDeclaration.ECurrentTransmission.ECTNone)
        Return True
    End Function

End Class

''' <summary>
''' The transmission set for a cash desk.
''' </summary>
Public Class GTransmissionConfig
    Public Current As GDeclaration.ECurrentTransmission
    Public NetworkPath As New GBasic.GBString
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
