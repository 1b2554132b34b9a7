' A Windows Forms test harness that talks to a handshake server over a socket, reads RF data
' carriers through a selectable coding unit, and shows the results as text and as rendered XML.
' One shared GConfig object is loaded from an ini file at startup, shown in the controls, and
' rebuilt from the controls by GetHs2Config before every request, so edits on screen take effect
' on the next click. Reading a carrier fills the serial-number and chip-id boxes, and
' GetCodingAndUTID turns those boxes into the coding and UTID used by the permission and
' transaction inquiries. Selecting a device radio button disconnects the current unit and connects
' the new one, and closing the form disconnects it.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Reflection
Imports GKDLibCS
Imports GDevice.GDeclaration
Imports GHandShake
Imports GHandShake.GGlobal
Imports GBasic



Public Class frmMain
    ''' <summary>
    ''' STAThread is required because Windows Forms controls such as WebBrowser and OpenFileDialog
    ''' depend on a single-threaded COM apartment; the default form instance runs the message loop.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(My.Forms.frmMain)
    End Sub

    ''' <summary>
    ''' When True, the serial-number box holds a serial number that already carries its check digit,
    ''' the chip-id box is hidden, and coding and UTID are both derived from that one text. When
    ''' False, the chip id is typed or read separately and the serial number is used unchanged as
    ''' the UTID.
    ''' </summary>
    Private bUTIDWithChipIdAndCheckDigit As Boolean = True
    Dim bFormLoaded As Boolean
    Dim timeInfo As Date
    ''' <summary>
    ''' Current coding unit. It is Nothing until Connect runs and again after Disconnect, and
    ''' cmdReadKC_Click refuses to read while it is Nothing.
    ''' </summary>
    Dim _kd As GKDLibCS.BLLDevice
    Dim _datacarrier As GKDLibCS.RFDataCarrier
    ''' <summary>
    ''' A single instance shared by every request: GetHs2Config overwrites its fields from the
    ''' controls and returns this same object rather than a copy.
    ''' </summary>
    Dim MyHSConfig As New GHandShake.GConfig

#Region "time measurements"
    Private Sub SetTimeInfo()
        timeInfo = Now
    End Sub
    ''' <summary>
    ''' Shows the elapsed milliseconds since the last SetTimeInfo; for example, SetTimeInfo at
    ''' 10:00:00.000 and a call at 10:00:01.250 prints 1250.
    ''' </summary>
    Private Sub DisplayTimeInfo(ByVal msg As String)
        Me.Display(CStr(Now) + " " + CStr(Now.Subtract(timeInfo).TotalMilliseconds) + " " + msg)
    End Sub

#End Region

#Region "Display"

    Public Sub Display(ByVal msg As String)
        Me.DisplayNoCr(msg + ControlChars.CrLf)
    End Sub
    Public Sub DisplayNoCr(ByVal msg As String)
        With Me.txtDisplay
            ' Putting the caret at the end and assigning SelectedText inserts at that point, so
            ' the message is appended without replacing the existing text.
            .SelectionStart = .Text.Length()
            .SelectedText = msg
        End With
    End Sub
    Public Sub Display()
        Me.Display("")
    End Sub
    ''' <summary>
    ''' The params array is passed to String.Format, so every placeholder index in format must have
    ''' a matching argument.
    ''' </summary>
    Public Sub Display(ByVal format As String, ByVal ParamArray params() As Object)
        Me.Display(String.Format(format, params))
    End Sub
    Public Sub ClearDisplay()
        Me.txtDisplay.ResetText()
    End Sub

    ''' <summary>
    ''' The .xml suffix is appended to the temporary name so that the browser control treats the
    ''' file as XML and renders it as a tree. Each call writes a new file.
    ''' </summary>
    Public Sub DisplayInWebBrowser(ByVal xmldata As String)
        Dim tempfilename As String = Path.GetTempFileName & ".xml"
        File.WriteAllText(tempfilename, xmldata)
        WebBrowser1.Navigate(tempfilename)
    End Sub
    ''' <summary>
    ''' Navigates to an empty XML file so the browser no longer shows the previous response.
    ''' </summary>
    Public Sub ClearBrowser()
        DisplayInWebBrowser(String.Empty)
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Me.ClearDisplay()
        ClearBrowser()
    End Sub

#End Region

