' Holds one shared instance of each library's global object, created when the module is first
' used, for code in this assembly to reach through these Friend fields.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GDevice
Imports GGQuery
Imports GSale
Imports GGCardSystem

Module UpgradeSupport
  Friend GGCGlobal_definst As New GGCGlobal
  Friend GBasicGBGlobal_definst As New GBGlobal
  Friend GDataGDGlobal_definst As New GDGlobal
  Friend GDeviceGDevGlobal_definst As New GDevGlobal
  Friend GGCardSystemGCSGlobal_definst As New GGCardSystem.GCSGlobal
  Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal
  Friend GGQueryGGQGlobal_definst As New GGQuery.GGQGlobal

End Module
