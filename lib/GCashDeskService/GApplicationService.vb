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

    ''' <summary>
    ''' The newest service pack shared with the cash desks (a folder of the service pack folder
    ''' under the shared path, named by its version) that is newer than the installation's version
    ''' ([IXNOREL] VERSION of GBasic.ini); Nothing when there is none.
    ''' </summary>
    Private Shared Function FindServicePack() As System.IO.DirectoryInfo
        Dim folder As New System.IO.DirectoryInfo(SelraLia.GG7.GetServicePackFolder())
        Dim newest As System.IO.DirectoryInfo = Nothing
        Dim installed As Version = Nothing
        If Not folder.Exists OrElse Not Version.TryParse(SelraLia.GG7.GetAppInstallVersion(), installed) Then
            Return Nothing
        End If
        For Each pack As System.IO.DirectoryInfo In folder.GetDirectories()
            Dim packVersion As Version = Nothing
            If Version.TryParse(pack.Name, packVersion) AndAlso packVersion > installed AndAlso (newest Is Nothing OrElse packVersion > Version.Parse(newest.Name)) Then
                newest = pack
            End If
        Next
        Return newest
    End Function

    Public Overrides Function IsApplicationSoftwareUpdateAvailable() As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(FindServicePack() IsNot Nothing)
    End Function

    ''' <summary>
    ''' Installs the newest service pack: its files go into the installation, at the same place
    ''' in it, and the installation takes its version.
    ''' </summary>
    Public Overrides Function UpdateApplicationSoftware() As Torvozo.Services.ValidationView
        Dim pack As System.IO.DirectoryInfo = FindServicePack()
        If pack Is Nothing Then
            Return New Torvozo.Services.ValidationView(False)
        End If
        Try
            For Each file As System.IO.FileInfo In pack.GetFiles("*", System.IO.SearchOption.AllDirectories)
                Dim target As String = System.IO.Path.Combine(GGlobal.MyGBasic.GPath, file.FullName.Substring(pack.FullName.Length + 1))
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(target))
                file.CopyTo(target, True)
            Next
        Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return New Torvozo.Services.ValidationView(False, ex.Message)
        End Try
        Dim installation As New GBasic.GConfig(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GPath, "Ini"), "GBasic.ini"))
        installation.WriteString("IXNOREL", "VERSION", pack.Name)
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
