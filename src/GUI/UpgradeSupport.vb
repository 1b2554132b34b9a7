''' <summary>
''' Holds one shared default instance each of GUIGlobal, GBasic.GBGlobal and GGPLApplication for
''' code in this assembly.
''' </summary>
Module UpgradeSupport
    Friend GUIGlobal_definst As New GUIGlobal()
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal()
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication()
End Module
