' Creates one module-level instance of each library's global object, shared across this assembly;
' GGICRide reaches the data, basic, invoicing, account and access-control layers through them.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Module UpgradeSupport

    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend GAccountGAGlobal_definst As New GAccount.GAGlobal
    Friend GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
    Friend GUIGUIGlobal_definst As New GUI.GUIGlobal
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GInvoicingGIGlobal_definst As New GInvoicing.GIGlobal
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal
End Module
