Option Strict Off

''' <summary>
''' One default instance of each library global, created when the module is first used and shared
''' by every class in this namespace.
''' </summary>
Friend Module UpgradeSupport
  'UPGRADE_NOTE: GBGlobal object was upgraded to GBasicGBGlobal_definst. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC4C0DC9-2CDE-4772-90FC-2933F0C89846"'
  Friend GBasicGBGlobal_definst As New GBasic.GBGlobal
  'UPGRADE_NOTE: GDGlobal object was upgraded to GDataGDGlobal_definst. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC4C0DC9-2CDE-4772-90FC-2933F0C89846"'
  Friend GDataGDGlobal_definst As New GData.GDGlobal
  'UPGRADE_NOTE: GGRGlobal object was upgraded to GGResourceGGRGlobal_definst. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC4C0DC9-2CDE-4772-90FC-2933F0C89846"'
  Friend GGResourceGGRGlobal_definst As New GGResource.GGRGlobal
  'UPGRADE_NOTE: GIGlobal object was upgraded to GInvoicingGIGlobal_definst. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="CC4C0DC9-2CDE-4772-90FC-2933F0C89846"'
  Friend GInvoicingGIGlobal_definst As New GInvoicing.GIGlobal
End Module
