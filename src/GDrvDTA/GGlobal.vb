''' <summary>
''' Holds the shared subsystem instances and the message store that the driver reaches through
''' Friend fields; the driver's Init initialises them in sequence.
''' </summary>
Module GGlobal
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal
    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend MMessage As New GBasic.GMMessage

    Friend Enum EDrvDTADomain
        EfrmConfigureAndTest
    End Enum

End Module