#Region "Test"

    Private Sub cmdTestComm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestComm.Click
        TestComm()
    End Sub
    ''' <summary>
    ''' GRequest.Test uses the configuration currently entered in the form; any status other than
    ''' eOk is reported through DisplayErrorResponse.
    ''' </summary>
    Private Sub TestComm()
        Dim Config As GHandShake.GConfig
        Dim Resp As GResponseView

        Config = Me.GetHs2Config()
        Resp = GRequest.Test(Config) ' serve per testare la comunicazione 
        If Resp.Status = GResponseView.StatusEnum.eOk Then
            Me.Display("Communication  OK")
        Else
            DisplayErrorResponse(Resp)
        End If
    End Sub

    Private Sub cmdIsAlive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIsAlive.Click
        Dim Config As GHandShake.GConfig
        Dim Resp As GResponseView

        Config = Me.GetHs2Config()
        ' Only the host and port are needed here; issuer and receiver IDs are not used.
        Resp = GHandShake.GGlobal.IsAlive(Config.HS2ServerName.Value, Config.HS2ServerPort)
        If Resp.Status = GResponseView.StatusEnum.eOk Then
            Me.Display("IsAlive : OK")
        Else
            DisplayErrorResponse(Resp)
        End If
    End Sub

    ''' <summary>
    ''' Joins the message, info and system parts of the error into a single line.
    ''' </summary>
    Private Sub DisplayErrorResponse(ByVal resp As GResponseView)
        Me.Display(resp.GBError.message.Message + " " + resp.GBError.Info + " " + resp.GBError.System)
    End Sub

#End Region


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim field As FieldInfo
        Dim permissionstatus As EACHS2InquiryPermissionStatus

        bFormLoaded = True
        ' Close does not leave this method, so the remaining setup still runs after a failed
        ' InitGlobal.
        If Not GGlobal.InitGlobal Then
            Close()
        End If

        ' The defaults are an empty host and port 5200. Issuer and receiver start at 1 until they
        ' are changed in the form.
        Dim ini As New GBasic.GConfig(GGlobal.GB.GPath & "\Ini\TestHandshake.ini")
        ini.ReadString("HS2Server", "Host", "", MyHSConfig.HS2ServerName.Value)
        ini.ReadLong("HS2Server", "Port", 5200, MyHSConfig.HS2ServerPort)
        MyHSConfig.HS2IssuerID = 1
        MyHSConfig.HS2ReceiverID = 1

        ' Enum members are public literal fields, so the IsLiteral test keeps only the constants
        ' and skips the enum's instance value field; items are added in declaration order, and
        ' selecting index 0 needs at least one member.
        For Each field In GetType(EACHS2InquiryPermissionStatus).GetFields
            If field.IsLiteral Then
                permissionstatus = CType(field.GetValue(Nothing), EACHS2InquiryPermissionStatus)
                cboPermissionStatus.Items.Add(permissionstatus)
            End If
        Next
        cboPermissionStatus.SelectedIndex = 0

        DisplayHSConfig()
        ' Matches the controls to the UTID mode: in check-digit mode the chip id is hidden;
        ' otherwise the box is relabelled as a plain serial number.
        If bUTIDWithChipIdAndCheckDigit Then
            txtChipId.Visible = False
            lblChipId.Visible = False
        Else
            lblSerialNumber.Text = "Serial Number:"
        End If

    End Sub

    ''' <summary>
    ''' Sends the chosen file's text to the server exactly as written, with no validation. The reply
    ''' is shown both as raw text and in the browser.
    ''' </summary>
    Private Sub cmdSendRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSendRequest.Click
        Dim openFileDialog As New OpenFileDialog()
        Dim cfg As GHandShake.GConfig
        Dim Err As GError
        Dim socket As GSocket

        'file : test.xml
        'content:
        '   <StartSession v="1.0">
        '       <UserData IssuerID="100" SenderID="1000" ReceiverID="1000" TerminalID="10" AgencyID="1" ShiftID="1234"/>
        '       <CheckIn DeviceID="1000" CheckInServer="0"/>
        '       <GetUserInfo/>
        '       <CheckOut DeviceID="1000"/>
        '       <EndSession/>
        '   </StartSession>

        Dim strSend As String = Nothing
        Dim strResponse As String = Nothing

        With openFileDialog
            If .ShowDialog() <> DialogResult.OK Then
                Return
            End If
            strSend = File.ReadAllText(.FileName)
        End With

        Me.Display("Send:" & ControlChars.CrLf &
                    strSend)

        cfg = Me.GetHs2Config()
        socket = New GSocket
        Err = New GError

        ' The Using block restores the cursor when it ends, including on the early Return after a
        ' failed send.
        Using New WaitCursor(Me)
            ' 20000 is passed as the timeout argument; when the call fails, the global error text
            ' is shown and not the local Err object.
            If Not socket.SendAndReceive(cfg.HS2ServerName.Value, cfg.HS2ServerPort, strSend, strResponse, Err, 20000) Then
                Me.Display(GGlobal.GB.Error.ToString)
                Return
            End If
            Me.Display(ControlChars.CrLf & "Receive:" & ControlChars.CrLf &
                        strResponse)
            DisplayInWebBrowser(strResponse)
        End Using
    End Sub


    ''' <summary>
    ''' Reads one carrier through the connected unit. The boxes are cleared and Refresh is called so
    ''' they repaint empty before the blocking read starts.
    ''' </summary>
    Private Sub cmdReadKC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReadKC.Click
        If _kd Is Nothing Then
            MsgBox("Please, Select a coding unit!")
            Return
        End If

        Using New WaitCursor(Me)
            txtSerialNumber.Text = ""
            txtChipId.Text = ""
            Refresh()
            Dim kind As ReadingUnit = ReadingUnit.Coder
            ' The Duo radio button reads through the Duo unit; every other selection reads through
            ' the coder.
            If optKDDuo.Checked Then
                kind = ReadingUnit.Duo
            End If
            Try
                _datacarrier = _kd.ReadDataCarrier(kind)
            Catch ex As Exception
                Me.Display("Read error: " & ex.Message)
                Return
            End Try

            Dim descr As RFDataCarrierDescriptor = _datacarrier.Descriptor()
            If bUTIDWithChipIdAndCheckDigit Then
                ' In check-digit mode the displayed serial is built from the chip type and raw
                ' serial; the chip id is still written to its box even when that box is hidden.
                txtSerialNumber.Text = GDevice.GGDevice.MakeSerialNumberWithCheckDigit(CType(descr.ChipId, EChipType), descr.SerialNumber.ToString)
            Else
                txtSerialNumber.Text = descr.SerialNumber.ToString
            End If
            txtChipId.Text = descr.ChipId.ToString
        End Using
    End Sub

    Private Sub cmdGetPermissions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetPermissions.Click
        Dim uid As CodingAndUTID = Me.GetCodingAndUTID()

        Me.Display("GetAllPermissions for {0} (coding={1})", uid.UTID, uid.Coding)

        ' get the status for the card in reason of the Coding unit ...
        Me.DisplayAllPermissions(uid)
    End Sub

    ''' <summary>
    ''' Converts the text boxes into the pair used by the inquiries; the result depends only on the
    ''' current box contents and the mode flag.
    ''' </summary>
    Private Function GetCodingAndUTID() As CodingAndUTID
        Dim codingFromType As GHandShake.GGlobal.EACHS2Coding
        Dim UTID As String

        If bUTIDWithChipIdAndCheckDigit Then
            codingFromType = GHandShake.GGlobal.MakeCoding(Me.txtSerialNumber.Text)
            UTID = GHandShake.GGlobal.MakeUTID(Me.txtSerialNumber.Text)
        Else
            Dim chipId As Integer = -1
            ' TryParse writes 0 into chipId when the text is not a number, so an empty or invalid
            ' box yields chip type 0, not -1.
            Integer.TryParse(Me.txtChipId.Text, chipId)
            codingFromType = GHandShake.GGlobal.MakeCoding(CType(chipId, EChipType))
            UTID = Me.txtSerialNumber.Text
        End If
        Return New CodingAndUTID(codingFromType, UTID)
    End Function

    ''' <summary>
    ''' Sends a permission inquiry with the A/B counter option and the status selected in the combo
    ''' box. It returns True only when the response is eOk and contains at least one ticket, and it
    ''' lists the permissions of the first ticket only.
    ''' </summary>
    Public Function DisplayAllPermissions(ByVal cid As CodingAndUTID) As Boolean
        Dim xauth As GInquiry
        Dim xauthTicket As GTicket
        Dim config As GHandShake.GConfig
        Dim xauthPerm As GPermission

        config = Me.GetHs2Config()

        ' create a new GHandShake request to get the permission of the device      
        Dim xmlReq As New GRequest(config.HS2IssuerID, config.HS2ReceiverID)

        ' get the status for the card in reason of the Coding unit ...
        Dim permissionstatus As EACHS2InquiryPermissionStatus
        permissionstatus = CType(Me.cboPermissionStatus.SelectedItem, EACHS2InquiryPermissionStatus)
        xmlReq.AddInquiryPermissions(cid.Coding, cid.UTID, EACHS2InquiryOption.eWithABCounter, permissionstatus)
        Dim resp As GResponseView = xmlReq.Send(config)
        ' eOkWithError still shows the raw response in the browser, but the status test below then
        ' rejects it, because only eOk proceeds to parsing.
        If resp.Status = GResponseView.StatusEnum.eOk Or
            resp.Status = GResponseView.StatusEnum.eOkWithError Then
            Me.DisplayInWebBrowser(resp.StrResponse)
        End If
        If resp.Status <> GResponseView.StatusEnum.eOk Then
            Me.Display("Error: XMLRequest.Send failed status={0}", resp.Status)
            Return False
        End If

        If resp.HSHAnswer Is Nothing Then
            Me.Display("Error: AnswerHSHData Is Nothing")
            Return False
        End If

        xauth = resp.HSHAnswer.GetInquiry(EACHS2InquiryType.eInquiryPermission)
        If xauth Is Nothing Then
            Me.Display("Error: CurrentInquiryPermissions Is Nothing")
            Return False
        End If
        xauthTicket = xauth.GetFirstTicket
        If xauthTicket Is Nothing Then
            Me.Display("No permissions found !")
            Return False
        End If

        Me.Display("   NumberOfPermission: {0}", xauthTicket.GetNumberOfPermission())

        xauthPerm = xauthTicket.GetFirstPermission
        Dim ticketcode As String
        ' GetNextPermission advances an iterator inside the ticket and returns Nothing after the
        ' last permission, which ends the loop.
        Do While xauthPerm IsNot Nothing
            ticketcode = xauthPerm.GetG7TicketCode
            Me.Display("  UPID:{0,-20} TicketCode:{1} Id:{2,4} Blocked:{3}", xauthPerm.UPId, ticketcode, _
                                                                xauthPerm.GetG7TicketId, _
                                                                xauthPerm.IsBlocked)
            xauthPerm = xauthTicket.GetNextPermission()
        Loop
        Return True
    End Function

