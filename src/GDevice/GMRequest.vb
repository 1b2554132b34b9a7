' Manages print requests kept as files in printer folders. It finds waiting or in-process request
' files and loads them into a GRequest, deletes waiting files, and pauses a printer by creating a
' PRINT\Pause marker file. The FindFirst/FindNext pairs walk a request's backgrounds, fields,
' rentals and recycled keycards with one cursor per kind held in this instance. A FindFirst call
' must therefore precede its FindNext calls, and two walks of the same kind cannot interleave.
' WaitingStatus and WaitUntilBeginningTreatingRequest poll a request in loops, show system-modal
' message boxes and write status changes back through UpdateInProcess.
Imports GBasic
Imports UpgradeSupport.GBasicGBGlobal_definst

Friend Class GMRequest

#Region "Constants"
    ''' <summary>
    ''' PauseTSKPrinting is created under a printer's Connection folder by StartPausePrint and
    ''' removed there by StopPausePrint, while GetPausePrint checks it under GB.GLocalPath.
    ''' </summary>
    Public Const StopTSKPrinting As String = "PRINT\Stop"
    Public Const PauseTSKPrinting As String = "PRINT\Pause"

    Private Const MyDomain As GDeclaration.EGDevDomain = GDeclaration.EGDevDomain.EGDevMRequest

#End Region

#Region "Enumerations"

    ''' <summary>
    ''' Indexes into the EMsgGDevi message branch for the title and text of the keep-waiting prompt.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EQuestion = 1
    End Enum

#End Region

#Region "Member variables"

    ''' <summary>
    ''' One-based cursors for the FindFirst/FindNext walks; FindFirst sets a cursor to 1 and
    ''' FindNext increments it before reading.
    ''' </summary>
    Private mNumField As Short
    Private mNumBackGround As Short
    Private mNumMoreInfo As Short
    Private mNumRental As Short
    Private mNumRecycledKeycard As Short
    Private mNumRequestStatus As Short
    Private mNumTicketCode As Short
    Private mNumTicket As Short
#End Region

