' Unless _MyType is "Empty", creates one default instance of this library's global class and of
' five other libraries' global classes, each kept as a Friend module field.
Option Strict On
Option Explicit On


#If _MyType <> "Empty" Then

Module UpgradeSupport
    Friend GSDKDGlobal_definst As GSDKDGlobal = New GSDKDGlobal
    Friend GBasicGBGlobal_definst As GBasic.GBGlobal = New GBasic.GBGlobal
    Friend GDataGDGlobal_definst As GData.GDGlobal = New GData.GDGlobal
    Friend GDeviceGDevGlobal_definst As GDevice.GDevGlobal = New GDevice.GDevGlobal
    Friend GSDControlGSDGlobal_definst As GSDControl.GSDGlobal = New GSDControl.GSDGlobal
    Friend GSafeGSGlobal_definst As GSafe.GSGlobal = New GSafe.GSGlobal
End Module
#End If
