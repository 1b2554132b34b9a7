' Holds one instance of each library's global object, shared across the assembly, and exposes GD
' and GU read from those instances. MyGTransmission creates its global object on first access.
Imports GDevice
Imports GReport
Imports System.Windows.Forms
Imports GPLApplication
Imports GSale

Friend Module UpgradeSupport
    Private _GTransmissionGTGlobal As GTransmission.GTGlobal
    Public ReadOnly Property MyGTransmission() As GTransmission.GGTransmission
        Get
            If _GTransmissionGTGlobal Is Nothing Then _GTransmissionGTGlobal = New GTransmission.GTGlobal
            MyGTransmission = _GTransmissionGTGlobal.GT
        End Get
    End Property
    Friend GBasicGBGlobal_definst As GBasic.GBGlobal = New GBasic.GBGlobal()
    Friend GDeviceGDevGlobal_definst As GDevice.GDevGlobal = New GDevice.GDevGlobal()
    Friend GUIGUIGlobal_definst As GUI.GUIGlobal = New GUI.GUIGlobal()
    Friend GSafeGSGlobal_definst As GSafe.GSGlobal = New GSafe.GSGlobal()
    Friend GDataGDGlobal_definst As GData.GDGlobal = New GData.GDGlobal()
    Friend GGPLApplication_definst As GPLApplication.GGPLApplication = New GPLApplication.GGPLApplication()
    Friend GReportGRGlobal_definst As GReport.GRGlobal = New GReport.GRGlobal()
    Friend GInvoicingGIGlobal_definst As GInvoicing.GIGlobal = New GInvoicing.GIGlobal()
    ''' <summary>
    ''' Module fields are initialised in declaration order, so GD and GU must stay below the globals
    ''' they read, or those globals would still be Nothing.
    ''' </summary>
    Friend GD As GData.GGData = GDataGDGlobal_definst.GD
    Friend GU As GUI.GGUI = GUIGUIGlobal_definst.GU
End Module
