' Translates device-layer failures into a request status code plus optional detail text for
' GRequest objects. Each constructor picks one GDeclaration.ERequestStatus value from its input,
' either an exception (by its type and error code) or a CO_ERROR number, and keeps a message only
' where the code alone would lose detail. The shared Update methods build a value and copy Code
' and Info into a request. ToString joins the status text from GDevI.GetStatus with the info.
Option Explicit On 

Imports TorvoZo.Devices
Imports TorvoZo.Communications
Imports GKDLibCS
Imports GDevice

''' <summary>
''' Both fields are set only in constructors. A default-initialized instance has _info Nothing,
''' which ToString tolerates through IsNullOrEmpty.
''' </summary>
Public Structure DevStatusAndInfo

    Private _code As GDeclaration.ERequestStatus
    Private _info As String

    Public ReadOnly Property Info As String
        Get
            Return _info
        End Get
    End Property

    Public ReadOnly Property Code As GDeclaration.ERequestStatus
        Get
            Return _code
        End Get
    End Property

    ''' <summary>
    ''' Status without detail: Info returns an empty string, so ToString shows only the status text.
    ''' </summary>
    Public Sub New(ByVal code As GDeclaration.ERequestStatus)
        _code = code
        _info = String.Empty
    End Sub

    Public Sub New(ByVal code As GDeclaration.ERequestStatus, ByVal info As String)
        _code = code
        _info = info
    End Sub

    ''' <summary>
    ''' Dispatches on the runtime exception type. A Nothing argument fails every TypeOf test and
    ''' reaches exception.Message, which throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal exception As Exception)
        ' Preset so that mapped cases without a message leave Info empty rather than Nothing.
        _info = String.Empty
        If TypeOf exception Is CommunicationException Then
            Dim ex = CType(exception, CommunicationException)
            _code = GDeclaration.ERequestStatus.GDevStateNoConnection
            _info = ex.Message
        ElseIf TypeOf exception Is DeviceException Then
            Dim ex = TryCast(exception, DeviceException)
            ' Only InvalidDevicePort, InvalidNumber and unlisted codes keep ex.Message; the other
            ' listed codes rely on the status code alone.
            Select Case ex.Error
                Case DeviceErrorCode.DeviceNotFound
                    _code = GDeclaration.ERequestStatus.GDevStateDevFailure
                Case DeviceErrorCode.InvalidDevicePort, DeviceErrorCode.InvalidNumber
                    _code = GDeclaration.ERequestStatus.GDevStateErrorCommDriver
                    _info = ex.Message
                Case DeviceErrorCode.SessionTimeOut
                    _code = GDeclaration.ERequestStatus.GDevStateDevTimeout
                Case DeviceErrorCode.InputTimeOut
                    _code = GDeclaration.ERequestStatus.GDevStateDevNoData
                Case DeviceErrorCode.PrintNoPaper
                    _code = GDeclaration.ERequestStatus.GDevStatePrinterFailure
                Case DeviceErrorCode.ReadOnly
                    _code = GDeclaration.ERequestStatus.GDevStateCommunicationError
                Case DeviceErrorCode.DeviceUnknownData
                    _code = GDeclaration.ERequestStatus.GDevStateReaderFailure
                Case DeviceErrorCode.InvalidDevice
                    _code = GDeclaration.ERequestStatus.NotConnectedToGSDKeyD
                Case Else
                    _code = GDeclaration.ERequestStatus.GDevStateError
                    _info = ex.Message
            End Select
        ElseIf TypeOf exception Is BLLException Then
            Dim ex = CType(exception, BLLException)
            ' As with DeviceException, only unlisted BllError values keep the message;
            ' NoCardAvailable, for example, yields GDevStateMoveCardToCardReader with empty Info.
            Select Case ex.BllError
                Case BLLError.ReaderNotConnected
                    _code = GDeclaration.ERequestStatus.GDevStateWaitingForFirstStatus
                Case BLLError.NoCardAvailable
                    _code = GDeclaration.ERequestStatus.GDevStateMoveCardToCardReader
                Case BLLError.StackerStackFull
                    _code = GDeclaration.ERequestStatus.GDevFatalError
                Case BLLError.InvalidSetParameter
                    _code = GDeclaration.ERequestStatus.GDevStateWrongParameter
                Case BLLError.AlreadyInitialized
                    _code = GDeclaration.ERequestStatus.GDevUnknownFirmwareVersion
                Case BLLError.ReaderInvalidCard
                    _code = GDeclaration.ERequestStatus.GDevStateInvalidSupportCard
                Case BLLError.ReaderTearOffSocket
                    _code = GDeclaration.ERequestStatus.GDevStateShutTerXx
                Case Else
                    _code = GDeclaration.ERequestStatus.GDevStateError
                    _info = ex.Message
            End Select
        Else
            ' Any other exception type becomes the generic GDevStateError with its message as
            ' detail.
            _code = GDeclaration.ERequestStatus.GDevStateError
            _info = exception.Message
        End If
    End Sub

    Public Sub New(ByVal nError As CO_ERROR)
        _info = String.Empty
        ' NO_ERR maps to ERSSuccess, so this constructor reports success as well as failure.
        Select Case nError
            Case CO_ERROR.RD_DATA_INVALID
                _code = GDeclaration.ERequestStatus.GDevStateDevNoData
            Case CO_ERROR.DEV_FAILED, CO_ERROR.INITCOM_FAILED, CO_ERROR.INIT_FAILED, CO_ERROR.COMM_ERROR
                _code = GDeclaration.ERequestStatus.GDevStatePrinterFailure
            Case CO_ERROR.INIT_TIMEOUT, CO_ERROR.INIT_TIMEOUT, CO_ERROR.RD_COMM_TIMEOUT, CO_ERROR.DEV_TIMEOUT
                _code = GDeclaration.ERequestStatus.GDevStateCommunicationError
            Case CO_ERROR.GKD_SCD_NODEVICE
                _code = GDeclaration.ERequestStatus.GDevStateNoDevice
            Case CO_ERROR.NO_ERR
                _code = GDeclaration.ERequestStatus.ERSSuccess
            Case CO_ERROR.GKD_SCD_BADPARAM, CO_ERROR.GKD_SCD_BADCMD
                _code = GDeclaration.ERequestStatus.GDevStateInvalidCommand
            Case Else
                _code = GDeclaration.ERequestStatus.GDevStateError
                ' Unmapped codes keep both enum name and number; a member FOO with value 17 gives
                ' "FOO (17)", and an undefined value gives "17 (17)" because Enum.ToString falls
                ' back to the number.
                _info = nError.ToString + " (" + CInt(nError).ToString + ")"
        End Select
    End Sub

    Public Overrides Function ToString() As String
        ' For code C with info "port busy" the result is GetStatus(C) followed by " - port busy";
        ' with empty or Nothing info it is GetStatus(C) alone.
        Dim retString = GDevI.GetStatus(_code)
        If Not String.IsNullOrEmpty(_info) Then
            retString += " - " + _info
        End If

        Return retString
    End Function

    Public Shared Sub UpdateRequestWithException(ByVal request As GRequest,
                                                 ByVal ex As Exception)
        ' Both request fields are overwritten on every call, so StatusText is cleared to an empty
        ' string whenever the mapping drops the message.
        Dim status = New DevStatusAndInfo(ex)
        request.Status = status.Code
        request.StatusText = status.Info
    End Sub

    Public Shared Sub UpdateRequestWithCoder370Error(ByVal request As GRequest,
                                                     ByVal nError As CO_ERROR)
        ' Same copy as UpdateRequestWithException, driven by the CO_ERROR mapping; NO_ERR sets the
        ' request to ERSSuccess.
        Dim status = New DevStatusAndInfo(nError)
        request.Status = status.Code
        request.StatusText = status.Info
    End Sub

End Structure
