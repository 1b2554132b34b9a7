Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' One HS2 session: the request parts are collected, then Send writes them as one
''' &lt;StartSession&gt; document to the server, closes the sending side and reads the
''' &lt;Answer&gt; document until the server closes the connection.
''' </summary>
Public Class GRequest
    Private ReadOnly m_Doc As New XmlDocument
    Private ReadOnly m_Session As XmlElement
    Public Shared TimeOut As Integer = 20000

    Public Sub New(ByVal IssuerID As Integer, ByVal ReceiverID As Integer)
        m_Session = CType(m_Doc.AppendChild(m_Doc.CreateElement("StartSession")), XmlElement)
        m_Session.SetAttribute("v", "1.0")
        Dim user As XmlElement = AppendElement(m_Session, "UserData")
        user.SetAttribute("IssuerID", CStr(IssuerID))
        user.SetAttribute("SenderID", CStr(IssuerID))
        user.SetAttribute("ReceiverID", CStr(ReceiverID))
    End Sub

    ''' <summary>Sends an empty session with the configured ids: the server checks the issuer.</summary>
    Public Shared Function Test(ByVal Config As GConfig) As GResponseView
        Return New GRequest(Config.HS2IssuerID, Config.HS2ReceiverID).Send(Config)
    End Function

    Friend Sub AddIsAlive()
        AppendElement(m_Session, "IsAlive")
    End Sub

    Private Function AddCarrierElement(ByVal Name As String, ByVal Coding As EACHS2Coding, ByVal UTID As String) As XmlElement
        Dim e As XmlElement = AppendElement(m_Session, Name)
        e.SetAttribute("Coding", CInt(Coding).ToString())
        e.SetAttribute("UTID", UTID)
        Return e
    End Function

    Public Sub AddInquiryPermissions(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal Options As EACHS2InquiryOption, ByVal PermissionStatus As EACHS2InquiryPermissionStatus)
        Dim e As XmlElement = AddCarrierElement("Inquiry", Coding, UTID)
        e.SetAttribute("Type", EACHS2InquiryType.eInquiryPermission.ToString())
        e.SetAttribute("Options", CInt(Options).ToString())
        e.SetAttribute("PermissionStatus", PermissionStatus.ToString())
    End Sub

    ''' <summary>The passages of a carrier, optionally of one permission (UPId) within a period.</summary>
    Public Sub AddInquiryTransactions(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal Options As EACHS2InquiryOption, ByVal FromDate As GBasic.GBDate, ByVal ToDate As GBasic.GBDate, ByVal UPId As String)
        Dim e As XmlElement = AddCarrierElement("Inquiry", Coding, UTID)
        e.SetAttribute("Type", EACHS2InquiryType.eInquiryTransaction.ToString())
        e.SetAttribute("Options", CInt(Options).ToString())
        WriteDate(e, "From", FromDate)
        WriteDate(e, "To", ToDate)
        If Not String.IsNullOrEmpty(UPId) Then e.SetAttribute("UPID", UPId)
    End Sub

    Public Sub AddInquiryCounter(ByVal Options As EACHS2InquiryOption)
        AppendElement(m_Session, "InquiryCounter").SetAttribute("Options", CInt(Options).ToString())
    End Sub

    Public Sub AddWhitelistRecord(ByVal Record As GWhiteListRecord)
        Record.Write(m_Session)
    End Sub

    ''' <summary>Blocks a carrier, or one of its permissions when UPId is given.</summary>
    Public Sub AddBlock(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal Reason As EACHS2BlockingReason, ByVal Message As String, ByVal StartDate As Date, ByVal EndDate As Date)
        Dim e As XmlElement = AddCarrierElement("Block", Coding, UTID)
        If Not String.IsNullOrEmpty(UPId) Then e.SetAttribute("UPID", UPId)
        e.SetAttribute("Reason", Reason.ToString())
        e.SetAttribute("Message", If(Message, ""))
        WriteDate(e, "From", New GBasic.GBDate(StartDate))
        WriteDate(e, "To", New GBasic.GBDate(EndDate))
    End Sub

    Public Sub AddUnblock(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String)
        Dim e As XmlElement = AddCarrierElement("Unblock", Coding, UTID)
        If Not String.IsNullOrEmpty(UPId) Then e.SetAttribute("UPID", UPId)
    End Sub

    ''' <summary>Ends a permission at EndDate.</summary>
    Public Sub AddCancel(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal EndDate As Date)
        Dim e As XmlElement = AddCarrierElement("Cancel", Coding, UTID)
        e.SetAttribute("UPID", UPId)
        WriteDate(e, "To", New GBasic.GBDate(EndDate))
    End Sub

    ''' <summary>Removes every permission of a carrier.</summary>
    Public Sub AddRecycle(ByVal Coding As EACHS2Coding, ByVal UTID As String)
        AddCarrierElement("Recycle", Coding, UTID)
    End Sub

    Public Function Send(ByVal Config As GConfig) As GResponseView
        AppendElement(m_Session, "EndSession")
        Dim resp As New GResponseView
        resp.StrSend = m_Doc.OuterXml
        Try
            Using client As New TcpClient
                client.ReceiveTimeout = TimeOut
                client.SendTimeout = TimeOut
                client.Connect(Config.HS2ServerName.Value, Config.HS2ServerPort)
                Dim stream As NetworkStream = client.GetStream()
                Dim data() As Byte = Encoding.UTF8.GetBytes(resp.StrSend)
                stream.Write(data, 0, data.Length)
                client.Client.Shutdown(SocketShutdown.Send)
                Using reader As New StreamReader(stream, Encoding.UTF8)
                    resp.StrResponse = reader.ReadToEnd()
                End Using
            End Using
        Catch ex As Exception
            If TypeOf ex Is SocketException Then resp.SocketErrorCode = CType(ex, SocketException).ErrorCode
            resp.SetError(GResponseView.StatusEnum.eErrorCommunication, "HS2 server " & Config.HS2ServerName.Value & ":" & Config.HS2ServerPort & " not reached", ex.Message)
            Return resp
        End Try
        resp.ReadAnswer()
        Return resp
    End Function