#Region "config & connect"

    ''' <summary>
    ''' Copies the configuration into the controls; a NumericUpDown throws if a value lies outside
    ''' its Minimum and Maximum.
    ''' </summary>
    Private Sub DisplayHSConfig()
        txtIpAddress.Text = MyHSConfig.HS2ServerName.Value
        updPort.Value = MyHSConfig.HS2ServerPort
        updIssuer.Value = MyHSConfig.HS2IssuerID
        updReceiver.Value = MyHSConfig.HS2ReceiverID
    End Sub
    ''' <summary>
    ''' Always forces socket transport and takes host, port, issuer and receiver from the controls;
    ''' the host is trimmed so stray spaces do not reach the connection.
    ''' </summary>
    Private Function GetHs2Config() As GHandShake.GConfig
        MyHSConfig.HS2TransmitType = EACHS2TransmitType.eTransmitBySocket
        MyHSConfig.HS2TransmitType = EACHS2TransmitType.eTransmitBySocket
        MyHSConfig.HS2ServerName.Value = txtIpAddress.Text.Trim
        MyHSConfig.HS2ServerPort = Convert.ToInt32(updPort.Value)
        MyHSConfig.HS2IssuerID = Convert.ToInt32(updIssuer.Value)
        MyHSConfig.HS2ReceiverID = Convert.ToInt32(updReceiver.Value)
        Return MyHSConfig
    End Function

    ''' <summary>
    ''' CheckedChanged fires on both the button being cleared and the button being set, so the
    ''' Checked test reconnects only once per switch. Disconnecting first releases the previous
    ''' unit's port before the new one opens it.
    ''' </summary>
    Private Sub optCo370TX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optKDDuo.CheckedChanged, optCoUnlimited.CheckedChanged, optCo370TX.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)
        If rb Is Nothing Then
            Return
        End If

        If rb.Checked Then
            Using New WaitCursor(Me)
                Disconnect()
                Connect()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' The Unlimited option wraps a connected Co460Device, 370TX uses the RS422_1 port with a rate
    ''' argument of 0, and the remaining option (Duo) uses COM1 at 19200. Exceptions from the
    ''' connect calls are not caught here.
    ''' </summary>
    Private Sub Connect()
        If optCoUnlimited.Checked Then
            Dim co As New Co460Device
            co.ConnectCo460()
            _kd = New BLLCo460(co.co460)
        ElseIf optCo370TX.Checked Then
            Dim kd = New BLLKDLib(KDLibPort.RS422_1, 0)
            kd.Connect()
            _kd = kd
        Else
            Dim kd = New BLLKDLib(KDLibPort.COM1, 19200)
            kd.Connect()
            _kd = kd
        End If
        Me.Display("{0} connected", _kd)
        Try
            ' An EnableChips failure is only reported; _kd stays assigned, so reads are still
            ' attempted afterwards.
            _kd.EnableChips()
        Catch ex As Exception
            MsgBox("Error EnableChips: " & ex.ToString)
        End Try
    End Sub
    Private Sub Disconnect()
        If _kd Is Nothing Then
            Return
        End If

        ' For the Co460 wrapper, the inner device is disconnected and disposed before the wrapper
        ' itself is disposed.
        If (TypeOf (_kd) Is BLLCo460) Then
            Dim co = CType(_kd, BLLCo460).Co460
            co.Disconnect()
            CType(co, TorvoZo.Devices.BaseDevice).Dispose()
        End If
        _kd.Dispose()
        ' Clearing the field makes later read clicks ask for a unit and lets a repeated Disconnect
        ' return immediately.
        _kd = Nothing
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Disconnect()
    End Sub

