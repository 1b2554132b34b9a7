Imports System.Diagnostics

''' <summary>
''' The calls into the system (GB.FSystem). A "window" of another program is the process that
''' shows it, and its handle that process's id.
''' </summary>
Public Class GFSystem

    Public ReadOnly SysSpecialFolder As New GFSpecialFolder

    Public Sub Sleep(ByVal Milliseconds As Integer)
        Threading.Thread.Sleep(Milliseconds)
    End Sub

    Public Function GetTempDir() As String
        Return Path.GetTempPath()
    End Function

    Public Function GetComputerName() As String
        Return Environment.MachineName
    End Function

    ''' <summary>
    ''' The handle of the program named ClassName (of this installation), or of the window titled
    ''' Title; 0 when none runs.
    ''' </summary>
    Public Function FindWindowByName(ByVal ClassName As String, ByVal Title As String) As Integer
        For Each p As Process In Process.GetProcesses()
            ' A process that ends while it is looked at is not the one sought.
            Try
                If (Not String.IsNullOrEmpty(ClassName) AndAlso (String.Equals(p.ProcessName, ClassName, StringComparison.OrdinalIgnoreCase) OrElse RunsAssembly(p.Id, ClassName)) AndAlso OfThisInstallation(p.Id)) _
                    OrElse (Not String.IsNullOrEmpty(Title) AndAlso p.MainWindowTitle = Title) Then
                    Return p.Id
                End If
            Catch ex As InvalidOperationException
            End Try
        Next
        Return 0
    End Function

    ' Under Mono a program is the process "mono" running Name.exe: its command line names it.
    Private Shared Function RunsAssembly(ByVal Id As Integer, ByVal Name As String) As Boolean
        Dim cmdline As String = "/proc/" & Id & "/cmdline"
        Try
            If Not File.Exists(cmdline) Then Return False
            For Each arg As String In File.ReadAllText(cmdline).Split(ChrW(0))
                If String.Equals(Path.GetFileName(arg), Name & ".exe", StringComparison.OrdinalIgnoreCase) Then Return True
            Next
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
        Return False
    End Function

    ' A machine here holds several installations (install roots): only a program started on this
    ' one's root (G7PATH) is on this desktop, as Windows finds only the windows of its own desktop.
    Private Shared Function OfThisInstallation(ByVal Id As Integer) As Boolean
        Try
            Return Array.IndexOf(File.ReadAllText("/proc/" & Id & "/environ").Split(ChrW(0)), "G7PATH=" & Environment.GetEnvironmentVariable("G7PATH")) >= 0
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Asks the program of the window to close; one that can't be asked is ended.
    ''' </summary>
    Public Sub CloseWindow(ByVal Wnd As Integer)
        Dim p As Process = Process.GetProcessById(Wnd)
        If Not p.CloseMainWindow() Then p.Kill()
    End Sub

    Public Sub SetFocusWindow(ByVal Wnd As Integer)
        AppActivate(Wnd)
    End Sub

End Class

''' <summary>
''' The folders that the system keeps for every user; WithSeparator ends the path with one.
''' </summary>
Public Class GFSpecialFolder

    Public Function GetDesktopDirectoryCommon(ByVal WithSeparator As Boolean) As String
        ' A system without an all-users desktop (Mono on Linux answers "") gets the user's own.
        If Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory) = "" Then Return Folder(Environment.SpecialFolder.DesktopDirectory, WithSeparator)
        Return Folder(Environment.SpecialFolder.CommonDesktopDirectory, WithSeparator)
    End Function

    Public Function GetProgramsCommon(ByVal WithSeparator As Boolean) As String
        ' Likewise the user's Start menu programs folder under the application data folder.
        If Environment.GetFolderPath(Environment.SpecialFolder.CommonPrograms) = "" Then Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft\Windows\Start Menu\Programs") & If(WithSeparator, Path.DirectorySeparatorChar, "")
        Return Folder(Environment.SpecialFolder.CommonPrograms, WithSeparator)
    End Function

    Private Shared Function Folder(ByVal Which As Environment.SpecialFolder, ByVal WithSeparator As Boolean) As String
        Dim s As String = Environment.GetFolderPath(Which)
        If WithSeparator Then s &= Path.DirectorySeparatorChar
        Return s
    End Function

End Class
