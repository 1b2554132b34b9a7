' Creates one global object per library and keeps it in module fields. GD and GGSD are read from
' the global objects created just before them, so InitUpgradeSupport must run before any of these
' fields are used.
Option Strict Off
Option Explicit On

Module UpgradeSupport

    Friend GUIGUIGlobal_definst As GUI.GUIGlobal
    Friend GBasicGBGlobal_definst As GBasic.GBGlobal
    Private GDataGDGlobal_definst As GData.GDGlobal
    Friend GD As GData.GGData
    Private GSDControlGlobal As GSDControl.GSDGlobal
    Friend GGSD As GSDControl.GGSDControl
    Friend GGPLApplication_definst As GPLApplication.GGPLApplication
    Public Sub InitUpgradeSupport()
        GUIGUIGlobal_definst = New GUI.GUIGlobal
        GBasicGBGlobal_definst = New GBasic.GBGlobal
        GDataGDGlobal_definst = New GData.GDGlobal
        ' GD is taken from the GDGlobal created on the line above, so that object must exist
        ' first.
        GD = GDataGDGlobal_definst.GD
        GSDControlGlobal = New GSDControl.GSDGlobal
        GGSD = GSDControlGlobal.GGSDC
        GGPLApplication_definst = New GPLApplication.GGPLApplication

    End Sub
    
End Module
