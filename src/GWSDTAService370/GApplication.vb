' Checks the startup configuration for the 370 control type and records the result in the system
' audit log. One shared instance is created when the class loads and is handed out through
' GetApplication. Start walks every supplied config and, for each 370 entry, logs an error if it
' has no web cash desks or lacks an absolute URL. The success message is written only when at
' least one 370 config was seen and none failed.
Imports GBasic
Imports GDta.GDeclaration
Imports GDta.GDTAPersist
Imports GWSDTAService

Public Class GApplication
    Implements IApplication

    Private Shared application As New GApplication

    Private Sub New()

    End Sub

    Public Shared Function GetApplication() As IApplication
        If (application Is Nothing) Then application = New GApplication()
        Return application
    End Function

    Public Sub Start(ByVal configs As IEnumerable(Of Config), ByVal mdb As GMDB, ByVal logMaker As GLogMaker) Implements IApplication.Start
        Dim blnFound As Boolean = False
        Dim blnError As Boolean = False

        For Each config As Config In configs
            If (config.ACType = EControlType.WSDTr370) Then
                blnFound = True

                ' DirectCast throws InvalidCastException if a config reports the 370 type but is
                ' not a Config370.
                Dim config370 = DirectCast(config, Config370)
                If Not config370.WebCashDesks.Any() Then
                    logMaker.AddNewSystemAuditLog(LogLevel.ERROR, "Application_Start: [370] No webCashDesk found (CompanyCode=" & config.CompanyCode & ")", mdb)
                    blnError = True
                End If

                ' Absolute rejects relative URLs such as "svc/path".
                If String.IsNullOrEmpty(config370.Url) _
                    OrElse Not Uri.IsWellFormedUriString(config370.Url, UriKind.Absolute) Then
                    logMaker.AddNewSystemAuditLog(LogLevel.ERROR, "Application_Start: [370] Invalid URL (CompanyCode=" & config.CompanyCode & ", URL='" & config370.Url & "')", mdb)
                    blnError = True
                End If
            End If
        Next

        ' If there are no 370 configs, nothing is logged, not even an error.
        If (blnFound And Not blnError) Then
            logMaker.AddNewSystemAuditLog(LogLevel.INFO, "Application_Start: [370] System initialized", mdb)
        End If
    End Sub
End Class
