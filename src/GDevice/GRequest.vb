Imports System.Drawing
Imports System.Globalization
Imports GBasic
Imports SelraLia
Imports GDeclaration
Imports GKDLibCS
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Serialization

''' <summary>
''' A request to a device for printing a ticket or programming a keycard.
''' The BBL interpretes these requests and places the result in the request status
''' </summary>
Public Class GRequest
    ''' <summary>
    ''' Delay in milliseconds between attempts to open a request file in Load.
    ''' </summary>
    Private Const TO_WAIT_TICKET_PLACED As Integer = 30

    ''' <summary>
    ''' Description of the request for display only purposes
    ''' </summary>
    Public Description As String

    ''' <summary>
    ''' Request identification
    ''' </summary>
    Public CompanyCode As New GBString
    Public Code As New GBString
    Public CashDeskCode As New GBString
    Public CashDeskModelCode As New GBString
    ''' <summary>
    ''' Id of the user operating the Gate
    ''' </summary>
    Public UserCode As New GBString

    ''' <summary>
    ''' The ticket format to use
    ''' </summary>
    Public PrintingFormatCode As New GBString

    ''' <summary>
    ''' Number of the printer to be used
    ''' </summary>
    Public LocalPrinterCode As Short
    Public DistantPrinterCode As Short

    ''' <summary>
    ''' Number of copies to print
    ''' </summary>
    Public Quantity As Short
    Public NumberOfPrinted As Short
    Public PaperSource As EPaperSource

    ''' <summary>
    ''' Support code and company as defined in Infobase
    ''' </summary>
    Public Support As GCodeAndCompany

    ''' <summary>
    ''' Set to true if print is a specimen
    ''' </summary>
    Public IsSpecimen As Boolean

    ''' <summary>
    ''' Validity for the ticket
    ''' </summary>
    Public StartValidityDate As New GBDate
    Public StopValidityDate As New GBDate

    ''' <summary>
    ''' we want this to reconstruct coherent batch of devices.
    ''' </summary>
    Public BatchNumOrder As Integer
    Public BatchQuantity As Integer

    ''' <summary>
    ''' Is true when last item in the batch of request is treated.
    ''' If BatchQuantity is 1 (normal case), then it is always true.
    ''' </summary>
    Public ReadOnly Property EndBatch As Boolean
        Get
            ' With the defaults from New (order 1 of 1) this is True; for order 3 of 5 it stays
            ' False until order 5.
            Return BatchNumOrder = BatchQuantity
        End Get
    End Property

    Friend _StatusText As String = ""
    ''' <summary>
    ''' Text that has to be printed, used for SK Codes
    ''' </summary>
    Public Property StatusText As String
        Get
            Return _StatusText
        End Get
        Set(ByVal Value As String)
            _StatusText = Value
            ' The StatusText, Status and LogMessage setters log each new value, but only when
            ' TraceRequest is True. Writing the public _LogMessage field directly skips this log.
            AddTraceData("Set StatusText: " & Value)
        End Set
    End Property

    'Result of the print request
    Friend _Status As ERequestStatus = ERequestStatus.ERSNone

    ' used in "Print Sales" ('MODULES - VENTE PRINT USB.vb' write directly on it, be carefull with changes)
    Public _LogMessage As String

    Public Property Status As ERequestStatus
        Get
            Return _Status
        End Get
        Set(ByVal Value As ERequestStatus)
            _Status = Value
            AddTraceData("Set Status: " & Value.ToString() & " (" & CInt(Value).ToString() & ")")
        End Set
    End Property

    Public Property LogMessage As String
        Get
            Return _LogMessage
        End Get
        Set(ByVal Value As String)
            _LogMessage = Value
            AddTraceData("Set LogMessage: " & Value)
        End Set
    End Property


    ''SERIAL NUMBER (NEEDED FOR PASSES)
    Public SerialNumber As New GBString

    ''ADDITIONAL INFORMATION FOR CUSTOMER
    ''FOR PASSES
    Public ContractCustomerCode As New GBString
    Public PriceGroupCode As New GBString
    Public ClientCode As New GBString

    ''-CLIENT ALIAS NUMBER (NEEDED FOR PASSES)
    Public IsDeposit As Boolean
    Public SerialNumberToCheck As New GBString

    ''IMPRESSION RESOLUTION
    Public PrintingFormatXDim As Short
    Public PrintingFormatYDim As Short

    ''-Request type that is given to BLL.
    Public RequestType As ERequestType

    Public ReadOnly Property IsDataCarrierSingleUse As Boolean
        Get
            ' False when no keycard has been read or it has no descriptor, so callers need not
            ' test for Nothing first.
            Return RFDataCarrier IsNot Nothing AndAlso RFDataCarrier.Descriptor IsNot Nothing AndAlso RFDataCarrier.Descriptor.IsSingleUse
        End Get
    End Property

    ''-Code of a ticket inside book
    Public TicketCode As New GBString

    ''-Monetic Operations
    Public MoneticData As String
    Public MoneticFunction As ERTRequestMoneticType
    Public MoneticCompId As Short
    Public MoneticSerialNumber As String

    ' in case of return sale via POS TKT, when serial number is used for return, it must be check WITH eject (true) or without (False)
    Public MoneticWithEject As Boolean

    ' Information for Personalization:
    ' if set, then this instance of Personalization must be used and not another one.
    Public PersoClient As GPersoClient

    ' Main TicketCode of the Contract
    Public MainTicketCode As New GBString

