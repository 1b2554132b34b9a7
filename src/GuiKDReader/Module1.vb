' Scans for incoming data and triggers a receive. The first part creates a global holder object
' from each referenced library and exposes one or more of its members through Friend fields. The
' Trans class checks whether data is waiting, either in the WorkTrans folder or at the root of a
' removable drive. A file found on a drive is copied into the work folder, and that drive's root
' is kept in _lastDrive so WaitDriveIsRemoved can later poll until it disappears. ReceiveData
' disconnects the databases, runs the external GuiTransmission program and reconnects afterwards
' whatever the outcome.
Imports GSDControl
Imports System.IO

''' <summary>
''' Module field initializers run in declaration order, so each Private holder is created before the
''' Friend field on the next line reads from it; moving a Friend line above its holder would make it
''' read from Nothing.
''' </summary>
Module UpgradeSupport
    Private GBasicGBGlobal_definst As New GBasic.GBGlobal
    Friend GB As GBasic.GGBasic = GBasicGBGlobal_definst.GB
    Private GDataGDGlobal_definst As New GData.GDGlobal
    Friend GD As GData.GGData = GDataGDGlobal_definst.GD
    Private GSDControlGSDGlobal_definst As New GSDControl.GSDGlobal
    Friend GGSDC As GSDControl.GGSDControl = GSDControlGSDGlobal_definst.GGSDC
    ''' <summary>
    ''' Both GGSDC and GGSD370 are read from the same GSDControl holder instance.
    ''' </summary>
    Friend GGSD370 As GSDControl.GGSD370 = GSDControlGSDGlobal_definst.GGSD370
    Private GDeviceGDevGlobal_definst As New GDevice.GDevGlobal
    Friend GDev As GDevice.GGDevice = GDeviceGDevGlobal_definst.GDev
    Private DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal
    Friend GGC As DallaBex.GDallaBex = DallaBexGGCGlobal_definst.GGC
    Private GSaleGSLGlobal_definst As New GSale.GSLGlobal
    Friend GSL As GSale.GGSale = GSaleGSLGlobal_definst.GSL
    Friend GGPLApplication_definst As New GPLApplication.GGPLApplication

End Module


