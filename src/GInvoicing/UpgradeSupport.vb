' Keeps assembly-wide default instances of the GBasic, GData and GAccount global objects.
Option Strict Off
Option Explicit On
Friend Module UpgradeSupport
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend GAccountGAGlobal_definst As New GAccount.GAGlobal
End Module
