' Starts the separate GTSKPrinting.exe process and confirms it came up through a file handshake
' under GLocalPath\PRINT. StartTskPrinting deletes the old TSKSTART and TSKSTATUS files and
' launches the executable with a mode argument. It then waits up to 30 s for TSKSTART and, with no
' time limit, for TSKSTATUS. SignalStart and SignalStatus write those two files in the format the
' waits expect. Whether the process is running is judged by looking for a window named
' GTskPrinting. The shared ProcessTskPrinting reference is used by WaitStatus and StopTskPrinting.
Option Strict On
Option Explicit On

Public Class GTskPrinting
    Private Const MyDomain As GDeclaration.EGDevDomain = GDeclaration.EGDevDomain.GTskPrinting
    Private Shared ProcessTskPrinting As System.Diagnostics.Process
    ''' <summary>
    ''' SignalStart creates TSKSTART and SignalStatus writes TSKSTATUS; StartTskPrinting waits for
    ''' them in that order.
    ''' </summary>
    Private Const FILE_STATUS As String = "PRINT\TSKSTATUS"
    Private Const FILE_START As String = "PRINT\TSKSTART"
    ''' <summary>
    ''' These are the argument values StartTskPrinting passes to the executable, and SetStartMode
    ''' maps them back to a StartModeEnum.
    ''' </summary>
    Public Const ARG_BATCH As String = "-batch"
    Public Const ARG_NEWCASHDESK As String = "-newcashdesk"

    Public Enum StartModeEnum
        Normal
        Batch
        NewCashDesk
    End Enum

#Region "private enums"
    ''' <summary>
    ''' Each value is used as the message number within the GTSKPRINTING category, so it must match
    ''' the message table.
    ''' </summary>
    Private Enum ELabel
        EStartTskFailed = 0
    End Enum
#End Region

#Region "private methods"
    Private Shared Function FindMsg(ByVal label As ELabel) As String
        Return GGlobal.MMessage.FindMessage(CInt(EMsgCategory.GTSKPRINTING), CInt(label))
    End Function
#End Region

