' Writes timestamped lines to a log file that rolls over daily, to optional per-service flow
' files, and as audit rows in the database. A single instance, built from the settings on the
' first GetInstance call, holds the log root, the archive count and the flow switch. Every log
' line passes through the private Trace(filePath, msg), which holds a lock while MakeArchi
' archives an older file and the line is appended. CleanFlowDirectories prunes flow subfolders by
' age using the same archive count, and the shared GetState helpers only format message text.
Imports System.IO
Imports System.Threading
Imports GBasic
Imports GDta

Public Class GLogMaker
    Private Shared _logMaker As GLogMaker
    Private __path As String
    Private __archives As Integer
    Private __logFlow As Boolean
    ''' <summary>
    ''' Monitor lock used in Trace, so concurrent callers roll over and append to the log one at a
    ''' time.
    ''' </summary>
    Private __lockObj As New GBString("")

    ''' <summary>
    ''' Settings are read only on the first call; later calls return the existing instance
    ''' unchanged.
    ''' </summary>
    Friend Shared Function GetInstance(settings As GSettings) As GLogMaker
        If _logMaker Is Nothing Then
            _logMaker = new GLogMaker(settings)
        End If

        Return _logMaker
    End Function

    Private Sub New(settings As GSettings)
        __path = settings.logPath

        If String.IsNullOrEmpty(__path) Then
            __path = "C:\Ixnorel7\Log\DTA"
        End If

        ' Archive count: -1 keeps every archived log, 0 disables rollover and deletes existing
        ' archives, N keeps the N newest; unparsable values or values below -1 become 0.
        If Not Integer.TryParse(settings.logArchives, __archives) OrElse __archives < -1 Then
            __archives = 0
        End If

        If Not Boolean.TryParse(settings.logFlow, __logFlow) Then
            __logFlow = False
        End If
    End Sub

    Public ReadOnly Property IsFlowLog As Boolean
        Get
            Return __logFlow
        End Get
    End Property

    Public Sub Trace(level As GDeclaration.ELogType, msg As String)
        Trace(level, "", "", msg)
    End Sub

    Public Sub Trace(level As GDeclaration.ELogType, contract As String, partner As String, msg As String)
        Trace(LevelToString(level), contract, partner, msg)
    End Sub

    ''' <summary>
    ''' The message goes both to the log file and into a GAuditLog row with placeholder partner and
    ''' contract fields and service -1.
    ''' </summary>
    Public Sub AddNewSystemAuditLog(severity As GDeclaration.ELogType, state As String, mdb As GMDB)
        Trace(severity, state)

        ' Trace is not enough to see it in SM as overview
        With New GAuditLog
            .Partner_CompanyCode.Value = "?"
            .Partner_Code.Value = "?"
            .Contract_CompanyCode.Value = "?"
            .Contract_Code.Value = "?"
            .Service = CType(-1, GDeclaration.EContractorService)
            .LogType = severity
            .State.Value = state
            .AddNew(mdb, True)
        End With

        ' granularity of timestamp is 16ms (microsoft)
        Thread.Sleep(20)
    End Sub

    ''' <summary>
    ''' Appends msg as one line to flow\service\directoryName\fileName under the log root, creating
    ''' folders as needed; does nothing when flow logging is off and ignores any I/O error.
    ''' </summary>
    Public Sub WriteFlow(service As String, directoryName As String, fileName As String, msg As String)
        Try
            If __logFlow Then
                Dim path As String = GetFlowPath() & "\" & service & "\" & directoryName

                If Not IO.Directory.Exists(path) Then
                    IO.Directory.CreateDirectory(path)
                End If

                Using writer As StreamWriter = IO.File.AppendText(path & "\" & fileName)
                    writer.WriteLine(msg)
                    writer.Flush()
                    writer.Close()
                    writer.Dispose()
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function CleanFlowDirectories() As Integer
        Dim deleteCount As Integer = 0

        If __logFlow AndAlso __archives > 0 AndAlso IO.Directory.Exists(GetFlowPath()) Then
            Dim dic As New Dictionary(Of String, String)

            ' Map service name with name as directory (without prefix "_")
            For Each name As String In System.Enum.GetNames(GetType(GDeclaration.EContractorService))
                ' Only service folders whose name equals an enum name without its first character
                ' are scanned for cleaning.
                dic.Add(name.Substring(1), name)
            Next

            For Each directory As String In IO.Directory.GetDirectories(GetFlowPath())
                If dic.ContainsKey(New DirectoryInfo(directory).Name) Then
                    For Each subdirectory As String In IO.Directory.GetDirectories(directory)
                        Dim d As Date = New IO.DirectoryInfo(subdirectory).CreationTime
                        ' Age counts in whole days from the creation date, so with archives=3 a
                        ' folder created on day 10 is deleted from day 13 on.
                        Dim dOld As New Date(d.Year, d.Month, d.Day)
                        Dim dToDelete As Date = dOld.AddDays(__archives)

                        If DateTime.Compare(dToDelete, Today) <= 0 Then

                            Try
                                IO.Directory.Delete(subdirectory, True)
                                deleteCount = deleteCount + 1
                            Catch ex As Exception
                                ' do not break the cleaning task
                            End Try

                        End If
                    Next
                End If
            Next
        End If

        Return deleteCount
    End Function

    Public Shared Function GetStateWithExpected(message As String, value As String, expected As String) As String
        Return String.Format("{0} (value={1}), expected={2})", message, value, expected)
    End Function

    Public Shared Function GetStateWithId(message As String, id As String, errorMessage As String) As String
        Return String.Format("{0} (id={1}) : {2}", message, id, errorMessage)
    End Function

    Public Shared Function GetStateWithId(message As String, id As String) As String
        Return String.Format("{0} (id={1})", message, id)
    End Function

    Public Shared Function GetStateWithCount(message As String, itemCount As Integer) As String
        ' Adds the plural s only above one: "(2 items)" but "(1 item)" and "(0 item)".
        Return String.Format("{0} ({1} item{2})", message, itemCount, IIf(itemCount > 1, "s", ""))
    End Function

    Private Function GetFlowPath() As String
        Return __path & "\flow"
    End Function

    Private Function GetLogFilePath() As String
        Return __path & "\dta.log"
    End Function

    Private Function GetLogFilePath(d As Date) As String
        ' The zero-padded year-month-day suffix makes a plain string sort of archive names
        ' chronological, which MakeArchi relies on.
        Return GetLogFilePath() & "." & d.Year.ToString() & "-" & d.Month.ToString("00") & "-" & d.Day.ToString("00")
    End Function

    Private Sub Trace(level As String, contract As String, partner As String, msg As String)
        ' Layout is a 9-character level field, a 10-character partner field, a 7-character
        ' contract field, a space and the message; the timestamp is put in front when the line is
        ' written.
        Trace(GetLogFilePath(), (level & HeadToString(partner, 9) & HeadToString(contract, 6) & " " & msg))
    End Sub

    Private Sub Trace(filePath As String, msg As String)
        Monitor.Enter(__lockObj)
        Try
            Dim timestamp As Date = Now
            Dim writer As StreamWriter

            IO.Directory.CreateDirectory(__path)

            ' Rollover is checked before every write, so the first line of a new day moves the
            ' previous file aside first.
            MakeArchi(timestamp.Date)

            Dim fileExists As Boolean = IO.File.Exists(filePath)

            writer = IO.File.AppendText(filePath)
            Try
                writer.WriteLine(timestamp & msg)
                writer.Flush()
            Finally
                writer.Close()
            End Try

            ' A new file gets the write time as its creation time, which MakeArchi later reads to
            ' decide when to roll it over.
            If Not fileExists Then
                IO.File.SetCreationTime(filePath, timestamp)
            End If
        Catch ex As Exception

        Finally
            Monitor.Exit(__lockObj)
        End Try

    End Sub

    Private Sub MakeArchi(today As Date)
        ' The current log is renamed with its creation date once that date is before today; with
        ' archives=0 this rename is skipped.
        If __archives <> 0 AndAlso IO.File.Exists(GetLogFilePath()) Then
            Dim day As Date = System.IO.File.GetCreationTime(GetLogFilePath()).Date

            If DateTime.Compare(day, today) < 0 Then
                Try
                    IO.File.Move(GetLogFilePath(), GetLogFilePath(day))
                Catch ex As Exception

                End Try
            End If
        End If

        ' Archive names are sorted oldest first and the leading entries beyond the kept count are
        ' deleted, e.g. archives=3 with 5 files deletes indexes 0 and 1, while archives=0 deletes
        ' all of them.
        If __archives > -1 Then
            Dim arr As String() = Directory.GetFiles(__path, "dta.log.2*", SearchOption.TopDirectoryOnly)

            If arr.Length > __archives Then
                System.Array.Sort(arr)

                For i As Integer = 0 to arr.Length - __archives - 1
                    Try
                        IO.File.Delete(arr(i))
                    Catch ex As Exception

                    End Try
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Pads or truncates head to size characters after a leading space, so the result is always
    ''' size+1 wide; an empty head gives size+1 spaces, e.g. HeadToString("AB", 4) returns " AB  ".
    ''' </summary>
    Private Function HeadToString(head As String, size As Integer) As String
        If head = "" Then
            Return New String(" "c, size + 1)
        Else
            Return " " & Left(head & New String(" "c, size), size)
        End If
    End Function

    ''' <summary>
    ''' Log types not listed here give a blank 9-character field.
    ''' </summary>
    Private Function LevelToString(level As GDeclaration.ELogType) As String
        Dim s As String = ""

        Select Case level
            Case GDeclaration.ELogType.info
                s = "INFO"
            Case GDeclaration.ELogType.failure
                s = "FAILURE"
            Case GDeclaration.ELogType.warning
                s = "WARNING"
        End Select

        Return HeadToString(s, 8)
    End Function

End Class
