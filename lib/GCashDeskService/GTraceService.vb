Option Explicit On
Option Strict On

''' <summary>
''' The trace of the cash desk: what its windows and services write through the .NET trace
''' (Torvozo.Helpers.TraceHelper), kept in the installation's log as SelraLia's trace source
''' CashDeskServices (Log\cashdeskservices.log), at the level that GTrace.ini gives that source
''' ([TraceLevel] CashDeskServices): Off writes nothing, Verbose adds the method calls.
''' </summary>
Public Class GTraceService
    Inherits TraceService

    Private Const _cSource As String = "CashDeskServices"

    Private Shared _myInstance As GTraceService
    Public Shared ReadOnly Property MyInstance() As GTraceService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GTraceService()
            End If
            Return _myInstance
        End Get
    End Property

    ' Writes the .NET trace into the log file, a line at a time (other programs share the folder).
    Private ReadOnly _listener As New LogListener()

    Private Sub New()
        MyBase.New()
    End Sub

    Private NotInheritable Class LogListener
        Inherits System.Diagnostics.TraceListener

        Public Overrides Sub Write(message As String)
            SyncLock Me
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(TraceFile()))
                System.IO.File.AppendAllText(TraceFile(), message)
            End SyncLock
        End Sub

        Public Overrides Sub WriteLine(message As String)
            Write(message & Environment.NewLine)
        End Sub
    End Class

    Private Shared Function TraceFile() As String
        Return System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GPath, "Log"), _cSource.ToLowerInvariant() & ".log")
    End Function

    Private Shared Function TraceIni() As GBasic.GConfig
        Return New GBasic.GConfig(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GPath, "Ini"), "GTrace.ini"))
    End Function

    ''' <summary>
    ''' Traces at the level the configuration gives: the listener while it is not Off, the method
    ''' calls when Verbose.
    ''' </summary>
    Friend Sub Apply()
        Dim level As System.Diagnostics.TraceLevel = GetTraceConfiguration().TraceLevel
        System.Diagnostics.Trace.Listeners.Remove(_listener)
        If level <> System.Diagnostics.TraceLevel.Off Then
            System.Diagnostics.Trace.Listeners.Add(_listener)
        End If
        Torvozo.Helpers.TraceHelper.UseMethodCallTracking = level = System.Diagnostics.TraceLevel.Verbose
    End Sub

    ''' <summary>
    ''' The level of GTrace.ini, SelraLia's Debug being .NET's Verbose; Info when none is set, as
    ''' SelraLia takes it.
    ''' </summary>
    Public Overrides Function GetTraceConfiguration() As TraceConfigurationView
        Dim text As String = Nothing
        TraceIni().ReadString("TraceLevel", _cSource, "Info", text)
        Dim level As SelraLia.TraceLevel
        If Not [Enum].TryParse(text, True, level) Then
            level = SelraLia.TraceLevel.Info
        End If
        Return New TraceConfigurationView(_cSource, _cSource, CType(Math.Min(CInt(level), CInt(SelraLia.TraceLevel.Verbose)), System.Diagnostics.TraceLevel))
    End Function

    Public Overrides Function GetTraceConfiguration(levelToUpdate As Torvozo.Services.SettingsLevelEnum) As TraceConfigurationView
        Return GetTraceConfiguration()
    End Function

    Public Overrides Function SetTraceConfiguration(traceConfigurationView As TraceConfigurationView) As Torvozo.Services.ValidationView
        If Not TraceIni().WriteString("TraceLevel", _cSource, traceConfigurationView.TraceLevel.ToString()) Then
            Return New Torvozo.Services.ValidationView(False, GetExceptionString())
        End If
        Apply()
        Return New Torvozo.Services.ValidationView(True)
    End Function

    Public Overrides Function IsTraceConfigurationModificationAllowed(login As LoginView) As Torvozo.Services.ValidationView
        Return New Torvozo.Services.ValidationView(GGCashDeskService.MyInstance.Cashier.IsAdmin())
    End Function

    Public Overrides Function GetTraceFileInBytes(login As LoginView) As Byte()
        If Not System.IO.File.Exists(TraceFile()) Then
            Return Nothing
        End If
        SyncLock _listener
            Return System.IO.File.ReadAllBytes(TraceFile())
        End SyncLock
    End Function

    ''' <summary>
    ''' The trace as a page for the trace window, beside the log file; Nothing with no trace.
    ''' </summary>
    Public Overrides Function GetTraceFilePathInHtml(login As LoginView) As String
        Dim lines As Byte() = GetTraceFileInBytes(login)
        If lines Is Nothing Then
            Return Nothing
        End If
        Dim page As String = System.IO.Path.ChangeExtension(TraceFile(), ".html")
        System.IO.File.WriteAllText(page, "<html><body><pre>" & System.Net.WebUtility.HtmlEncode(System.Text.Encoding.UTF8.GetString(lines)) & "</pre></body></html>")
        Return page
    End Function

    ''' <summary>
    ''' Who sends the trace: the company, the cash desk, the cashier and when.
    ''' </summary>
    Public Overrides Function GetEMailBody(login As LoginView) As String
        Dim desk As GData.GCashDesk = GGCashDeskService.MyInstance.CashDesk
        Return GGCashDeskService.MyInstance.Company.Name.Value & Environment.NewLine &
            GBasic.GGBasic.FormatId(desk.CompanyCode, desk.Code) & " " & desk.Label.Value & Environment.NewLine &
            login.UserId & Environment.NewLine & DateTime.Now.ToString()
    End Function

    Public Overrides Function ClearTraceData(login As LoginView) As Torvozo.Services.ValidationView
        SyncLock _listener
            System.IO.File.Delete(TraceFile())
        End SyncLock
        Return New Torvozo.Services.ValidationView(True)
    End Function
End Class
