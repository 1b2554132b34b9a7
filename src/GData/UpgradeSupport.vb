Option Strict Off
Option Explicit On

''' <summary>
''' The default instances of the global objects of GBasic, GSafe, GDevice and GData, created once
''' when the module is first used.
''' </summary>
Friend Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal
    Friend GDGlobal_definst As New GDGlobal
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
End Module
