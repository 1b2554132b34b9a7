#Region " File Description "
' =================================================================================================
'
'   File: DtaService - Global.vb
'
'   Description:
'       GWSDTA - Global Class
'
' -------------------------------------------------------------------------------------------------
#End Region

#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports System.Web
Imports System.Web.UI
Imports GDta.GDeclaration
Imports GWSDTAService

#End Region


''' <summary>
''' Wires the data-exchange services into the web host. Application_Start reads settings from
''' AppSettings and registers the PELVEVO, 370 and HS2 applications with the shared GApplication,
''' and Application_End shuts it down. GetService turns a session from GetSession into a service,
''' starting the applications first when needed.
''' </summary>
Public Module GGlobal

#Region " Methods "

#Region " Application "

    Public Sub Application_Start()
        ' Set the application settings
        Dim Settings As GSettings = New GSettings()
        With Settings
            ' A missing AppSettings key yields Nothing, which is passed on to GApplication.Start
            ' unchanged.
            .dsn = System.Configuration.ConfigurationManager.AppSettings("dsn")
            .logArchives = System.Configuration.ConfigurationManager.AppSettings("logArchives")
            .logFlow = System.Configuration.ConfigurationManager.AppSettings("logFlow")
            .logPath = System.Configuration.ConfigurationManager.AppSettings("logPath")
        End With
        ' Initialize all applications
        Dim Applications As List(Of IApplication) = New List(Of IApplication)
        With Applications
            .Add(GWSDTAServicePELVEVO.GApplication.GetApplication)
            .Add(GWSDTAService370.GApplication.GetApplication)
            .Add(GWSDTAServiceHS2.GApplication.GetApplication)
        End With
        GWSDTAService.GApplication.Start(Applications, Settings)
    End Sub
    Public Sub Application_End()
        GWSDTAService.GApplication.End()
    End Sub

#End Region

#Region " Session "

    ''' <summary>
    ''' Each call returns a new session, and GetService needs this concrete GSession type.
    ''' </summary>
    Public Function GetSession() As ISession
        Return New GWSDTAService.GSession
    End Function

#End Region

#Region " Service "
    Public Function GetService(ByVal session As ISession) As IContractorService
        ' Serializes first calls so that only one thread at a time can run Application_Start.
        SyncLock "GetService"
            If Not GWSDTAService.GApplication.IsInitialized Then
                Application_Start()
            End If
            ' If starting still left GApplication uninitialized, fail here rather than build a
            ' service on a system that never started.
            If Not GWSDTAService.GApplication.IsInitialized Then
                Throw New Exception("System not initialized")
            End If

            ' Only _370 selects the 370 service; every other control type, including unlisted
            ' values, falls through to PELVEVO.
            Select Case session.ControlType
                Case EControlType.WSDTr370
                    ' CType throws InvalidCastException for any ISession that is not a
                    ' GWSDTAService.GSession, such as one not obtained from GetSession.
                    Return New GWSDTAService370.GService(CType(session, GWSDTAService.GSession))
                Case EControlType.HS2
                    Return New GWSDTAServiceHS2.GService(CType(session, GWSDTAService.GSession))
            End Select

            Return New GWSDTAServicePELVEVO.GService(CType(session, GWSDTAService.GSession))
        End SyncLock
    End Function
#End Region

#End Region

End Module
