''' <summary>
''' Creates one default instance of each referenced library's global object, kept in module fields
''' for the life of the program.
''' </summary>
Friend Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
    Friend GSDKeyDGSDKDGlobal_definst As New GSDKeyD.GSDKDGlobal
End Module
