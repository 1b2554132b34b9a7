' Holds process-wide handles to the GSD, device, basic and data libraries plus a message store,
' and loads this component's settings once through Init.
Imports GSDControl

Module GGlobal
    Public SkipGetCounters As Boolean


    ''' <summary>
    ''' Module fields initialize in declaration order, so each private global object must stay above
    ''' the public handle read from it, or that handle would be Nothing.
    ''' </summary>
    Private MyGSDGlobal As New GSDGlobal
    Public GGSDC As GSDControl.GGSDControl = MyGSDGlobal.GGSDC
    Public GGSDHS2 As GSDControl.GGSDHS2 = MyGSDGlobal.GGSDHS2

    Private MyGDEVGlobal As New GDevice.GDevGlobal
    Public GDEV As GDevice.GGDevice = MyGDEVGlobal.GDev

    Private MyGBGlobal As New GBasic.GBGlobal
    Friend GB As GBasic.GGBasic = MyGBGlobal.GB

    Private MyGDGlobal As New GData.GDGlobal
    Friend GD As GData.GGData = MyGDGlobal.GD

    Public MMessage As New GBasic.GMMessage

    Public InitOK As Boolean
    ''' <summary>
    ''' Reads GACHSH2.ini under GB.GPath to get the message database path (relative to GB.G7Path)
    ''' and the SkipGetCounters flag. InitOK is set only after the message file opens, so a failed
    ''' call is retried in full next time.
    ''' </summary>
    Public Function Init() As Boolean
        If InitOK Then Return True
        Dim MyConfig As New GBasic.GConfig
        Dim mdbName As String = Nothing
        MyConfig.Init(GB.GPath & "\Ini\GACHSH2.ini")
        MyConfig.ReadString("Database", "Message", "Message\GMGACHSH2.mdb", mdbName, False)
        MyConfig.ReadBoolean("Param", "SkipGetCounters", False, SkipGetCounters)
        'Chargement des fichiers de messages
        If Not MMessage.Init(GB.G7Path & "\" & mdbName) Then
            GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMInitError) & " GACHSH2", "GGLobal", "Init", "")
            Return False
        End If
        InitOK = True
        Return True
    End Function

    ''' <summary>
    ''' Message domains are numbered from 1, so GMRide is 2 and TransactionStatus is 3.
    ''' </summary>
    Public Enum MessageDomainEnum
        GPermissionHSH2 = 1
        GMRide
        TransactionStatus
    End Enum


End Module
