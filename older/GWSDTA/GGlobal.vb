Imports GDta

Public Module GGlobal

    ''' <summary>
    ''' Application settings that are missing from the configuration come through as Nothing and are
    ''' stored unchanged. The PELVEVO application is always registered before the 370 one.
    ''' </summary>
    Public Sub Application_Start()
        Dim setting As New GWSDTAService.GSettings
        Dim app As List(Of GWSDTAService.IApplication)

        With setting
            .dsn = Configuration.ConfigurationManager.AppSettings("dsn")
            .logArchives = Configuration.ConfigurationManager.AppSettings("logArchives")
            .logFlow = Configuration.ConfigurationManager.AppSettings("logFlow")
            .logPath = Configuration.ConfigurationManager.AppSettings("logPath")
        End With
        app = New List(Of GWSDTAService.IApplication)

        With app
            .Add(GWSDTAServicePELVEVO.GApplication.GetApplication)
            .Add(GWSDTAService370.GApplication.GetApplication)
        End With

        GWSDTAService.GApplication.Start(app, setting)
    End Sub

    Public Sub Application_End()
        GWSDTAService.GApplication.End()
    End Sub

    Public Function GetSession() As GWSDTAService.ISession
        Return New GWSDTAService.GSession
    End Function

    Public Function GetService(ByVal session As GWSDTAService.ISession) As GWSDTAService.IContractorService
        Dim key As String = "GetService"

        ' A string literal is interned, so every caller locks the same object. This serializes the
        ' lazy start and the creation of the service.
        Threading.Monitor.Enter(key)

        Try
            ' The application starts on first use if it was not started already. If a second check
            ' still fails, the call throws instead of dispatching.
            If Not GWSDTAService.GApplication.IsInitialized Then
                Call Application_Start()
            End If

            If Not GWSDTAService.GApplication.IsInitialized Then
                Throw New Exception("System not initialized")
            End If

            ' Any control type other than C370, including an unset one, falls through to the PELVEVO
            ' service.
            Select Case session.ControlType
                Case GDeclaration.EControlType.C370
                    Return New GWSDTAService370.GService(session)

                Case Else
                    Return New GWSDTAServicePELVEVO.GService(session)
            End Select

        Finally
            ' This runs even when the Return happens inside Try, so the lock is always released.
            Threading.Monitor.Exit(key)
        End Try

    End Function

End Module
