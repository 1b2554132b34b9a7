''' <summary>
''' Holds process-wide instances shared by GSDKeyD code: layer objects taken from each library's
''' global class, the message and config helpers, and the flag GGSDKeyD.Init sets.
''' </summary>
Module GGlobal

    Public GSDKDI As GGSDKeyD

    Friend GB As GBasic.GGBasic = New GBasic.GBGlobal().GB
    Friend GDev As GDevice.GGDevice = New GDevice.GDevGlobal().GDev
    Friend GD As GData.GGData = New GData.GDGlobal().GD
    Friend GGSDC As GSDControl.GGSDControl = New GSDControl.GSDGlobal().GGSDC

    Public Enum EGSDKeyDDomain
        frmDisp = 2
        GKDEncode = 3
    End Enum

    Public MMessage As GBasic.GMMessage = New GBasic.GMMessage
    Public Config As GBasic.GConfig = New GBasic.GConfig
    Public InitOK As Boolean
End Module