#Region "Method"

    ''' <summary>
    ''' Deletes every file matching the Dir pattern Critere from PRINT\WAIT of each distinct printer
    ''' connection, with that printer's pause marker present during the deletion.
    ''' </summary>
    Public Sub CancelRequest(ByRef Critere As String)
        Dim LPath As String
        Dim OK As Boolean
        Dim printerMode As String = ""
        Dim prt As GPrinter
        Dim dicPrt As New Collection

        Call GPrinter.FindPrinter(printerMode)
        Dim tabPrinters() As GPrinter = GPrinter.GetAllPrinters()
        For Each prt In tabPrinters
            On Error Resume Next
            ' Collection.Add raises an error for a key already present, which Resume Next
            ' swallows, so printers sharing a Connection are kept once; two printers on the same
            ' folder give one entry and one cleanup pass.
            Call dicPrt.Add(prt, prt.Connection)
            On Error GoTo 0
        Next
        Dim en As IEnumerator = dicPrt.GetEnumerator()
        Do While en.MoveNext()
            prt = CType(en.Current, GPrinter)
            ' If the pause marker cannot be created (unknown printer code or file creation fails),
            ' that printer's waiting files are left in place.
            OK = StartPausePrint(prt.LocalPrinterCode)
            If (OK) Then
                ' Dir with a pattern returns the first matching name and Dir() the next, until it
                ' returns an empty string; only the name comes back, so the folder is prepended
                ' again for Kill.
                LPath = Dir(prt.Connection & "\PRINT\WAIT\" & Critere)
                Do Until LPath = ""
                    Kill(prt.Connection & "\PRINT\WAIT\" & LPath)
                    LPath = Dir()
                Loop
                OK = StopPausePrint(prt.LocalPrinterCode)
            End If
        Loop
        If TypeOf en Is System.IDisposable Then
            TryCast(en, System.IDisposable).Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Resets the background cursor to 1; when the request has no backgrounds it returns False and
    ''' leaves RBackground as it was.
    ''' </summary>
    Public Function FindFirstBackground(ByRef Request As GRequest,
                                        ByRef RBackground As GRBackground) _
                                        As Boolean
        Dim mOK As Boolean = True
        mNumBackGround = 1
        If mNumBackGround > Request.NumberOfBackground Then mOK = False
        If mOK Then RBackground = Request.RBackGrounds(mNumBackGround)
        Return mOK
    End Function

    Public Function FindFirstField(ByRef Request As GRequest,
                                   ByRef RField As GRField) As Boolean
        Dim mOK As Boolean = True
        mNumField = 1
        If mNumField > Request.NumberOfField Then mOK = False
        If mOK Then RField = Request.RFields(mNumField)
        Return mOK
    End Function

    ''' <summary>
    ''' This walk is bounded by RRentals.Count, while FindNextRental checks NumberOfRental.
    ''' </summary>
    Public Function FindFirstRental(ByRef Request As GRequest,
                                    ByRef RRental As GRRental) As Boolean

        Dim mOK As Boolean = True
        mNumRental = 1
        If mNumRental > Request.RRentals.Count Then mOK = False
        If mOK Then RRental = Request.RRentals(mNumRental)
        Return mOK
    End Function

    ''' <summary>
    ''' Writes into RKC.Value rather than replacing RKC, so the caller must pass an existing
    ''' instance.
    ''' </summary>
    Public Function FindFirstRecycledKeycard(ByRef Request As GRequest,
                                            ByRef RKC As GBasic.GBString) As Boolean
        Dim mOK As Boolean = True
        mNumRecycledKeycard = 1
        If mNumRecycledKeycard > Request.NumberOfRecycledKeycard Then mOK = False
        If mOK Then RKC.Value = Request.RRecycledKeycards(mNumRecycledKeycard)
        Return mOK
    End Function

    ''' <summary>
    ''' The cursor advances before the test, so once past the end every further call returns False;
    ''' with 2 backgrounds, cursor 2 becomes 3, and 3 &gt; 2 gives False.
    ''' </summary>
    Public Function FindNextBackground(ByRef Request As GRequest,
                                       ByRef RBackground As GRBackground) _
                                       As Boolean
        Dim mOK As Boolean = True
        mNumBackGround += 1S
        If mNumBackGround <= Request.NumberOfBackground Then
            RBackground = Request.RBackGrounds(mNumBackGround)
        Else
            mOK = False
        End If
        Return mOK
    End Function
    Public Function FindNextField(ByRef Request As GRequest,
                                 ByRef RField As GRField) As Boolean
        Dim mOK As Boolean = True
        mNumField += 1S
        If mNumField <= Request.NumberOfField Then
            RField = Request.RFields(mNumField)
        Else
            mOK = False
        End If
        Return mOK
    End Function

    Public Function FindNextRental(ByRef Request As GRequest,
                                   ByRef RRental As GRRental) As Boolean
        Dim mOK As Boolean = True
        mNumRental += 1S
        If mNumRental <= Request.NumberOfRental Then
            RRental = Request.RRentals(mNumRental)
        Else
            mOK = False
        End If
        Return mOK
    End Function

    Public Function FindNextRecycledKeyCard(ByRef Request As GRequest,
                                            ByRef RecycledKeycard As GBasic.GBString) _
                                            As Boolean
        Dim mOK As Boolean
        mNumRecycledKeycard += 1S
        If mNumRecycledKeycard <= Request.NumberOfRecycledKeycard Then
            RecycledKeycard.Value = Request.RRecycledKeycards(mNumRecycledKeycard)
            mOK = True
        Else
            mOK = False
        End If
        Return mOK
    End Function

    ''' <summary>
    ''' Collections are cleared first, so items from a previously loaded request are dropped before
    ''' Load runs; the result is whatever Load reports.
    ''' </summary>
    Public Function FindRequest(ByVal Path As String, ByVal Request As GRequest) As Boolean
        Request.ResetCollections()
        Return Request.Load(Path)
    End Function

    Public Function FindRequestInProcess(ByVal CashDeskCode As GBasic.GBString,
                                         ByVal Code As GBasic.GBString,
                                         ByVal LocalPrinterCode As Short,
                                         ByVal DistantPrinterCode As Short,
                                         ByRef Request As GRequest) As Boolean
        Return Me.FindRequestInPath("PRINT\INPROCESS", CashDeskCode, Code, _
                                     LocalPrinterCode, DistantPrinterCode, Request)
    End Function

    Public Function FindRequestInWait(ByVal CashDeskCode As GBasic.GBString,
                                     ByVal Code As GBasic.GBString,
                                     ByVal LocalPrinterCode As Short,
                                     ByVal DistantPrinterCode As Short,
                                     ByRef Request As GRequest) As Boolean
        Return Me.FindRequestInPath("PRINT\WAIT", CashDeskCode, Code, _
                                     LocalPrinterCode, DistantPrinterCode, Request)
    End Function
    ''' <summary>
    ''' The codes are written into Request before Request.GetFileName is called, so the computed
    ''' name can depend on them. An empty name or a missing file returns False with those codes
    ''' already set.
    ''' </summary>
    Public Function FindRequestInPath(ByVal path As String,
                                     ByVal CashDeskCode As GBasic.GBString,
                                     ByVal Code As GBasic.GBString,
                                     ByVal LocalPrinterCode As Short,
                                     ByVal DistantPrinterCode As Short,
                                     ByRef Request As GRequest) As Boolean

        Dim mOK As Boolean = True

        Request.CashDeskCode.Value = CashDeskCode.Value
        Request.Code.Value = Code.Value
        Request.DistantPrinterCode = DistantPrinterCode
        Request.LocalPrinterCode = LocalPrinterCode
        path = Request.GetFileName(path)

        If path <> "" Then
            If Dir(path) <> "" Then
                mOK = FindRequest(path, Request)
                ' Load may overwrite the printer codes from the file, so the caller's values are
                ' put back afterwards.
                Request.DistantPrinterCode = DistantPrinterCode
                Request.LocalPrinterCode = LocalPrinterCode
            Else
                mOK = False
            End If
        Else
            mOK = False
        End If
        Return mOK
    End Function


    ''' <summary>
    ''' Picks the non-empty file in GB.GLocalPath\PRINT\WAIT with the earliest creation time and
    ''' loads it. Equal times are ordered by CompareRequestFilename. Zero-length files are never
    ''' chosen, and no candidate returns False.
    ''' </summary>
    Public Function FindRequestWait(ByVal Request As GRequest) As Boolean
        Dim LDirPath As String
        Dim LDir As IO.DirectoryInfo
        Dim LFile As IO.FileInfo
        Dim idx As Integer

        LDirPath = GB.ConcatDirectoryFile(GB.GLocalPath, "PRINT\WAIT")
        LDir = New IO.DirectoryInfo(LDirPath)
        LFile = Nothing
        For Each next_file As IO.FileInfo In LDir.GetFiles
            If next_file.Length > 0 Then
                If LFile Is Nothing Then
                    LFile = next_file
                Else
                    idx = next_file.CreationTime.CompareTo(LFile.CreationTime)
                    If idx < 0 Then
                        LFile = next_file
                    ElseIf idx = 0 AndAlso CompareRequestFilename(next_file.Name, LFile.Name) < 0 Then
                        LFile = next_file
                    End If
                End If
            End If
        Next
        If LFile Is Nothing Then
            FindRequestWait = False
        Else
            FindRequestWait = FindRequest(LFile.FullName, Request)
        End If
    End Function
    ''' <summary>
    ''' Orders names part by part after splitting on '-', '_' and '.'. Parts that both parse as
    ''' integers compare numerically, others with String.CompareTo. For example, R_2.txt against
    ''' R_10.txt gives R=R, then 2 &lt; 10, so the result is negative, where a whole-string
    ''' comparison would put 10 first.
    ''' </summary>
    Private Function CompareRequestFilename(ByVal r1 As String, ByVal r2 As String) As Integer
        Dim compare As Integer
        Dim parts1() As String = r1.Split(New [Char]() {"-"c, "_"c, "."c})
        Dim parts2() As String = r2.Split(New [Char]() {"-"c, "_"c, "."c})

        For i As Integer = 0 To parts1.Length - 1
            ' All shared parts matched and r1 has more parts, so the longer name sorts after.
            If i >= parts2.Length Then
                CompareRequestFilename = 1
                Exit Function
            End If

            Dim s1 As String = parts1(i)
            Dim s2 As String = parts2(i)
            Dim num1 As Integer = 0, num2 As Integer = 0

            If Integer.TryParse(s1, num1) AndAlso Integer.TryParse(s2, num2) Then
                compare = num1.CompareTo(num2)
                If compare <> 0 Then
                    CompareRequestFilename = compare
                    Exit Function
                End If
            Else
                compare = s1.CompareTo(s2)
                If compare <> 0 Then
                    CompareRequestFilename = compare
                    Exit Function
                End If
            End If
        Next
        ' Reached only when every part of r1 matched; fewer parts sorts first, equal counts give
        ' 0.
        If parts1.Length < parts2.Length Then
            CompareRequestFilename = -1
        Else
            CompareRequestFilename = 0
        End If
    End Function

    ''' <summary>
    ''' Looks for File relative to GB.GLocalPath and deletes it when OKKill is True; the result
    ''' tells whether it existed before any deletion.
    ''' </summary>
    Private Function GetFile(ByRef File As String,
                             ByRef OKKill As Boolean) As Boolean
        Dim LRes As Boolean = True
        Dim LPath As String
        LPath = GB.ConcatDirectoryFile(GB.GLocalPath, File)
        If Dir(LPath) <> "" Then
            If OKKill Then Kill(LPath)
            LRes = True
        Else
            LRes = False
        End If
        Return LRes
    End Function

    Public Function GetPausePrint() As Boolean
        Return GetFile(GMRequest.PauseTSKPrinting, False)
    End Function

    ''' <summary>
    ''' Creates an empty file at the printer's Connection folder plus File when none exists; an
    ''' existing file is left untouched and still counts as success. False means no printer has that
    ''' code or the file could not be opened for writing.
    ''' </summary>
    Public Function SetFile(ByRef LocalPrinterCode As Short, ByRef File As String) As Boolean

        Dim prt As GPrinter = GPrinter.GetPrinter(LocalPrinterCode)
        If prt Is Nothing Then
            Return False
        End If
        Dim LPath As String = prt.Connection & "\" & File
        If Dir(LPath) = "" Then
            Dim LFile As System.IO.StreamWriter
            Try
                LFile = New System.IO.StreamWriter(LPath, False)
            Catch ex As Exception
                Return False
            End Try
            LFile.Close()
            LFile.Dispose()
        End If
        Return True

    End Function

    Public Function StartPausePrint(ByRef LocalPrinterCode As Short) As Boolean
        Return SetFile(LocalPrinterCode, GMRequest.PauseTSKPrinting)
    End Function

    ''' <summary>
    ''' Deletes PRINT\Pause under the printer's Connection folder, the same file StartPausePrint
    ''' creates.
    ''' </summary>
    Public Function StopPausePrint(ByRef LocalPrinterCode As Short) As Boolean
        Dim prt As GPrinter = GPrinter.GetPrinter(LocalPrinterCode)
        If prt Is Nothing Then
            Return False
        End If
        Dim LPath As String = prt.Connection & "\" & GMRequest.PauseTSKPrinting
        ' An unknown printer and an absent marker both return False, so callers cannot tell these
        ' apart.
        If Dir(LPath) = "" Then
            Return False
        End If
        Kill(LPath)
        Return True
    End Function

    ''' <summary>
    ''' Polls the in-process request every 250 ms until it reaches an ending status or stops being
    ''' found. Returns whether the request was found on the last poll.
    ''' </summary>
    Public Function WaitingStatus(ByRef Request As GRequest, ByRef SupportLabel As String,
                                        ByRef SupportPrinterName As String,
                                        ByRef SupportLocalPrinterCode As Short) As Boolean
        Dim ChoiceBox As Microsoft.VisualBasic.MsgBoxResult
        Dim BeginTimeOut As System.DateTime
        Dim Message As String
        Dim SaleRetry, SaleFound As Boolean
        BeginTimeOut = Now
        SaleFound = True
        SaleRetry = True

        Do While SaleRetry
            GB.FSystem.Sleep(250)
            ' Passes Request's own codes and Request itself, so each poll reloads fresh data into
            ' the same object.
            SaleFound = GDevI.FindRequestInProcess(Request.CashDeskCode, Request.Code, Request.LocalPrinterCode, Request.DistantPrinterCode, Request)
            If SaleFound Then
                Select Case Request.Status
                    Case GDeclaration.ERequestStatus.ERSNone _
                    , GDeclaration.ERequestStatus.ERSWait _
                    , GDeclaration.ERequestStatus.ERSContinuous _
                    , GDeclaration.ERequestStatus.ERSUsed _
                    , GDeclaration.ERequestStatus.ERSSaleCancel _
                    , GDeclaration.ERequestStatus.ERSSaleRetry

                        ' These statuses keep polling with no time limit for as long as the
                        ' request is found.
                        SaleRetry = True
                    Case GDeclaration.ERequestStatus.ERSSuccess
                        SaleRetry = False
                    Case GDeclaration.ERequestStatus.ERSSDCodeOK
                        'Street directory code
                        Request.Status = GDeclaration.ERequestStatus.ERSContinuous
                        Request.UpdateInProcess()
                        MsgBox(GRequest.GetStatus(GDeclaration.ERequestStatus.ERSSDCodeOK), MsgBoxStyle.SystemModal,
                                SupportLabel & " (" & SupportPrinterName & " " & Trim(SupportLocalPrinterCode.ToString) & ")")
                        BeginTimeOut = Now
                        SaleRetry = True
                    Case GDeclaration.ERequestStatus.ERSSDExist _
                    , GDeclaration.ERequestStatus.ERSSDCodeError _
                    , GDeclaration.ERequestStatus.ERSSDControlTicketNotFound _
                    , GDeclaration.ERequestStatus.ERSSDCancelError _
                    , GDeclaration.ERequestStatus.ERSSDEndValidityDateNotFOund

                        MsgBox(Request.GetStatus(), MsgBoxStyle.SystemModal,
                                SupportLabel & " (" & SupportPrinterName & " " & Trim(SupportLocalPrinterCode.ToString) & ")")
                        ' Street directory failures are shown first, then ERSSaleCancel is written
                        ' back before the loop ends.
                        Request.Status = GDeclaration.ERequestStatus.ERSSaleCancel
                        Request.UpdateInProcess()
                        SaleRetry = False
                    Case Else
                        Message = Request.GetStatus()
                        If Request.Status = GDeclaration.ERequestStatus.ERSWrongKeycard Then
                            Message &= " : " & vbCrLf & Request.SerialNumberToCheck.Value
                        End If
                        ' OkCancel (1) Or YesNo (4) gives 5, the RetryCancel style, so the box
                        ' offers Retry and Cancel; any answer but Cancel is treated as Retry.
                        ChoiceBox = MsgBox(Message, MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal,
                                          SupportLabel & " (" & SupportPrinterName & " " & Trim(SupportLocalPrinterCode.ToString) & ")")
                        If ChoiceBox = MsgBoxResult.Cancel Then
                            Request.Status = GDeclaration.ERequestStatus.ERSSaleCancel
                            Request.UpdateInProcess()
                            SaleRetry = False
                        Else
                            Request.Status = GDeclaration.ERequestStatus.ERSSaleRetry
                            ' Serial and data are cleared before ERSSaleRetry is written back, so
                            ' the retry starts from an empty result.
                            Request.ClearSerialAndData()
                            Request.UpdateInProcess()
                            SaleRetry = True
                        End If
                End Select
                If Not SaleRetry Then
                    ' Runs only when the loop ends with the request found, removing its in-process
                    ' entry through DeleteInProcess.
                    Request.DeleteInProcess(False)
                End If

            Else
                ' The window is measured from the start or from the last ERSSDCodeOK, not from
                ' when the request went missing. A request that disappears after a long wait
                ' therefore ends the loop on its first miss.
                If DateDiff(DateInterval.Second, BeginTimeOut, Now) > 3 Then
                    SaleRetry = False
                End If
            End If
        Loop
        Return SaleFound
    End Function

    ''' <summary>
    ''' Polls every 50 ms while Request.IsStillWaiting is True, for at most TimeOut seconds per
    ''' round; DateDiff counts second boundaries, so with the default 10 a round ends when it
    ''' reports 11. On timeout it creates the pause marker and asks the user if the request is still
    ''' waiting. Retry removes the marker and starts a new round, while Cancel returns False. Every
    ''' other path returns True.
    ''' </summary>
    Public Function WaitUntilBeginningTreatingRequest(ByRef Request As GRequest,
                                                      Optional ByRef TimeOut As Short = 10) As Boolean
        Dim BeginTimeOut As New GBasic.GBDate
        Dim ChoosenBox As Microsoft.VisualBasic.MsgBoxResult
        Dim LOK As Boolean
        Dim LOKTimeOut As Boolean
        LOK = True
        LOKTimeOut = True
        Do While LOK
            LOKTimeOut = True
            BeginTimeOut.Value = Now
            Do While Request.IsStillWaiting()
                GB.FSystem.Sleep(50)
                If DateDiff(DateInterval.Second, BeginTimeOut.Value, Now) > TimeOut Then
                    LOKTimeOut = False
                    Exit Do
                End If
            Loop
            If Not LOKTimeOut Then
                ' The pause marker stays in place while the question is shown; the value stored
                ' here is overwritten on every branch below.
                LOKTimeOut = StartPausePrint(Request.LocalPrinterCode)
                If Request.IsStillWaiting() Then
                    ' The same RetryCancel combination as in WaitingStatus applies, so only Cancel
                    ' ends the wait.
                    ChoosenBox = MsgBox(GGlobal.MMessage.FindMessage(GDeclaration.EMessageArborescence.EMsgGDevi, ELabel.EQuestion), MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal, GGlobal.MMessage.FindMessage(GDeclaration.EMessageArborescence.EMsgGDevi, ELabel.ETitle))
                    If ChoosenBox = MsgBoxResult.Cancel Then
                        LOK = False
                        LOKTimeOut = False
                    Else
                        LOK = True
                        ' The outer loop repeats, and BeginTimeOut is reset at its top, giving a
                        ' full new TimeOut period.
                        LOKTimeOut = StopPausePrint(Request.LocalPrinterCode)
                    End If
                Else
                    ' The request started while paused, so the marker is removed and True is
                    ' returned whatever StopPausePrint reports.
                    LOKTimeOut = StopPausePrint(Request.LocalPrinterCode)
                    LOK = False
                    LOKTimeOut = True
                End If
            Else
                LOK = False
            End If
        Loop
        WaitUntilBeginningTreatingRequest = LOKTimeOut
    End Function
#End Region

End Class
