Option Explicit On
Option Strict On

''' <summary>
''' Application identity of the cash desk (GuiSale), registered by InitForSplashScreen; as 009's.
''' </summary>
Public Class GApplicationService
    Inherits Torvozo.Services.ApplicationService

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
        If GGlobal.MyGPLApplication.IsInitOk OrElse GGlobal.MyGPLApplication.Init() Then
            Return GGlobal.MyGPLApplication.GetApplicationName(GPLApplication.ApplicationEnum.GuiSale)
        Else
            Return String.Empty
        End If
    End Function

    Public Overrides Function GetApplicationTitle() As String
        If GGlobal.MyGPLApplication.IsInitOk OrElse GGlobal.MyGPLApplication.Init() Then
            Return GGlobal.MyGPLApplication.GetApplicationTitle(GPLApplication.ApplicationEnum.GuiSale)
        Else
            Return String.Empty
        End If
    End Function

    Public Overrides Function GetApplicationIcon() As System.Drawing.Icon
        Return GGlobal.MyGPLApplication.GetApplicationIcon(GPLApplication.ApplicationEnum.GuiSale)
    End Function

    Public Overrides Function GetApplicationLogoBig() As System.Drawing.Image
        Return GGlobal.MyGPLApplication.GetApplicationLogoBig(GPLApplication.ApplicationEnum.GuiSale)
    End Function

    Public Overrides Function GetApplicationLogoSmall() As System.Drawing.Image
        Return GGlobal.MyGPLApplication.GetApplicationLogoSmall(GPLApplication.ApplicationEnum.GuiSale)
    End Function

    Public Overrides Function GetCopyrightText() As String
        Return GGlobal.MyGPLApplication.GetProtectionLaw()
    End Function
End Class
