' Writes the text log, the flow files and the database audit entries through one shared instance,
' built from the first GSettings it receives. Every public log call first filters on the minimum
' level. It then formats a fixed-width line, which the private Trace appends to dta.log under a
' lock, rotating the file by day and pruning old copies along the way. Flow files go under a flow
' folder, one subfolder per service and request, and CleanFlowDirectories removes request folders
' older than the archive count in days. The shared GetState helpers build the message texts used
' by audit entries.
Imports GBasic, GDta, GDta.GDeclaration
Imports System, System.IO, System.Text

Public Class GLogMaker
    Private Const DefaultLogLevel As LogLevel = LogLevel.Info
    Private Shared _logMaker As GLogMaker

    Friend Shared Function GetInstance(settings As GSettings) As GLogMaker
        If _logMaker Is Nothing Then
            _logMaker = New GLogMaker(settings)
        End If

        Return _logMaker
    End Function

    Private __MinLevel As Int32
    Private __path As String
    ''' <summary>
    ''' Archive count. With -1 the log rotates and every daily copy is kept; with 0 rotation is off
    ''' and existing copies are removed. A positive N keeps the N newest copies and also serves as
    ''' the age limit in days for flow folders.
    ''' </summary>
    Private __archives As Int32
    Private __logFlow As Boolean
    ''' <summary>
    ''' Guards log file writes; one lock serves every caller because the writer is a single shared
    ''' instance.
    ''' </summary>
    Private __lockObj As New GBasic.GBString("")

    Private Sub New(settings As GSettings)
        Me.__MinLevel = CInt(settings.logLevel)
        Me.__path = settings.logPath

        If String.IsNullOrEmpty(Me.__path) Then
            Me.__path = "C:\Ixnorel7\Log\DTA"
        End If
        ' A relative folder is taken from the working directory once, so the flow checks below compare
        ' full paths.
        Me.__path = Path.GetFullPath(Me.__path)

        ' A non-numeric value or one below -1 becomes 0, which turns rotation off.
        If Not Int32.TryParse(settings.logArchives, Me.__archives) OrElse Me.__archives < -1 Then
            Me.__archives = 0
        End If

        If Not Boolean.TryParse(settings.logFlow, Me.__logFlow) Then
            Me.__logFlow = False
        End If
    End Sub

    Public ReadOnly Property IsFlowLog As Boolean
        Get
            Return Me.__logFlow
        End Get
    End Property

    Public Sub Trace(level As LogLevel, correlationId As String, msg As String)
        If Not IsValidLevel(level) Then
            Exit Sub
        End If

        Trace(LevelToString(level), String.Empty, String.Empty, correlationId, msg)
    End Sub

    Public Sub Trace(level As LogLevel, msg As String)
        If Not IsValidLevel(level) Then
            Exit Sub
        End If

        Trace(LevelToString(level), String.Empty, String.Empty, String.Empty, msg)
    End Sub

    ''' <summary>
    ''' An empty or missing partner or contract prints as '?', so the columns stay filled when no
    ''' contract is bound; partner '01' with code 'ABC' prints as '01-ABC'.
    ''' </summary>
    Public Sub Trace(level As LogLevel, pc As GPartnerContract, correlationId As String, msg As String)
        If Not IsValidLevel(level) Then
            Exit Sub
        End If

        Dim partner As String = "?"

        If pc IsNot Nothing AndAlso (pc.Partner_CompanyCode.Value <> String.Empty) Then
            partner = pc.Partner_CompanyCode.Value & "-" & pc.Partner_Code.Value
        End If

        Dim contract As String = "?"

        If pc IsNot Nothing AndAlso (pc.Contract_Code.Value <> String.Empty) Then
            contract = pc.Contract_Code.Value
        End If

        Trace(LevelToString(level), contract, partner, correlationId, msg)
    End Sub

    ''' <summary>
    ''' System entries carry no service or contract: the service is cast from -1, and every partner
    ''' and contract column of the audit row is '?'.
    ''' </summary>
    Public Sub AddNewSystemAuditLog(level As LogLevel, state As String, mdb As GMDB)
        If Not IsValidLevel(level) Then
            Exit Sub
        End If

        Trace(level, "", state)
        AddNewAuditLog(level, state, CType(-1, EContractorService), Nothing, mdb)
    End Sub

    ''' <summary>
    ''' Writes one GAuditLog row through mdb. With pc Nothing each code column is '?', and the level
    ''' is mapped to a log type by ToLogType.
    ''' </summary>
    Public Sub AddNewAuditLog(level As LogLevel, state As String, service As EContractorService, pc As GPartnerContract, mdb As GMDB)
        If Not IsValidLevel(level) Then
            Exit Sub
        End If

        Dim newLog As New GAuditLog

        newLog.Partner_CompanyCode.Value = If(pc?.Partner_CompanyCode?.Value, "?")
        newLog.Partner_Code.Value = If(pc?.Partner_Code?.Value, "?")
        newLog.Contract_CompanyCode.Value = If(pc?.Contract_CompanyCode?.Value, "?")
        newLog.Contract_Code.Value = If(pc?.Contract_Code?.Value, "?")
        newLog.Service = service
        newLog.LogType = ToLogType(level)
        newLog.State.Value = state
        newLog.AddNew(mdb, True)

        newLog = Nothing
    End Sub

    ''' <summary>
    ''' Appends msg to flow/service/directoryName/fileName under the log folder, and only when flow
    ''' logging is on; every failure is swallowed so that tracing never breaks the caller.
    ''' </summary>
    Public Sub WriteFlow(service As String, directoryName As String, fileName As String, msg As String)
        Try
            If Not Me.__logFlow Then
                Exit Sub
            End If

            ' Paths are resolved to full form first, so the checks below compare normalized names.
            Dim serviceRoot As String = Path.GetFullPath(GetFlowPath() & "\" & service).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim dirPath As String = Path.GetFullPath(serviceRoot & directoryName)
            Dim filePath As String = Path.GetFullPath(dirPath & "\" & fileName)

            ' The write is skipped when directoryName resolves outside the service folder or
            ' fileName resolves into another folder, for instance through '..' or a separator.
            If Not dirPath.StartsWith(serviceRoot, StringComparison.OrdinalIgnoreCase) OrElse
               Not String.Equals(Path.GetDirectoryName(filePath), dirPath, StringComparison.OrdinalIgnoreCase) Then
                Exit Sub
            End If

            If Not Directory.Exists(dirPath) Then
                Directory.CreateDirectory(dirPath)
            End If

            ' File.AppendText creates the file when it is absent, so repeated flows with the same
            ' name add to one file.
            Using sw As StreamWriter = File.AppendText(filePath)
                sw.WriteLine(msg)
                sw.Flush()
            End Using
        Catch ex As Exception
            ' Silence
        End Try
    End Sub

    ''' <summary>
    ''' Returns the number of deleted request folders. It returns 0 when flow logging is off, the
    ''' archive count is not positive or the flow folder does not exist.
    ''' </summary>
    Public Function CleanFlowDirectories() As Integer
        Dim deletedCount As Integer = 0

        If Not Me.__logFlow OrElse Me.__archives <= 0 OrElse Not Directory.Exists(GetFlowPath()) Then
            Return deletedCount
        End If

        Dim serviceDirNames As New Dictionary(Of String, String)

        For Each s As String In [Enum].GetNames(GetType(EContractorService))
            ' Service folders are named after the enum names minus their first character, as
            ' GSession.GetServiceName builds them; any other folder is left alone.
            serviceDirNames.Add(s.Substring(1), s)
        Next

        For Each serviceDirPath As String In Directory.GetDirectories(GetFlowPath())
            If Not serviceDirNames.ContainsKey(New DirectoryInfo(serviceDirPath).Name) Then
                Continue For
            End If

            For Each subDirPath As String In Directory.GetDirectories(serviceDirPath)
                Dim d As DateTime = New DirectoryInfo(subDirPath).CreationTime
                Dim creationDateTime As New DateTime(d.Year, d.Month, d.Day) ' Remove hours, minutes and seconds.

                ' A folder is deleted once its creation day plus the archive count is reached;
                ' with 3 archives, a folder created on the 10th is removed from the 13th on.
                If creationDateTime.AddDays(__archives) <= Today Then
                    Try
                        Directory.Delete(subDirPath, True)
                        deletedCount += 1
                    Catch ex As Exception
                        ' Silence
                    End Try
                End If
            Next
        Next

        Return deletedCount
    End Function

    ''' <summary>
    ''' Text that does not name a level yields Info.
    ''' </summary>
    Public Shared Function ParseLogLevel(level As String) As LogLevel
        Dim result As LogLevel
        Return If(
          [Enum].TryParse(Of LogLevel)(level, result),
          result,
          DefaultLogLevel
        )
    End Function

    Public Shared Function GetStateWithExpected(message As String, value As String, expected As String) As String
        Return String.Format("{0} (value={1}, expected={2})", message, value, expected)
    End Function

    Public Shared Function GetStateWithId(message As String, id As String, errorMessage As String) As String
        Return String.Format("{0} (id={1}) : {2}", message, id, errorMessage)
    End Function

    Public Shared Function GetStateWithId(message As String, id As String) As String
        Return String.Format("{0} (id={1})", message, id)
    End Function

    ''' <summary>
    ''' Pluralizes above 1: a count of 2 gives 'Clean flow directories (2 items)', 1 gives '(1
    ''' item)' and 0 gives '(0 item)'.
    ''' </summary>
    Public Shared Function GetStateWithCount(message As String, itemCount As Integer) As String
        Return String.Format("{0} ({1} item{2})", message, itemCount, IIf(itemCount > 1, "s", ""))
    End Function

    Private Function GetFlowPath() As String
        Return Me.__path & "\flow"
    End Function

    Private Function GetLogFilePath() As String
        Return Me.__path & "\dta.log"
    End Function

    Private Function GetLogFilePath(d As DateTime) As String
        ' Builds the archive name dta.log.yyyy-MM-dd; month and day are zero-padded so that the
        ' names sort in date order, which MakeArchi relies on.
        Return GetLogFilePath() & "." & d.Year.ToString & "-" & d.Month.ToString("00") & "-" & d.Day.ToString("00")
    End Function

    ''' <summary>
    ''' Line layout: the timestamp, the level in 9 characters, the partner in 10, the contract in 7,
    ''' a space, the correlation id in 14, a space and then the message. HeadToString pads or cuts
    ''' each field.
    ''' </summary>
    Private Sub Trace(level As String, contract As String, partner As String, correlationId As String, msg As String)
        Dim s As New StringBuilder

        s.Append(Date.Now)
        s.Append(level)
        s.Append(HeadToString(partner, 9))
        s.Append(HeadToString(contract, 6))
        s.Append(" ")
        s.Append(HeadToString(correlationId, 13))
        s.Append(" ")
        s.Append(msg)

        Trace(GetLogFilePath(), s.ToString())
    End Sub

    ''' <summary>
    ''' Serializes writers across threads on __lockObj; any I/O error is swallowed and the line is
    ''' lost.
    ''' </summary>
    Private Sub Trace(filePath As String, msg As String)
        SyncLock __lockObj
            Try
                Dim today As Date = Now

                Directory.CreateDirectory(Me.__path)

                ' Rotation runs before each write, so the first line of a new day goes into a
                ' fresh file.
                MakeArchi(today.Date)

                Dim isNew As Boolean = Not File.Exists(filePath)

                Using sw As StreamWriter = File.AppendText(filePath)
                    sw.WriteLine(msg)
                    sw.Flush()
                End Using

                ' The creation time is set explicitly because MakeArchi compares it with today to
                ' decide on rotation.
                If isNew Then
                    File.SetCreationTime(filePath, today)
                End If
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Moves dta.log to its dated name when it was created before today. Then, unless archives is
    ''' -1, it deletes the oldest dated copies beyond the count; with 5 copies and a count of 3,
    ''' sorted indexes 0 and 1 are deleted.
    ''' </summary>
    Private Sub MakeArchi(today As Date)
        If Me.__archives <> 0 AndAlso File.Exists(GetLogFilePath()) Then
            Dim d As Date = File.GetCreationTime(GetLogFilePath()).Date

            If d < today Then
                Try
                    File.Move(GetLogFilePath(), GetLogFilePath(d))
                Catch ex As Exception
                End Try
            End If
        End If

        If Me.__archives <= -1 Then
            Exit Sub
        End If

        ' The pattern matches the dated copies only, not dta.log itself.
        Dim archiveFiles As String() = Directory.GetFiles(Me.__path, "dta.log.2*", SearchOption.TopDirectoryOnly)

        If archiveFiles.Length <= Me.__archives Then
            Exit Sub
        End If

        Array.Sort(archiveFiles)

        For i As Int32 = 0 To archiveFiles.Length - Me.__archives - 1
            Try
                File.Delete(archiveFiles(i))
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns size+1 characters: a leading space plus head cut or right-padded to size, or all
    ''' spaces when head is empty. For example, 'INFO' at size 8 gives ' INFO    '.
    ''' </summary>
    Private Function HeadToString(head As String, size As Int32) As String
        If head = "" Then
            Return New String(" "c, size + 1)
        Else
            Return " " & Left(head & New String(" "c, size), size)
        End If
    End Function

    Private Function LevelToString(level As LogLevel) As String
        Dim strLevel As String = ""

        Select Case level
            Case LogLevel.Verbose
                strLevel = "VERBOSE"
            Case LogLevel.Info
                strLevel = "INFO"
            Case LogLevel.Warning
                strLevel = "WARNING"
            Case LogLevel.Error
                strLevel = "FAILURE"
        End Select

        Return HeadToString(strLevel, 8)
    End Function

    Private Shared Function ToLogType(level As LogLevel) As GDta.GDeclaration.ELogType
        Select Case level
            Case LogLevel.Verbose
                Return GDta.GDeclaration.ELogType.Debug
            Case LogLevel.Info
                Return GDta.GDeclaration.ELogType.Info
            Case LogLevel.Warning
                Return GDta.GDeclaration.ELogType.Warning
            Case LogLevel.Error
                Return GDta.GDeclaration.ELogType.Error
            ' Any level outside the four known ones is stored as Info.
            Case Else
                Return GDta.GDeclaration.ELogType.Info
        End Select
    End Function

    ''' <summary>
    ''' A level passes when its numeric value is not below the configured minimum.
    ''' </summary>
    Public Function IsValidLevel(level As LogLevel) As Boolean
        Return level >= Me.__MinLevel
    End Function
End Class
