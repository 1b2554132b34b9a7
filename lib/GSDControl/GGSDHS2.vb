Imports System.IO

''' <summary>
''' The Handshake-2 settings of a company: section [HS2-company] of GSDControl.ini (HS2CompanyID,
''' ServerName, ServerPort, IssuerID, ReceiverID, DayChange as hh:mm).
''' </summary>
Public Class GACHS2G7Config
    Public HS2CompanyID As Integer
    Public HS2Config As New GHandShake.GConfig
    Public DayChange As New GBasic.GBDate
End Class

''' <summary>
''' The G7 values that the HS2 server knows, by category (Product, Price_Group, B2B_Customer,
''' Additional_Attribute, ...): section [HS2G7Data-company] of GSDControl.ini, one line
''' "category=code1,code2" each; "*" stands for every value.
''' </summary>
Public Class GACHS2G7Data
    Public G7CompanyCode As New GBasic.GBString
    Public G7Category As New GBasic.GBString
    Public G7Code As New GBasic.GBString

    Private Shared Function ReadCodes(ByVal CompanyCode As String, ByVal Category As String) As String()
        Dim value As String = ""
        GGSDControl.OpenConfig().ReadString("HS2G7Data-" & CompanyCode, Category, "", value)
        If value = "" Then Return New String() {}
        Return Array.ConvertAll(value.Split(","c), Function(c) c.Trim())
    End Function

    ''' <summary>The keys of a section (GConfig.ReadSection gives its values only).</summary>
    Private Shared Function SectionKeys(ByVal Section As String) As List(Of String)
        Dim keys As New List(Of String)
        Dim fileName As String = GGSDControl.OpenConfig().FileName
        If Not File.Exists(fileName) Then Return keys
        Dim inSection As Boolean
        For Each line As String In File.ReadAllLines(fileName)
            Dim t As String = line.Trim()
            If t.StartsWith("[") Then
                inSection = String.Equals(t, "[" & Section & "]", StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso t.IndexOf("="c) > 0 AndAlso Not t.StartsWith(";") Then
                keys.Add(t.Substring(0, t.IndexOf("="c)).Trim())
            End If
        Next
        Return keys
    End Function

    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Category As String, ByVal Code As String) As Boolean
        If Array.IndexOf(ReadCodes(CompanyCode.Value, Category), Code) < 0 Then Return False
        G7CompanyCode.Value = CompanyCode.Value
        G7Category.Value = Category
        G7Code.Value = Code
        Return True
    End Function

    ''' <summary>The values of a category, or of every category that starts with it and a "-"
    ''' (Additional_Attribute gives Additional_Attribute-X too). False when there is none.</summary>
    Public Shared Function FindAllData(ByVal CompanyCode As GBasic.GBString, ByVal Category As String, ByRef List As List(Of GACHS2G7Data)) As Boolean
        List = New List(Of GACHS2G7Data)
        For Each key As String In SectionKeys("HS2G7Data-" & CompanyCode.Value)
            If key <> Category AndAlso Not key.StartsWith(Category & "-") Then Continue For
            For Each code As String In ReadCodes(CompanyCode.Value, key)
                List.Add(New GACHS2G7Data With {.G7CompanyCode = New GBasic.GBString(CompanyCode.Value), .G7Category = New GBasic.GBString(key), .G7Code = New GBasic.GBString(code)})
            Next
        Next
        Return List.Count > 0
    End Function
End Class

''' <summary>
''' One HS2 session for a company, sent to the company's server. A whitelist record that does not
''' reach the server can be kept as pending (Send(True)), in GPath\HS2\Pending\company.
''' </summary>
Public Class GHS2Request
    Private ReadOnly m_CompanyCode As String
    Private ReadOnly m_Config As GACHS2G7Config
    Private ReadOnly m_Request As GRequest
    Private m_Response As GResponseView

    Public Sub New(ByVal CompanyCode As String)
        m_CompanyCode = CompanyCode
        m_Config = GGSDHS2.GetHandshakeConfig(CompanyCode)
        If m_Config Is Nothing Then
            m_Request = New GRequest(0, 0)
        Else
            m_Request = New GRequest(m_Config.HS2Config.HS2IssuerID, m_Config.HS2Config.HS2ReceiverID)
        End If
    End Sub

    Public Sub AddInquiryPermissions(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal Options As EACHS2InquiryOption, ByVal Status As EACHS2InquiryPermissionStatus)
        m_Request.AddInquiryPermissions(Coding, UTID, Options, Status)
    End Sub

    Public Sub AddInquiryTransactions(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal Options As EACHS2InquiryOption, ByVal FromDate As GBasic.GBDate, ByVal ToDate As GBasic.GBDate, ByVal UPId As String)
        m_Request.AddInquiryTransactions(Coding, UTID, Options, FromDate, ToDate, UPId)
    End Sub

    Public Sub AddInquiryCounter(ByVal Options As EACHS2InquiryOption)
        m_Request.AddInquiryCounter(Options)
    End Sub

    Public Sub AddWhitelistRecord(ByVal Record As GWhiteListRecord)
        m_Request.AddWhitelistRecord(Record)
    End Sub

    Public Sub AddBlock(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal Reason As EACHS2BlockingReason, ByVal Message As String, ByVal StartDate As Date, ByVal EndDate As Date)
        m_Request.AddBlock(Coding, UTID, UPId, Reason, Message, StartDate, EndDate)
    End Sub

    Public Sub AddUnblock(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String)
        m_Request.AddUnblock(Coding, UTID, UPId)
    End Sub

    Public Sub AddCancel(ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal EndDate As Date)
        m_Request.AddCancel(Coding, UTID, UPId, EndDate)
    End Sub

    Public Sub AddRecycle(ByVal Coding As EACHS2Coding, ByVal UTID As String)
        m_Request.AddRecycle(Coding, UTID)
    End Sub

    ''' <summary>True when the server answered OK.</summary>
    Public Function Send() As Boolean
        Return Send(False).Status = GResponseView.StatusEnum.eOk
    End Function

    Public Function Send(ByVal TimeOut As Integer) As Boolean
        Dim previous As Integer = GRequest.TimeOut
        GRequest.TimeOut = TimeOut
        Try
            Return Send()
        Finally
            GRequest.TimeOut = previous
        End Try
    End Function

    ''' <summary>The whole response; KeepIfNotSent keeps the session as pending when the server is not reached.</summary>
    Public Function Send(ByVal KeepIfNotSent As Boolean) As GResponseView
        If m_Config Is Nothing Then
            m_Response = New GResponseView With {.Status = GResponseView.StatusEnum.eErrorCommunication}
            m_Response.GBError.InitWithString("No HS2 configuration for company " & m_CompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GHS2Request", "Send")
        Else
            m_Response = m_Request.Send(m_Config.HS2Config)
            If KeepIfNotSent AndAlso m_Response.Status = GResponseView.StatusEnum.eErrorCommunication Then GHS2TaskRequest.Keep(m_CompanyCode, m_Response.StrSend)
        End If
        If m_Response.Status <> GResponseView.StatusEnum.eOk Then GSDGlobalError.InitWithString(m_Response.GBError.message.Message, GBasic.GDeclaration.EErrorLevel.ELError, "GHS2Request", "Send")
        Return m_Response
    End Function

    Public Function GetAnswer() As GHSHData
        If m_Response Is Nothing Then Return Nothing
        Return m_Response.HSHAnswer
    End Function

    Private Shared ReadOnly Property GSDGlobalError() As GBasic.GError
        Get
            Return New GSDGlobal().GGSDC.Error
        End Get
    End Property
End Class

''' <summary>The HS2 sessions kept because the server was not reached, one file each.</summary>
Public Class GHS2TaskRequest
    Private Shared Function Folder(ByVal CompanyCode As String) As String
        Return New GBasic.GBGlobal().GB.GPath & "\HS2\Pending\" & CompanyCode.Trim()
    End Function

    Friend Shared Sub Keep(ByVal CompanyCode As String, ByVal Session As String)
        Directory.CreateDirectory(Folder(CompanyCode))
        File.WriteAllText(Folder(CompanyCode) & "\" & Date.Now.ToString("yyyyMMddHHmmssfff") & "-" & Guid.NewGuid().ToString("N") & ".xml", Session)
    End Sub

    Public Shared Function GetNumberOfRequestPending(ByVal CompanyCode As String) As Integer
        If Not Directory.Exists(Folder(CompanyCode)) Then Return 0
        Return Directory.GetFiles(Folder(CompanyCode), "*.xml").Length
    End Function
End Class

''' <summary>
''' The HS2 calls of the drivers: online check, blocking, cancelling, recycling, reading the
''' permissions of a carrier (GetAllPermissions, then GetFirst/GetNextPermission), their use and credit.
''' A failure leaves its text in GGSDC.Error.
''' </summary>
Public Class GGSDHS2
    Private m_Ticket As GTicket

    Public Shared Function GetHandshakeConfig(ByVal CompanyCode As String) As GACHS2G7Config
        Dim config As GBasic.GConfig = GGSDControl.OpenConfig()
        Dim section As String = "HS2-" & CompanyCode.Trim()
        Dim result As New GACHS2G7Config
        Dim notFound As Boolean
        config.ReadInteger(section, "HS2CompanyID", 0, result.HS2CompanyID, notFound)
        If notFound Then Return Nothing
        config.ReadString(section, "ServerName", "127.0.0.1", result.HS2Config.HS2ServerName.Value)
        config.ReadLong(section, "ServerPort", 5200, result.HS2Config.HS2ServerPort)
        config.ReadInteger(section, "IssuerID", 0, result.HS2Config.HS2IssuerID)
        config.ReadInteger(section, "ReceiverID", 0, result.HS2Config.HS2ReceiverID)
        Dim dayChange As String = ""
        config.ReadString(section, "DayChange", "00:00", dayChange)
        result.DayChange.Value = Date.MinValue.Add(TimeSpan.Parse(dayChange))
        Return result
    End Function

    Private Shared Function Done(ByVal Request As GHS2Request) As Boolean
        Return Request.Send()
    End Function

    Public Function NewCheckOnlineServer(ByVal CompanyCode As String) As ValidationView
        Dim config As GACHS2G7Config = GetHandshakeConfig(CompanyCode)
        If config Is Nothing Then Return New ValidationView(False, "No HS2 configuration for company " & CompanyCode)
        Dim resp As GResponseView = GRequest.Test(config.HS2Config)
        If resp.Status = GResponseView.StatusEnum.eOk Then Return New ValidationView(True)
        Return New ValidationView(False, resp.GBError.message.Message) With {.ErrorCode = CInt(resp.Status).ToString()}
    End Function

    Public Function IsDataCarrierBlocked(ByVal CompanyCode As String, ByVal DataCarrierId As DataCarrierIdView) As DataCarrierStatusEnum
        Dim req As New GHS2Request(CompanyCode)
        req.AddInquiryPermissions(MakeCoding(CInt(DataCarrierId.ChipType)), DataCarrierId.ToHandshakeUTID(), EACHS2InquiryOption.EIO_INQUIRY_PERMISSIONS, EACHS2InquiryPermissionStatus.eAll)
        If Not req.Send() Then Return DataCarrierStatusEnum.Unknown
        Dim inquiry As GInquiry = req.GetAnswer().GetInquiry(EACHS2InquiryType.eInquiryPermission)
        Dim ticket As GTicket = If(inquiry Is Nothing, Nothing, inquiry.GetFirstTicket())
        If ticket Is Nothing Then Return DataCarrierStatusEnum.Unknown
        Return If(ticket.IsBlocked, DataCarrierStatusEnum.Blocked, DataCarrierStatusEnum.NotBlocked)
    End Function

    Public Function BlockTicket(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal Reason As EACHS2BlockingReason, ByVal Message As String, ByVal StartDate As Date, ByVal EndDate As Date) As Boolean
        Return BlockPermission(CompanyCode, Coding, UTID, Nothing, Reason, Message, StartDate, EndDate)
    End Function

    Public Function UnBlockTicket(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String) As Boolean
        Return UnBlockPermission(CompanyCode, Coding, UTID, Nothing)
    End Function

    Public Function BlockPermission(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal Reason As EACHS2BlockingReason, ByVal Message As String, ByVal StartDate As Date, ByVal EndDate As Date) As Boolean
        Dim req As New GHS2Request(CompanyCode)
        req.AddBlock(Coding, UTID, UPId, Reason, Message, StartDate, EndDate)
        Return Done(req)
    End Function

    Public Function UnBlockPermission(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String) As Boolean
        Dim req As New GHS2Request(CompanyCode)
        req.AddUnblock(Coding, UTID, UPId)
        Return Done(req)
    End Function

    Public Function CancelPermission(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal EndDate As Date) As Boolean
        Dim req As New GHS2Request(CompanyCode)
        req.AddCancel(Coding, UTID, UPId, EndDate)
        Return Done(req)
    End Function

    ''' <summary>Ends now the permission that a sold ticket put on the carrier ("chip-serial").</summary>
    Public Function CancelHandshake2Control(ByVal CompanyCode As String, ByVal SerialNumber As String, ByVal Ticket As GDevice.GRTicketCode) As GDevice.GDeclaration.ERequestStatus
        If CancelPermission(CompanyCode, MakeCoding(SerialNumber), MakeUTID(SerialNumber), Ticket.PermissionUPID, Now) Then Return GDevice.GDeclaration.ERequestStatus.UNDEFINED
        Return GDevice.GDeclaration.ERequestStatus.HS2_CONTROL_DEVICE__ERROR
    End Function

    Public Function Recycle(ByVal CompanyCode As String, ByVal ChipType As GDevice.GDeclaration.EChipType, ByVal SerialNumber As String) As Boolean
        Dim req As New GHS2Request(CompanyCode)
        req.AddRecycle(MakeCoding(CInt(ChipType)), MakeUTID(CInt(ChipType), SerialNumber))
        Return Done(req)
    End Function

    Public Function GetAllPermissions(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String) As ValidationView
        m_Ticket = Nothing
        Dim req As New GHS2Request(CompanyCode)
        req.AddInquiryPermissions(Coding, UTID, EACHS2InquiryOption.EIO_INQUIRY_PERMISSIONS, EACHS2InquiryPermissionStatus.eAll)
        Dim resp As GResponseView = req.Send(False)
        If resp.Status <> GResponseView.StatusEnum.eOk Then Return New ValidationView(False, resp.GBError.message.Message) With {.ErrorCode = CInt(resp.Status).ToString()}
        Dim inquiry As GInquiry = resp.HSHAnswer.GetInquiry(EACHS2InquiryType.eInquiryPermission)
        If inquiry IsNot Nothing Then m_Ticket = inquiry.GetFirstTicket()
        Return New ValidationView(True)
    End Function

    Public Function GetFirstPermission(ByRef Perm As GPermission) As Boolean
        Perm = If(m_Ticket Is Nothing, Nothing, m_Ticket.GetFirstPermission())
        Return Perm IsNot Nothing
    End Function

    Public Function GetNextPermission(ByRef Perm As GPermission) As Boolean
        Perm = If(m_Ticket Is Nothing, Nothing, m_Ticket.GetNextPermission())
        Return Perm IsNot Nothing
    End Function

    Private Shared Function ReadTransactions(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String) As GPermission
        Dim req As New GHS2Request(CompanyCode)
        req.AddInquiryTransactions(Coding, UTID, EACHS2InquiryOption.EIO_INQUIRY_TRANSACTIONS Or EACHS2InquiryOption.eSkipGoodTransactions_, Nothing, Nothing, UPId)
        If Not req.Send() Then Return Nothing
        Dim inquiry As GInquiry = req.GetAnswer().GetInquiry(EACHS2InquiryType.eInquiryTransaction)
        Dim ticket As GTicket = If(inquiry Is Nothing, Nothing, inquiry.GetFirstTicket())
        Dim perm As GPermission = If(ticket Is Nothing, Nothing, ticket.GetFirstPermission())
        Do While perm IsNot Nothing AndAlso perm.UPId <> UPId
            perm = ticket.GetNextPermission()
        Loop
        Return perm
    End Function

    ''' <summary>Used when it has passages; the last passage's date is the last use.</summary>
    Public Function GetPermissionUsage(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal Perm As GPermission) As Boolean
        Dim withTx As GPermission = ReadTransactions(CompanyCode, Coding, UTID, Perm.UPId)
        Perm.bKnownTicketUsage = True
        Perm.PermissionUsed = False
        If withTx Is Nothing Then Return True
        Dim t As GTransaction = withTx.GetFirstTransaction()
        Do While t IsNot Nothing
            Perm.PermissionUsed = True
            Perm.LastDate = t.DDate
            t = withTx.GetNextTransaction()
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Purchased is the quantity of the permission (DAYS for units, POINTS for points,
    ''' TIMETICKETPERIOD for time tickets); Used adds the values its passages used.
    ''' </summary>
    Public Function GetCredit(ByVal CompanyCode As String, ByVal Coding As EACHS2Coding, ByVal UTID As String, ByVal UPId As String, ByVal PermissionType As GData.GDeclaration.ETicketPermissionType, ByRef Purchased As Integer, ByRef Used As Integer) As Boolean
        Dim quantity As String
        Select Case PermissionType
            Case GData.GDeclaration.ETicketPermissionType.ETPTDays : quantity = "DAYS"
            Case GData.GDeclaration.ETicketPermissionType.ETPTPoints : quantity = "POINTS"
            Case GData.GDeclaration.ETicketPermissionType.ETPTHour : quantity = "TIMETICKETPERIOD"
            Case Else : Return False
        End Select
        If Not GetAllPermissions(CompanyCode, Coding, UTID).Value Then Return False
        Dim perm As GPermission = Nothing
        Dim found As Boolean = GetFirstPermission(perm)
        Do While found AndAlso perm.UPId <> UPId
            found = GetNextPermission(perm)
        Loop
        If Not found Then Return False
        Dim p As GTSProperty = perm.TSPropertyList.Find(Function(x) x.TType = quantity)
        If p Is Nothing OrElse Not Integer.TryParse(p.Id, Purchased) Then Return False
        Used = 0
        Dim withTx As GPermission = ReadTransactions(CompanyCode, Coding, UTID, UPId)
        If withTx Is Nothing Then Return True
        Dim t As GTransaction = withTx.GetFirstTransaction()
        Do While t IsNot Nothing
            If t.UsedValue > 0 Then Used += t.UsedValue
            t = withTx.GetNextTransaction()
        Loop
        Return True
    End Function
End Class
