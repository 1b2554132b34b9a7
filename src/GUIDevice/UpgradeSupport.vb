' Holds one shared default instance of each global object from GBasic, GDevice, GSafe, GUI, GData
' and GPLApplication. These fields stay Nothing until InitUpgradeSupport creates them, so it must
' run before any code reads them.
Imports System.Runtime.CompilerServices
Module UpgradeSupport

Friend GBasicGBGlobal_definst As GBasic.GBGlobal
Friend GDeviceGDevGlobal_definst As GDevice.GDevGlobal
Friend GSafeGSGlobal_definst As GSafe.GSGlobal
Friend GUIGUIGlobal_definst As GUI.GUIGlobal
Friend GDataGDGlobal_definst As GData.GDGlobal
Friend GGPLApplication_definst As GPLApplication.GGPLApplication
    Public Sub InitUpgradeSupport()
        GBasicGBGlobal_definst = New GBasic.GBGlobal()
        GDeviceGDevGlobal_definst = New GDevice.GDevGlobal()
        GSafeGSGlobal_definst = New GSafe.GSGlobal()
        GUIGUIGlobal_definst = New GUI.GUIGlobal()
        GDataGDGlobal_definst = New GData.GDGlobal()
        GGPLApplication_definst = New GPLApplication.GGPLApplication()
    End Sub

End Module
