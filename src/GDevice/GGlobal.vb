' Holds the device layer's shared state: the device object, an init flag, one request, photo and
' display manager each, and the database and message objects. It also forwards trace output and
' looks up global messages.
Imports SelraLia
Imports UpgradeSupport.GBasicGBGlobal_definst
Imports GKDLib
Module GGlobal

#Region "Member variables"
    Public GDevI As GGDevice
    Public InitOk As Boolean

#Region "Class"
    Public MRequest As New GMRequest
    Public MPhoto As New GMPhoto
    Public MDisplay As New GMDisplay

#Region "MDB"
    Public MDB As GBasic.GMDB
#End Region

#End Region

#End Region

#Region "Enumerations"

    Public Enum GlobalLabelEnum
        DataCarrierRequired = 0
    End Enum

#End Region

#Region "Methods"

    Sub TracePrint(ByVal level As SelraLia.TraceLevel, ByVal msg As String)
        GGDevice.TracePrintEngine.Print(level, msg)
    End Sub
    ''' <summary>
    ''' MMessage is declared without an instance, so it must be assigned before this is called.
    ''' </summary>
    Function GetGlobalMessage(ByVal code As GlobalLabelEnum) As String
        Return GGlobal.MMessage.FindMessage(GDeclaration.EMessageArborescence.EMsgGlobal, code)
    End Function

    Public MMessage As GBasic.GMMessage

#End Region

End Module

#Region "Numerations"

#End Region

#Region "Methods"

#End Region

#Region "ManagingClasses"
#End Region

#Region "Classes"

#End Region

#Region "Tables"

#End Region
