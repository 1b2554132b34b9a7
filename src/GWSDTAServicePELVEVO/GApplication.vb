' Writes one Info system audit entry marking this partner's application as initialized, but only
' when at least one supplied config uses the AdmisionControl type. A single shared instance serves
' all callers through GetApplication.
Imports GWSDTACommon
Imports GBasic
Imports GDta
Imports GDta.GDTAPersist
Imports GBasic.GMStr
Imports GWSDTAService

Public Class GApplication
    Implements IApplication

    ' Singleton design pattern
    Private Shared application As New GApplication
    Private Sub New()
    End Sub
    ''' <summary>
    ''' The shared field is filled when the class loads, so this normally returns that same
    ''' instance; a new one is built only if the field is Nothing.
    ''' </summary>
    Public Shared Function GetApplication() As IApplication
        If application Is Nothing Then
            application = New GApplication
        End If
        Return application
    End Function

    Public Sub Start(configs As IEnumerable(Of Config), mdb As GMDB, logMaker As GLogMaker) Implements IApplication.Start
        Dim startToEmisor As Boolean
        Dim isStart As Boolean

        startToEmisor = False
        isStart = False
        ' Any one AdmisionControl config is enough to set the flag; an empty sequence leaves it
        ' False and nothing is logged.
        For Each configItem As Config In configs
            If configItem.ACType = GDta.GDeclaration.EControlType.AdmisionControl Then startToEmisor = True
        Next
        If startToEmisor And Not isStart Then
            logMaker.AddNewSystemAuditLog(LogLevel.Info, "Application_Start: [PELVEVO] " & "System initialized", mdb)
        End If
    End Sub
End Class