#End Region

    ''' <summary>
    ''' Sends a transaction inquiry whose options are combined bit flags. The standard mode adds
    ''' time-of-day with deltas and the A/B counter, and unchecking the detail box adds the three
    ''' skip flags. The last three arguments are passed as Nothing.
    ''' </summary>
    Private Sub cmdInquiryTransaction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInquiryTransaction.Click
        Dim config As GHandShake.GConfig

        config = Me.GetHs2Config()
        Dim xmlReq As New GRequest(config.HS2IssuerID, config.HS2ReceiverID)

        Dim uid As CodingAndUTID = Me.GetCodingAndUTID()

        Dim options As GHandShake.GGlobal.EACHS2InquiryOption
        ' Standard mode : 
        options = GHandShake.GGlobal.EACHS2InquiryOption.eTODWithDeltas Or
                    GHandShake.GGlobal.EACHS2InquiryOption.eWithABCounter
        If Not chkInquiryTransactionWithDetail.Checked Then
            options = options Or
              GHandShake.GGlobal.EACHS2InquiryOption.eSkipGoodTransactions_ Or
                        GHandShake.GGlobal.EACHS2InquiryOption.eSkipAccessPass_ Or
                        GHandShake.GGlobal.EACHS2InquiryOption.eSkipNotFoundTransaction
        End If
        If chkInquiryTransactionErroneous.Checked Then
            ' optionally erroneous transactions ...
            options = options Or GHandShake.GGlobal.EACHS2InquiryOption.eWithErroneousTxPresence
        End If
        xmlReq.AddInquiryTransactions(uid.Coding, uid.UTID, options, Nothing, Nothing, Nothing)

        Dim resp As GResponseView = xmlReq.Send(config)
        If resp.Status <> GResponseView.StatusEnum.eOk Then
            Me.Display("Error: XMLRequest.Send failed status={0}", resp.Status)
        Else
            Me.Display("InquiryTransaction for {0} (coding={1}) : SUCCESS", uid.UTID, uid.Coding)
        End If
        ' The response is shown in the browser whatever the status.
        Me.DisplayInWebBrowser(resp.StrResponse)
    End Sub

    ''' <summary>
    ''' Sends a counter inquiry whose only input is the option flags. The sent XML is displayed
    ''' before the status check, and the response reaches the browser only on eOk.
    ''' </summary>
    Private Sub cmdInquiryCounter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInquiryCounter.Click
        Dim config As GHandShake.GConfig

        config = Me.GetHs2Config()
        Dim xmlReq As New GRequest(config.HS2IssuerID, config.HS2ReceiverID)

        Dim uid As CodingAndUTID = Me.GetCodingAndUTID()

        Dim options As GHandShake.GGlobal.EACHS2InquiryOption
        ' Standard mode : 
        options = GHandShake.GGlobal.EACHS2InquiryOption.eWithABCounter
        If chkWithUserCounter.Checked Then
            options = options Or GHandShake.GGlobal.EACHS2InquiryOption.eWithUserCounter
        End If

        xmlReq.AddInquiryCounter(options)

        Dim resp As GResponseView = xmlReq.Send(config)
        Me.Display("InquiryCounter:" & vbCrLf & resp.StrSend)
        If resp.Status <> GResponseView.StatusEnum.eOk Then
            Me.Display("Error: XMLRequest.Send failed status={0}", resp.Status)
            Return
        End If
        Me.DisplayInWebBrowser(resp.StrResponse)
    End Sub

End Class
