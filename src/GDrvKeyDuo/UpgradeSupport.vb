''' <summary>
''' Holds one module-wide instance of each library's global object; the driver's Init calls Init on
''' several of them.
''' </summary>
Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal
    Friend GSDKeyDGSDKDGlobal_definst As New GSDKeyD.GSDKDGlobal
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
End Module