End Class

''' <summary>The outcome of a Send: status, texts sent and received, and the answer model.</summary>
Public Class GResponseView

    ''' <summary>The Status attribute of the answer: 0 OK, 1 OK with errors in some parts, 2 unknown
    ''' issuer, 3 the server could not store the request.</summary>
    Public Enum StatusEnum
        eOk = 0
        eOkWithError = 1
        HS2_ISSUERID_ERROR = 2
        HS2_WRITEERROR = 3
        eErrorCommunication = 10
        eErrorAnswer = 11
    End Enum

    Public Status As StatusEnum = StatusEnum.eOk
    Public StrSend As String = ""
    Public StrResponse As String = ""
    Public HSHAnswer As GHSHData
    ''' <summary>The Winsock code (e.g. 10061 refused) when the server was not reached over the socket.</summary>
    Public SocketErrorCode As Integer
    Public GBError As New GBasic.GError

    Friend Sub SetError(ByVal Status As StatusEnum, ByVal Message As String, ByVal Info As String)
        Me.Status = Status
        GBError.InitWithString(Message, GBasic.GDeclaration.EErrorLevel.ELError, "GRequest", "Send", Info)
    End Sub

    Friend Sub ReadAnswer()
        Dim doc As New XmlDocument
        Try
            doc.LoadXml(StrResponse)
        Catch ex As XmlException
            SetError(StatusEnum.eErrorAnswer, "Invalid HS2 answer", ex.Message)
            Return
        End Try
        Dim answer As XmlElement = doc.DocumentElement
        Status = CType(CInt(answer.GetAttribute("Status")), StatusEnum)
        If Status <> StatusEnum.eOk Then
            SetError(Status, answer.GetAttribute("Error"), "")
        End If
        HSHAnswer = New GHSHData(answer)
    End Sub
End Class
