' Checks the HS2 connection settings of each configuration when the service starts, and prepares a
' stored serial-number counter for every partner of those companies. Start skips configs of other
' control types. It logs a warning for each zero or empty setting, then calls
' GSynchronizer.CreateCounter, which also registers the lock that GSynchronizer.GetNewCounterValue
' needs later. The success message is logged only when at least one HS2 config was seen and none
' failed validation. Counter creation failures are logged but do not suppress that message.
Imports GBasic

Public Class GApplication
    Implements GWSDTAService.IApplication

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Created when the class is first used; the private constructor means this is the only
    ''' instance GetApplication hands out.
    ''' </summary>
    Private Shared application As GApplication = New GApplication()

    Public Shared Function GetApplication() As GWSDTAService.IApplication
        If application Is Nothing Then
            application = New GApplication()
        End If

        Return application
    End Function

    Public Sub Start(configs As IEnumerable(Of GDta.GDTAPersist.Config), mdb As GMDB, logMaker As GWSDTAService.GLogMaker) Implements GWSDTAService.IApplication.Start
        Dim hasAny As Boolean = False
        Dim hasError As Boolean = False

        For Each config As GDta.GDTAPersist.Config In configs
            ' Configs of other control types neither set hasAny nor get counters.
            If config.ACType = GDta.GDeclaration.EControlType.HS2 Then
                hasAny = True

                ' Relies on every HS2-typed config being a ConfigHS2; any other type throws
                ' InvalidCastException here.
                Dim cf As GDta.GDTAPersist.ConfigHS2 = DirectCast(config, GDta.GDTAPersist.ConfigHS2)

                ' portnumber 확인
                If cf.PortNumber = 0 Then
                    logMaker.AddNewSystemAuditLog(GWSDTAService.LogLevel.Warning, "Application_Start: [HS2] Invalid PortNumber (CompanyCode=" & config.CompanyCode & _
                                     ", PortNumber=" & cf.PortNumber & ")", mdb)

                    hasError = True
                End If

                ' hostname 확인
                If cf.HostName = "" Then
                    logMaker.AddNewSystemAuditLog(GWSDTAService.LogLevel.Warning, "Application_Start: [HS2] Invalid HostName (CompanyCode=" & config.CompanyCode & _
                                     ", HostName='" & cf.HostName & "')", mdb)

                    hasError = True
                End If

                ' issuerid 확인
                If cf.IssuerId = 0 Then
                    logMaker.AddNewSystemAuditLog(GWSDTAService.LogLevel.Warning, "Application_Start: [HS2] Invalid IssuerId (CompanyCode=" & config.CompanyCode & _
                                     ", IssuerId=" & cf.IssuerId & ")", mdb)

                    hasError = True
                End If

                ' receiverid 확인
                If cf.ReceiverId = 0 Then
                    logMaker.AddNewSystemAuditLog(GWSDTAService.LogLevel.Warning, "Application_Start: [HS2] Invalid ReceiverId (CompanyCode=" & config.CompanyCode & _
                                     ", ReceiverId=" & cf.ReceiverId & ")", mdb)

                    hasError = True
                End If

                ' counter
                For Each partner As GDta.GPartner In GDta.GGDta.GetPartners(New GBString(config.CompanyCode), mdb)
                    ' Runs even when validation failed, so partners always get counters. Without
                    ' this registration, GetNewCounterValue returns -1 for the partner's key.
                    If Not GSynchronizer.CreateCounter(GSynchronizer.GetSerialNumberCounterKey(partner), mdb) Then
                        Dim reason As String = "Counter creation failed (key=" & GSynchronizer.GetSerialNumberCounterKey(partner) & ")"
                        logMaker.AddNewSystemAuditLog(GWSDTAService.LogLevel.Error, "Application_Start: [HS2] " & reason, mdb)
                    End If
                Next

                cf = Nothing
            End If
        Next

        ' With no HS2 configs at all, nothing is logged.
        If hasAny And Not hasError Then
            logMaker.AddNewSystemAuditLog(GWSDTAService.LogLevel.Info, "Application_Start: [HS2] System initialized", mdb)
        End If
    End Sub
End Class
