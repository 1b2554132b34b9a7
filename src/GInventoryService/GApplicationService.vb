' Supplies the application identity that the shared service framework shows: name, title, icon,
' logos and protection text all come from MyGPLApplication for one fixed application entry. The
' version is a localized message with the installed version spliced in. A single instance is
' created lazily and registered with ApplicationServiceManager during splash-screen
' initialization.
Option Explicit On
Option Strict On

Imports SelraLia

Public Class GApplicationService
	Inherits Torvozo.Services.ApplicationService

	Private Enum LocalizationEnum As Integer
		Version
	End Enum

	''' <summary>
	''' Message domain passed with each LocalizationEnum value to MyGMessage.FindMessage; the enum
	''' value's integer is the message number within this domain.
	''' </summary>
	Private Const _cLocalizationDomain As Integer = 19

	Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
		Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
	End Function

	Private Shared _myInstance As GApplicationService
	Public Shared ReadOnly Property MyInstance() As GApplicationService
		Get
			If _myInstance Is Nothing Then
				_myInstance = New GApplicationService()
			End If
			Return _myInstance
		End Get
	End Property

	Private Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function GetApplicationName() As String
		' MyGPLApplication is initialized on first need, and Init is not called again once
		' IsInitOk is true. If Init fails, the name falls back to an empty string.
		If GGlobal.MyGPLApplication.IsInitOk OrElse (Not GGlobal.MyGPLApplication.IsInitOk AndAlso GGlobal.MyGPLApplication.Init()) Then
			Return GGlobal.MyGPLApplication.GetApplicationName(GPLApplication.ApplicationEnum.cDAPICrystalAPISample)
		Else
			Return String.Empty
		End If
	End Function

	Public Overrides Function GetApplicationTitle() As String
		If GGlobal.MyGPLApplication.IsInitOk OrElse (Not GGlobal.MyGPLApplication.IsInitOk AndAlso GGlobal.MyGPLApplication.Init()) Then
			Return GGlobal.MyGPLApplication.GetApplicationTitle(GPLApplication.ApplicationEnum.cDAPICrystalAPISample)
		Else
			Return String.Empty
		End If
	End Function

	Public Overrides Function GetApplicationIcon() As System.Drawing.Icon
		Return GGlobal.MyGPLApplication.GetApplicationIcon(GPLApplication.ApplicationEnum.cDAPICrystalAPISample)
	End Function

	Public Overrides Function GetApplicationLogoSmall() As System.Drawing.Image
		Return GGlobal.MyGPLApplication.GetApplicationLogoSmall(GPLApplication.ApplicationEnum.cDAPICrystalAPISample)
	End Function

	Public Overrides Function GetApplicationLogoBig() As System.Drawing.Image
		Return GGlobal.MyGPLApplication.GetApplicationLogoBig(GPLApplication.ApplicationEnum.cDAPICrystalAPISample)
	End Function

	Public Overrides Function GetApplicationCopyright() As String
		Return "Copyright © TORVOZO 2009"
	End Function

	Public Overrides Function GetApplicationVersion() As String
		Return FindMessage(LocalizationEnum.Version).Replace("XX.XX.XX.XX", SelraLia.GG7.GetAppInstallVersion())
	End Function

	Public Overrides Function GetCopyrightText() As String
		Return GGlobal.MyGPLApplication.GetProtectionLaw()
	End Function
End Class
