' Creates one module-wide instance of each library's global object. This library reaches the data,
' basic, invoicing and account code through these instances.
Option Strict Off
Option Explicit On

Module UpgradeSupport

    '
    ' Global variable instances
    '

    Friend GDataGDGlobal_definst As New GData.GDGlobal
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GInvoicingGIGlobal_definst As New GInvoicing.GIGlobal
    Friend GAccountGAGlobal_definst As New GAccount.GAGlobal
    Friend GSafeGSGlobal_definst As New GSafe.GSGlobal

End Module