#Region "Global Messsage Window"

    ' window is global to avoid creating it for each request.
    Private Shared _frmWait As frmWaitForTicket

    Public Sub ShowWaitForTicket(ByVal mode As WaitForTicketModeEnum)
        ' One wait window is shared by all requests and created on first use. HideWaitForTicket
        ' disposes it, so the next show after a hide builds a new one.
        If _frmWait Is Nothing Then
            _frmWait = New frmWaitForTicket()
        End If
        Dim msg = Description
        ' The required serial number is added to the message only when asking for a card, never
        ' when asking for its removal.
        If mode <> WaitForTicketModeEnum.RemoveKeycard AndAlso Not String.IsNullOrWhiteSpace(SerialNumberToCheck.Value) Then
            msg &= vbCrLf & GGlobal.GetGlobalMessage(GGlobal.GlobalLabelEnum.DataCarrierRequired) & " " & SerialNumberToCheck.Value
        End If
        _frmWait.ShowWaitForm(mode, msg)
    End Sub

    Public Sub HideWaitForTicket()
        If _frmWait Is Nothing Then Return
        ' Close and Dispose are skipped if the form is already disposed, but the shared reference
        ' is always cleared.
        If Not _frmWait.IsDisposed Then
            _frmWait.Close()
            _frmWait.Dispose()
        End If
        _frmWait = Nothing
        ' Lets the closing form's messages run before the caller continues on this thread.
        Application.DoEvents()
    End Sub

    Public Function IsCanceledByUser() As Boolean
        ' Reads the cancel flag of the window being shown. Once HideWaitForTicket has run this
        ' returns False.
        Return Not (_frmWait Is Nothing) AndAlso _frmWait.UserCanceled
    End Function