#Region "functions"
    Public Shared Function StartTskPrinting() As Boolean
        Return StartTskPrinting(StartModeEnum.Normal)
    End Function

    ''' <summary>
    ''' Shared across the whole process; it stays Normal until SetStartMode is called.
    ''' </summary>
    Private Shared _currentStartMode As StartModeEnum
    ''' <summary>
    ''' Matches the whole argument: -batch gives Batch, -newcashdesk gives NewCashDesk, and anything
    ''' else, including an empty string, gives Normal.
    ''' </summary>
    Public Shared Sub SetStartMode(ByVal commandLine As String)
        Select Case commandLine
            Case ARG_BATCH
                _currentStartMode = StartModeEnum.Batch
            Case ARG_NEWCASHDESK
                _currentStartMode = StartModeEnum.NewCashDesk
            Case Else
                _currentStartMode = StartModeEnum.Normal
        End Select
    End Sub

    Public Shared Function GetStartMode() As StartModeEnum
        Return _currentStartMode
    End Function

    Public Shared Function StartTskPrinting(ByVal startMode As StartModeEnum) As Boolean
        ' Removes PRINT\Pause before anything else, even when the process turns out to be running
        ' already.
        KillPause()
        ' A window named GTskPrinting counts as running. In that case the method succeeds without
        ' relaunching and leaves ProcessTskPrinting unchanged.
        If IsRunningTskPrinting() Then Return True

        Dim statusFilePath As String = GBasicGBGlobal_definst.GB.GLocalPath & "\" & FILE_STATUS
        Dim startFilePath As String = GBasicGBGlobal_definst.GB.GLocalPath & "\" & FILE_START

        Dim arguments As String
        If startMode = StartModeEnum.Batch Then
            arguments = GTskPrinting.ARG_BATCH
        ElseIf startMode = StartModeEnum.NewCashDesk Then
            arguments = GTskPrinting.ARG_NEWCASHDESK
        Else
            arguments = ""
        End If
        ' File.Delete does not fail on a missing file, so these blocks abort only on errors such
        ' as a locked file or a missing folder. Clearing both files first means the waits below
        ' see only what the new run writes.
        Try
            System.IO.File.Delete(statusFilePath)
        Catch ex As Exception
            GGlobal.GDevI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ENone, "GGDevice", "StartTskPrinting", statusFilePath)
            Return False
        End Try
        Try
            System.IO.File.Delete(startFilePath)
        Catch ex As Exception
            GGlobal.GDevI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ENone, "GGDevice", "StartTskPrinting", startFilePath)
            Return False
        End Try
        Dim exeFilePath As String = System.IO.Path.Combine(GBasic.GGBasic.GetExePath(), "GTSKPrinting.exe")
        Try
            ProcessTskPrinting = System.Diagnostics.Process.Start(exeFilePath, arguments)
        Catch ex As Exception
            GGlobal.GDevI.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel.ENone, "GTskPrinting", "StartTskPrinting", exeFilePath)
            Return False
        End Try
        ' The launch is only half the handshake: TSKSTART must appear within 30 s, and then
        ' TSKSTATUS must report OK. error1 carries the text after the status prefix into the
        ' error.
        If Not WaitStart(30000) Then
            'Erreur: Le service GTskPrinting n'a pas démarré sous 30s
            GGlobal.GDevI.Error.Init(GGlobal.MMessage, CInt(EMsgCategory.GTSKPRINTING), CInt(ELabel.EStartTskFailed), GBasic.GDeclaration.EErrorLevel.ENone, "GTskPrinting", "StartTskPrinting", "WaitStart")
            Return False
        Else
            Dim error1 As String = Nothing
            If Not WaitStatus(error1) Then
                GGlobal.GDevI.Error.Init(GGlobal.MMessage, CInt(EMsgCategory.GTSKPRINTING), CInt(ELabel.EStartTskFailed), GBasic.GDeclaration.EErrorLevel.ENone, "GTskPrinting", "StartTskPrinting", error1)
                Return False
            Else
                Return True
            End If
        End If
    End Function

    Private Shared Sub KillPause()
        Try
            System.IO.File.Delete(GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\Pause")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks for the file before each 250 ms sleep and tests the elapsed time after the sleep. A
    ''' timeout of 30000 therefore gives about 120 checks, and a file present at the first check
    ''' returns True without sleeping.
    ''' </summary>
    Private Shared Function WaitStart(ByVal timeout As Integer) As Boolean
        Dim startFilePath As String = GBasicGBGlobal_definst.GB.GLocalPath & "\" & FILE_START
        Dim start As DateTime = Now
        Do
            If System.IO.File.Exists(startFilePath) Then
                Return True
            End If
            System.Threading.Thread.Sleep(250)
            Dim timeElapsed As TimeSpan = Now.Subtract(start)
            If timeElapsed.TotalMilliseconds > timeout Then
                Return False
            End If
        Loop
    End Function

    ''' <summary>
    ''' Polls every 250 ms, with no time limit, until the status file holds at least three
    ''' characters or the started process has exited. A read that throws leaves str empty, and the loop retries.
    ''' </summary>
    Private Shared Function WaitStatus(ByRef strError As String) As Boolean
        Dim statusFilePath As String = GBasicGBGlobal_definst.GB.GLocalPath & "\" & FILE_STATUS
        While True
            ' Sampled before the file check, so a process that writes its status and then exits is
            ' still read as that status rather than as an exit. When ProcessTskPrinting is
            ' Nothing, this stays False.
            Dim exited As Boolean = ProcessTskPrinting IsNot Nothing AndAlso ProcessTskPrinting.HasExited
            If System.IO.File.Exists(statusFilePath) Then
                Dim str As String = ""
                Dim fi As New System.IO.FileInfo(statusFilePath)
                Try
                    If fi.Length >= 3 Then
                        Dim sr As New System.IO.StreamReader(statusFilePath)
                        str = sr.ReadToEnd()
                        sr.Close()
                    End If
                Catch ex As Exception
                End Try

                If Len(str) >= 3 Then
                    ' Drops the three-character prefix: "KO:no paper" plus a newline sets strError
                    ' to "no paper" plus the newline and returns False.
                    strError = str.Substring(3)
                    Return str.StartsWith("OK")
                End If
            End If
            If exited Then
                strError = "GTskPrinting exited without status"
                Return False
            End If
            System.Threading.Thread.Sleep(250)
        End While
    End Function

    ''' <summary>
    ''' With the default False, this does nothing unless this process started GTskPrinting. Passing
    ''' True closes any window named GTskPrinting, including one started elsewhere. The reference is
    ''' cleared whether or not a window was found.
    ''' </summary>
    Public Shared Sub StopTskPrinting(Optional ByVal bStopStandAlone As Boolean = False)
        If Not bStopStandAlone And ProcessTskPrinting Is Nothing Then Exit Sub
        Dim hWndProcGTskPrinting As Integer = FindWindowTskPrinting()
        If hWndProcGTskPrinting <> 0 Then
            GBasicGBGlobal_definst.GB.FSystem.CloseWindow(hWndProcGTskPrinting)
        End If
        ProcessTskPrinting = Nothing
    End Sub

    Public Shared Function IsRunningTskPrinting() As Boolean
        Return (FindWindowTskPrinting() <> 0)
    End Function

    Private Shared Function FindWindowTskPrinting() As Integer
        Return GBasicGBGlobal_definst.GB.FSystem.FindWindowByName("GTskPrinting", Nothing)
    End Function

    ''' <summary>
    ''' Creates or truncates TSKSTART, then closes the handle at once so the file is not held open
    ''' when it is deleted before the next launch.
    ''' </summary>
    Public Shared Function SignalStart() As Boolean
        Dim startFilePath As String = GBasicGBGlobal_definst.GB.GLocalPath & "\" & FILE_START
        Try
            System.IO.File.Create(startFilePath).Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Overwrites TSKSTATUS with one line, "OK:" or "KO:" followed by strError. That
    ''' three-character prefix is what WaitStatus checks and strips. Even an empty strError gives
    ''' five characters once the newline is counted, above WaitStatus's three-character minimum.
    ''' </summary>
    Public Shared Function SignalStatus(ByVal bStatus As Boolean, ByVal strError As String) As Boolean
        Dim statusFilePath As String = GBasicGBGlobal_definst.GB.GLocalPath & "\" & FILE_STATUS
        Dim strStatus As String
        If bStatus Then
            strStatus = "OK"
        Else
            strStatus = "KO"
        End If
        Try
            Dim sw As New System.IO.StreamWriter(statusFilePath)
            sw.WriteLine(strStatus & ":" & strError)
            sw.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#End Region
End Class