Public Class Trans

    ''' <summary>
    ''' Check if WorkTrans contains data to receive
    ''' </summary>
    Public Shared Function IsDataToReceiveWorktrans() As Boolean
        ' Returns True only when the work file exists and has at least one byte; a zero-length
        ' file gives False, and any exception is traced and also gives False.
        Try
            Dim filepath As String = Path.Combine(GB.GPath, "WorkTrans\#GD.g7data")
            If System.IO.File.Exists(filepath) Then
                Dim file As New IO.FileInfo(filepath)
                Return file.Length > 0
            End If
        Catch ex As Exception
            WriteTrace(SelraLia.TraceLevel.Error, "Error Checking Data To Receive: " & ex.ToString())
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Check if Removable media contains data to receive
    ''' </summary>
    Public Shared Function IsDataToReceiveRemovable() As Boolean
        Try
            ' File.Copy overwrites any work-folder file left by an earlier receive. Other
            ' exceptions go to the Catch, which returns False.
            Dim filepath As String = Path.Combine(GB.GPath, "WorkTrans\#GD.g7data")
            ' The first drive that is removable, ready and holds a non-empty data file at its root
            ' wins; drives after it are not examined.
            Dim drives As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()
            ' look for removable drive containing data to receive
            For Each drive In drives
                If drive.DriveType = System.IO.DriveType.Removable Then
                    ' Drives that are not ready, such as an empty card reader, are skipped before
                    ' their root directory is probed.
                    If drive.IsReady Then
                        Dim filepathMedia As String = Path.Combine(drive.RootDirectory.FullName, "#GD.g7data")
                        If System.IO.File.Exists(filepathMedia) Then
                            Dim file As New IO.FileInfo(filepathMedia)
                            If file.Length > 0 Then
                                System.IO.File.Copy(filepathMedia, filepath, True)
                                ' _lastDrive is set only on a successful copy, so it still holds
                                ' the previous drive, or Nothing, when this call returns False.
                                _lastDrive = drive.RootDirectory.FullName
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            WriteTrace(SelraLia.TraceLevel.Error, "Error Checking Data To Receive (Removable): " & ex.ToString())
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Shared between IsDataToReceiveRemovable and WaitDriveIsRemoved; while it is Nothing, no
    ''' drive root matches it and the wait returns at once.
    ''' </summary>
    Private Shared _lastDrive As String

    ''' <summary>
    ''' Wait that previously checked removable media is removed
    ''' </summary>
    Public Shared Sub WaitDriveIsRemoved(ByVal timeout As Integer)
        ' Polls every 500 ms until the drive root in _lastDrive is gone, an exception occurs or
        ' timeout seconds have passed; with timeout 10 a drive left in place is checked about 20
        ' times.
        Dim T0 As DateTime = DateTime.Now
        Dim removed As Boolean

        While True
            Try
                Dim drives As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()
                removed = True
                For Each drive In drives
                    ' String.Equals here is an ordinal, case-sensitive comparison against the
                    ' stored root path.
                    If (drive.RootDirectory.FullName.Equals(_lastDrive)) Then
                        removed = False
                        Exit For
                    End If
                Next
                If removed Then
                    Exit While
                End If
                System.Threading.Thread.Sleep(500)
            Catch
                Exit While
            End Try
            ' Elapsed time is measured from entry and includes the sleeps, so timeout 0 still
            ' allows one poll and one 500 ms sleep.
            Dim DT As TimeSpan = DateTime.Now.Subtract(T0)
            If DT.TotalSeconds >= timeout Then
                Exit While
            End If
        End While

    End Sub

    ''' <summary>
    ''' Launch the simple transmission to receive the data
    ''' </summary>
    Public Shared Sub ReceiveData()
        DisconnectDatabases()
        WriteTrace(SelraLia.TraceLevel.Info, "ReceiveData: Start")
        Try
            ' WaitForExit(30000) returns after 30 seconds even if the program is still running,
            ' and execution then continues to the reconnect.
            Using processTrans As Process = System.Diagnostics.Process.Start(IO.Path.Combine(GBasic.GGBasic.GetExePath(), "GuiTransmission.exe"), "Auto:#GD,Recv,Local")
                processTrans.WaitForExit(30000)
            End Using
            WriteTrace(SelraLia.TraceLevel.Info, "ReceiveData: Done")
        Catch ex As Exception
            WriteTrace(SelraLia.TraceLevel.Error, "Error ReceiveData: " & ex.ToString())
        End Try
        ' Reconnection runs whether the launch succeeded or threw; a failure is only traced, not
        ' reported to the caller.
        If Not ReconnectDatabases() Then
            WriteTrace(SelraLia.TraceLevel.Error, "ReceiveData: Reconnect databases failed")
        End If
    End Sub

    Private Shared Sub DisconnectDatabases()
        GD.DisconnectDB()
        GGSDC.DisconnectDB()
        ' Access control is disconnected only when one is currently set.
        If GAccessControl.CurrentAccessControl IsNot Nothing Then GAccessControl.CurrentAccessControl.DisconnectDB()
    End Sub

    Private Shared Function ReconnectDatabases() As Boolean
        ' Connections are made in the order GD, GGSDC, then access control; the first failure
        ' returns False and the remaining ones are not attempted.
        If Not GD.ConnectDB() Then Return False
        If Not GGSDC.ConnectDB() Then Return False
        If GAccessControl.CurrentAccessControl IsNot Nothing Then
            If Not GAccessControl.CurrentAccessControl.ConnectDB() Then
                Return False
            End If
        End If
        Return True
    End Function

 
End Class