#End Region

    ''' <summary>
    ''' Polls the reader every 50 ms for up to 30 seconds. Returns True with RFDataCarrier set. On
    ''' False, Status gives the cause: user cancel, the copied error, or ERSBadOrMissingKeycard on
    ''' timeout.
    ''' </summary>
    Public Function ReadKeycard(ByVal bll As BLLDevice, ByVal readingUnit As ReadingUnit, ByVal flags As ReadFlags) As Boolean
        ShowWaitForTicket(WaitForTicketModeEnum.PutKeycard)
        Dim sw As New Stopwatch()
        sw.Start()
        Try
            Do
                If IsCanceledByUser() Then
                    Status = ERequestStatus.ERSUserCanceled
                    Return False
                End If
                Try
                    RFDataCarrier = bll.ReadDataCarrier(readingUnit, flags)
                    Return True
                Catch ex As BLLException
                    ' BLL error 141 is retried on the next pass. Any other BLL error or exception
                    ' stops polling and is copied into the request.
                    If CInt(ex.BllError) <> 141 Then
                        DevStatusAndInfo.UpdateRequestWithException(Me, ex)
                        Return False
                    End If
                Catch ex As Exception
                    DevStatusAndInfo.UpdateRequestWithException(Me, ex)
                    Return False
                End Try
                ' Keeps the wait window responsive so its cancel can be seen by IsCanceledByUser
                ' while polling.
                Application.DoEvents()
                Thread.Sleep(50)
            Loop While sw.ElapsedMilliseconds < 30000
            Status = ERequestStatus.ERSBadOrMissingKeycard
            Return False
        Finally
            sw.Stop()
            HideWaitForTicket()
        End Try
    End Function

    ''' <summary>
    ''' Does nothing unless a card was read on a known reading unit (not 0). After that it loops
    ''' with no time limit until the directory read gives a different descriptor or throws.
    ''' </summary>
    Public Sub WaitForTicketRemoved(ByVal bll As BLLDevice, ByVal flags As ReadFlags)
        If RFDataCarrier IsNot Nothing AndAlso RFDataCarrier.ActualReadingUnit <> 0 Then
            ShowWaitForTicket(WaitForTicketModeEnum.RemoveKeycard)
            Do
                Try
                    If Not bll.ReadDirectory(RFDataCarrier.ActualReadingUnit, flags).Descriptor.Equals(RFDataCarrier.Descriptor) Then
                        Exit Do
                    End If
                Catch ex As Exception
                    Exit Do
                End Try
                Application.DoEvents()
                Thread.Sleep(100)
            Loop
            HideWaitForTicket()
        End If
    End Sub

    ''' <summary>
    ''' Clears all per-card data together so the request can be reused for another card.
    ''' </summary>
    Public Sub ClearSerialAndData()
        SerialNumber.Value = ""
        BarcodeData = Nothing
        RFDataCarrier = Nothing
        PermissionsRawData = Nothing
        PermissionRental = Nothing
        NotifyNotSecure = NotifyNotSecureEnum.None
    End Sub

    'Data
    Public NotifyNotSecure As NotifyNotSecureEnum

    'This field could also be a content of different kind of tickets with datamatrix
    Public BarcodeData As String

    ' PermissionRental shared between GWaitForTicket and GWaitForTickTreating
    Public PermissionRental As GPermissionRental

    'Tracing
    Public TraceRequest As Boolean
    Friend TraceData As New List(Of String)
    Public Sub AddTraceData(ByVal msg As String)

        ' Nothing is recorded unless TraceRequest is set. The list is recreated if it was set to
        ' Nothing.
        If Not TraceRequest Then Return
        If TraceData Is Nothing Then
            TraceData = New List(Of String)
        End If
        ' Each entry is stamped with local time in invariant yyyy-MM-dd HH:mm:ss.fff and the entry
        ' assembly name.
        TraceData.Add(DateTime.Now.ToString("yyyy'-'MM'-'dd HH':'mm':'ss'.'fff", CultureInfo.InvariantCulture) & " [" & Assembly.GetEntryAssembly().GetName().Name & "] " & msg)
    End Sub


    'WHEN AN INFO FILES FROM DIRECTORY WAIT IS READY
    '
    'LOAD INFO FILE
    'GET COLLECTIONS + VARIABLES

    Friend Function Load(ByVal path As String) As Boolean
        Dim ReadInfoContent() As Byte = Nothing
        Dim Finished As Boolean
        ' Any failure to open or read, including a missing file, is retried with no retry limit.
        Do
            Dim fr As FileStream
            Finished = True
            Try
                ' FileShare.None makes the open fail while anyone else holds the file, which is
                ' what the retry loop waits out.
                fr = New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.None)
                ' The buffer is sized to the file length, so an empty file gives a zero-length
                ' array.
                ReDim ReadInfoContent(CInt(fr.Length - 1))
                fr.Read(ReadInfoContent, 0, CInt(fr.Length))
                fr.Close()
            Catch e As Exception
                'On failing to open, there is a chance that another thread raced to the file and has it open.
                'This is benign.  Simply wait a short time and try again.
                Thread.Sleep(TO_WAIT_TICKET_PLACED)
                Finished = False
            End Try
        Loop Until Finished
        Dim MemSt As MemoryStream
        Dim Ser As XmlSerializer
        Dim RequestSerialize As GSerializeRequest
        Try
            MemSt = New MemoryStream(ReadInfoContent)
            Ser = New XmlSerializer(GetType(GSerializeRequest))
            RequestSerialize = CType(Ser.Deserialize(MemSt), GSerializeRequest)
            MemSt.Close()
        Catch ex As Exception
            GGlobal.TracePrint(SelraLia.TraceLevel.Error, "Request load error: " & path & " " & ex.Message)
            Return False
        End Try
        ' Fields are overwritten only after deserialization succeeded, so a bad file leaves this
        ' request unchanged.
        RequestSerialize.ConvertToGRequest(Me)

        Return True
    End Function

    'Save Request Data in Infofile File
    Public Function Save(ByVal [Path] As String) As Boolean
        ' GetFileName returns an empty string when the printer is unknown, and that path ends
        ' here.
        If String.IsNullOrEmpty([Path]) Then
            GGDevice.TraceWithRequest(SelraLia.TraceLevel.Error, "Cannot save request because path is empty", Me)
            Return False
        End If
        AddTraceData("Save: " & [Path])
        Dim RequestSerialize = New GSerializeRequest(Me)
        'Save Collections + Variables
        Dim Ser As New XmlSerializer(GetType(GSerializeRequest))
        Dim I As Integer = 0

        Using MemSt As New MemoryStream()
            Ser.Serialize(MemSt, RequestSerialize)
            Do
                Dim InfoFile As FileStream = Nothing
                Try
                    InfoFile = New FileStream([Path], FileMode.Create, FileAccess.Write, FileShare.None)
                    InfoFile.Write(MemSt.ToArray, 0, MemSt.ToArray.Length)
                    Exit Do
                Catch ex As IO.DirectoryNotFoundException
                    GGDevice.TraceWithRequest(SelraLia.TraceLevel.Error, "Cannot save request because directory does not exist:" & ex.ToString, Me)
                    Return False
                Catch ex As IOException
                    'FALLO ES PER ALGUN MOTIVO BLOQUEJAT AFAITAR
                    Thread.Sleep(10)
                Catch ex As Exception
                    ' Only these errors count toward the limit of 5 attempts.
                    I = I + 1
                    GGDevice.TraceWithRequest(SelraLia.TraceLevel.Error, "Cannot save request " & CStr(I) & "/" & CStr(5) & " :" & ex.ToString, Me)
                    If (I >= 5) Then
                        Return False
                    End If
                Finally
                    ' Closed after every attempt, so a retry can reopen the file.
                    If Not (InfoFile Is Nothing) Then
                        InfoFile.Close()
                    End If
                End Try
            Loop
        End Using

        Return True
    End Function

    ''CREATE INFO FILE AND PUT IT IN INFOFILE
    Public Function AddNew() As Boolean
        ' Collections are reset even when the save failed, leaving the instance ready for the next
        ' request.
        Dim fAddNew As Boolean
        fAddNew = Save(GetFileName("PRINT\WAIT"))
        ResetCollections()
        Return fAddNew
    End Function

    Public Function FindMoreInfo(ByVal CompanyCode As String, ByVal Code As String) As GRMoreInfo
        For Each MoreInfo As GRMoreInfo In RMoreInfos
            ' Both codes must match, case-sensitively. AddMoreInfo, by contrast, checks only the
            ' code and ignores case.
            If MoreInfo.CompanyCode = CompanyCode And MoreInfo.Code = Code Then
                Return MoreInfo
            End If
        Next
        Return Nothing
    End Function

    Public Function BuildFileName() As String
        ' Example: cash desk "C1", code " 12-3 ", distant printer 5 gives "C1_12-3.5".
        ' CashDeskCode is not trimmed.
        Return CashDeskCode.Value & "_" & Trim(Code.Value) & "." & Trim(DistantPrinterCode.ToString)
    End Function

    'TO DELETE INFOFILE IN PRINT/INPROCESS
    Public Function DeleteInProcess(Optional ByVal forceDelete As Boolean = False) As Boolean
        ' The INPROCESS file is removed only when forced or on a success status; otherwise this
        ' just returns True. With TraceRequest set, the file is moved to PRINT\OUT as a
        ' timestamped .log instead. Returns False only if the delete or move throws.
        Dim inProcessFile = GetFileName("PRINT\INPROCESS")
        If forceDelete Or Status = ERequestStatus.ERSSuccess Or Status = ERequestStatus.ERSSDCodeOK Then
            Try
                If TraceRequest Then
                    'log request: this feature combined with trace request is used to capture in production scenario.
                    Dim logFile = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\OUT\" & DateTime.Now.ToString("yyyy-MM-dd--HH-mm-ss") & " " & BuildFileName() & ".log"
                    ' File.Move throws if the target exists, and the name only resolves to the
                    ' second, so an existing log is removed first.
                    If File.Exists(logFile) Then
                        File.Delete(logFile)
                    End If
                    File.Move(inProcessFile, logFile)
                Else
                    File.Delete(inProcessFile)
                End If
            Catch ex As Exception
                Return False
            End Try
        End If
        Return True
    End Function


    Public Function DeleteWait() As Boolean
        Dim infoFile As GBasicFile

        infoFile = New GBasicFile
        infoFile.Path = GetFileName("PRINT\WAIT")
        Return infoFile.Delete
    End Function
    Public Function FindFirstBackground(ByRef RBackground As GRBackground) As Boolean
        FindFirstBackground = GGlobal.MRequest.FindFirstBackground(Me, RBackground)
    End Function

    Public Function FindFirstField(ByRef RField As GRField) As Boolean
        FindFirstField = GGlobal.MRequest.FindFirstField(Me, RField)
    End Function

    Public Function FindFirstRental(ByRef RRental As GRRental) As Boolean
        FindFirstRental = GGlobal.MRequest.FindFirstRental(Me, RRental)
    End Function

    Public Function FindFirstRecycledKeycard(ByRef RKC As GBasic.GBString) As Boolean
        FindFirstRecycledKeycard = GGlobal.MRequest.FindFirstRecycledKeycard(Me, RKC)
    End Function

    Public Function FindNextBackground(ByRef RBackground As GRBackground) As Boolean
        FindNextBackground = GGlobal.MRequest.FindNextBackground(Me, RBackground)
    End Function

    Public Function FindNextField(ByRef RField As GRField) As Boolean
        FindNextField = GGlobal.MRequest.FindNextField(Me, RField)
    End Function

    Public Function FindNextRental(ByRef RRental As GRRental) As Boolean
        FindNextRental = GGlobal.MRequest.FindNextRental(Me, RRental)
    End Function

    Public Function FindNextRecycledKeyCard(ByRef RKC As GBasic.GBString) As Boolean
        FindNextRecycledKeyCard = GGlobal.MRequest.FindNextRecycledKeyCard(Me, RKC)
    End Function


    Public Function WaitingStatus(ByVal SupportLabel As String,
                                  ByVal SupportPrinterName As String, ByVal SupportLocalPrinterCode As Short) As Boolean
        WaitingStatus = GGlobal.MRequest.WaitingStatus(Me, SupportLabel, SupportPrinterName, SupportLocalPrinterCode)
    End Function

    Public ReadOnly Property WaitForTskPrinting As Boolean
        Get
            Select Case Status
                ' True only for these six statuses; every other status gives False.
                Case GDeclaration.ERequestStatus.ERSNone, GDeclaration.ERequestStatus.ERSWait, GDeclaration.ERequestStatus.ERSContinuous, _
                     GDeclaration.ERequestStatus.ERSUsed, GDeclaration.ERequestStatus.ERSSaleCancel, GDeclaration.ERequestStatus.ERSSaleRetry
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property


    ''It seems that we cannot wait printing to build filename from needed code and compagny code because filename mus be physically unique (on real life, code is enough).

    ''CREATE INFO FILE PATH AND NAME
    ''PATH : printer screened printer + printer name
    ''+ "PRINT\WAIT\" + compagnycode + "_" + codeticket
    Public Function GetFileName(ByVal directory As String) As String 'renvoie le nom du fichier qu'il faut écrire pour que ce soit achevé. les parties de Material gérées par la bll (matériaux réutilisables..etc) dépendent de ce nom.
        ' Builds connection\directory\BuildFileName(), for example ...\PRINT\WAIT\C1_12-3.5.
        ' Returns an empty string when LocalPrinterCode matches no printer.
        Dim GPrinter As GPrinter

        GPrinter = GPrinter.GetPrinter(LocalPrinterCode)
        If GPrinter Is Nothing Then
            Return String.Empty
        End If
        Return GPrinter.Connection & "\" & directory & "\" & BuildFileName()
    End Function

    ''EDIT REQUEST STATUS IN MS GO
    'FROM CODE TO TEXT
    Public Shared Function GetStatus(ByVal StatCode As GDeclaration.ERequestStatus) As String
        '' in case of unrecognized code, change it to display an understandable message
        'example: use of some previously not candled types. (text from a bad device, old file from previous version not yet processed, ...)
        If CInt(StatCode) < 0 Then StatCode = ERequestStatus.ERSPrinterNotFound
        ' Text comes from message group 0, keyed by the status value.
        Return GGlobal.MMessage.FindMessage(0, CShort(StatCode))
    End Function

    Public Function GetStatus() As String
        Return GetStatus(Status)
    End Function

    Public Function GetPoolNumber() As Integer
        ' DomainNumber of the item at index 1, or 0 when there are no ticket codes, since Nothing
        ' converts to 0 for Integer.
        Return If((Not (RTicketsCodes) Is Nothing AndAlso RTicketsCodes.Count > 0), RTicketsCodes.Item(1).DomainNumber, Nothing)
    End Function
    ''' <summary>
    ''' Returns the part after the second "-", so "A-12-7" gives 7. Returns 0 for a duplicate or
    ''' when that part is not a number.
    ''' </summary>
    Public Function GetControlNumber() As Integer

        Try
            If Not IsDuplicate() Then
                Dim c As String
                Dim i As Integer

                i = InStr(1, Code.Value, "-", CompareMethod.Binary)
                c = Mid(Code.Value, i + 1)
                i = InStr(1, c, "-", CompareMethod.Binary)
                c = Mid(c, i + 1)

                i = InStr(1, c, "-", CompareMethod.Binary)
                GetControlNumber = CInt(c)
            End If
        Catch ex As Exception
            GetControlNumber = 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the part between the first and second "-", so "A-12-7" gives 12. Returns 0 for a
    ''' duplicate. A missing second "-" or a non-numeric part throws.
    ''' </summary>
    Public Function GetTicketNumber() As Integer

        If Not IsDuplicate() Then

            Dim c As String
            Dim i As Integer

            i = InStr(1, Code.Value, "-", CompareMethod.Binary)
            c = Mid(Code.Value, i + 1)
            i = InStr(1, c, "-", CompareMethod.Binary)
            c = Mid(c, 1, i - 1)
            GetTicketNumber = CInt(c)

        End If

    End Function

    Public Function IsDuplicate() As Boolean
        ' A duplicate is marked by a Code ending in "-D".
        Return (Right(Code.Value, 2) = "-D")
    End Function

    Public Function IsPaper() As Boolean
        Return PrinterSource.IsPrinterSourcePaper(PaperSource)
    End Function

    Public Function IsKeyCard() As Boolean
        Return PrinterSource.IsPrinterSourceContactless(PaperSource)
    End Function

    Public Function IsKeycardExternal() As Boolean
        Return PaperSource = GDeclaration.EPaperSource.EPSOnitContactLess
    End Function

    Public Function IsKeycardExternalAsInteger() As Integer
        ' Gives the external-keycard flag as 1 or 0.
        If IsKeycardExternal() Then
            Return 1
        Else
            Return 0
        End If
    End Function

    Public Function IsDisc() As Boolean
        Return PaperSource = GDeclaration.EPaperSource.EPSDisk
    End Function

    'Print "RequestInfo"
    'Having a request  in the wait folder means waiting status
    Public Function IsStillWaiting() As Boolean
        Return File.Exists(GetFileName("PRINT\WAIT"))
    End Function

    Public ReadOnly Property NumberOfField() As Short
        Get
            ' The counts are narrowed to Short, so more than 32767 items makes CShort throw
            ' OverflowException.
            Return CShort(RFields.Count)
        End Get
    End Property
    Public ReadOnly Property NumberOfBackground() As Short
        Get
            Return CShort(RBackGrounds.Count)
        End Get
    End Property
    Public ReadOnly Property NumberOfMoreInfo() As Short
        Get
            Return CShort(RMoreInfos.Count)
        End Get
    End Property

    Public ReadOnly Property NumberOfRental() As Short
        Get
            Return CShort(RRentals.Count)
        End Get
    End Property

    Public ReadOnly Property NumberOfRecycledKeycard() As Short
        Get
            Return CShort(RRecycledKeycards.Count)
        End Get
    End Property

    Public ReadOnly Property NumberOfTicketsCodes() As Short
        Get
            Return CShort(RTicketsCodes.Count)
        End Get
    End Property

    Public Function UpdateInProcess() As Boolean
        Dim strPathInProcess As String

        strPathInProcess = GetFileName("PRINT\INPROCESS")

        ' Never creates a missing INPROCESS file. After 5 checks 50 ms apart it returns False
        ' without saving.
        If Not CheckRequestExist(strPathInProcess) Then Return False

        ' The re-write of the request fail for a strange reason, but success after waiting and retrying few times
        Return Save(strPathInProcess)
    End Function


    Private Function CheckRequestExist(path As String) As Boolean
        For i As Integer = 1 To 5
            If File.Exists(path) Then
                Return True
            Else
                GGDevice.TraceWithRequest(SelraLia.TraceLevel.Error, "UpdateInProcess: file <" & path & "> does not exist " & i & "/" & 5, Me)
                Thread.Sleep(50)
            End If
        Next
        Return False
    End Function

    Public Function WaitUntilBeginningTreatingRequest(Optional ByRef TimeOut As Short = 10) As Boolean
        WaitUntilBeginningTreatingRequest = GGlobal.MRequest.WaitUntilBeginningTreatingRequest(Me, TimeOut)
    End Function

    Public Sub DeleteAllRMoreInfos()
        RMoreInfos = New List(Of GRMoreInfo)
    End Sub

    Public Sub DeleteAllRTicketsCodes()
        RTicketsCodes = New GCollectionGRTicketCode
    End Sub

    ''' <summary>
    ''' Keeps the first entry per code. A code already present, compared ignoring case and company,
    ''' is neither added again nor updated.
    ''' </summary>
    Public Sub AddMoreInfo(ByVal companyCode As String, ByVal code As String, ByVal value As String)
        For Each MoreInfo As GRMoreInfo In RMoreInfos
            If MoreInfo.Code IsNot Nothing AndAlso MoreInfo.Code.Equals(code, StringComparison.OrdinalIgnoreCase) Then
                Return
            End If
        Next

        RMoreInfos.Add(New GRMoreInfo(companyCode, code, value))
    End Sub

    ''COLLECTIONS
    Public RTicketsCodes As GCollectionGRTicketCode
    Public RFields As GCollectionGRField
    Public RBackGrounds As GCollectionGRBackground
    Public RMoreInfos As List(Of GRMoreInfo)
    Public RRentals As GCollectionGRRental
    Public RRecycledKeycards As GCollectionString

    'Permissions & keycards for rental (source data)
    Public PermissionsRawData As Byte()
    Public RFDataCarrier As RFDataCarrier

    ''' <summary>
    ''' Defaults: one copy, a one-item batch (1 of 1), valid from now to now, printer codes 0, empty
    ''' collections.
    ''' </summary>
    Sub New()
        CompanyCode.Value = ""
        Code.Value = ""
        CashDeskCode.Value = ""
        CashDeskModelCode.Value = ""
        UserCode.Value = ""
        LocalPrinterCode = 0
        DistantPrinterCode = 0
        PrintingFormatCode.Value = ""
        Quantity = 1
        NumberOfPrinted = 0
        TicketCode.Value = ""
        RequestType = ERequestType.ERTPrint
        StartValidityDate.Value = Now
        StopValidityDate.Value = Now
        SerialNumber.Value = ""
        ContractCustomerCode.Value = ""
        PriceGroupCode.Value = ""
        BatchNumOrder = 1
        BatchQuantity = 1

        SerialNumberToCheck.Value = ""

        MainTicketCode.Value = ""

        ResetCollections()
    End Sub

    ''' <summary>
    ''' Each collection is replaced by a new empty one. Other references to the old collections
    ''' still see the old items.
    ''' </summary>
    Public Sub ResetCollections()
        RFields = New GCollectionGRField
        RBackGrounds = New GCollectionGRBackground
        RMoreInfos = New List(Of GRMoreInfo)
        RRentals = New GCollectionGRRental
        RRecycledKeycards = New GCollectionString
        RTicketsCodes = New GCollectionGRTicketCode
    End Sub
End Class
