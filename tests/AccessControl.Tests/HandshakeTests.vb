''' <summary>
''' Permission round trips through GHandShake against the HS2 stand-in, started in-process on a free
''' port of 127.0.0.1.
''' </summary>
Public Class HandshakeTests
    Implements IDisposable

    Private ReadOnly m_Server As New HS2Server.Server("1")
    Private ReadOnly m_Config As New GConfig

    Public Sub New()
        m_Server.Start("127.0.0.1", 0)
        m_Config.HS2ServerName.Value = "127.0.0.1"
        m_Config.HS2ServerPort = m_Server.Port
        m_Config.HS2IssuerID = 1
        m_Config.HS2ReceiverID = 1
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Server.Stop()
    End Sub

    Private Function NewPermission(ByVal UPId As String, ByVal Days As Integer) As GPermission
        Dim p As New GPermission
        p.UPId = UPId
        p.AddTSProperty(New GTSProperty("Product", "ABC07"))
        p.AddTSProperty(New GTSProperty("DAYS", CStr(Days)))
        Dim validity As New GTSProperty With {.TType = "VALIDITY"}
        validity.From.Value = #1/10/2026 5:00:00 AM#
        validity.TTo.Value = #1/17/2026 4:59:59 AM#
        p.AddTSProperty(validity)
        Return p
    End Function

    Private Function SendWhiteList(ByVal Action As EACHS2Action, ByVal UTID As String, ByVal Perm As GPermission) As GResponseView
        Dim record As New GWhiteListRecord
        record.Action = Action
        record.SetCodingAndUTID(MakeCoding("12-34567-8"), UTID)
        record.AddPermission(Perm)
        Dim req As New GRequest(1, 1)
        req.AddWhitelistRecord(record)
        Return req.Send(m_Config)
    End Function

    Private Function ReadPermissions(ByVal UTID As String, ByVal Status As EACHS2InquiryPermissionStatus) As GTicket
        Dim req As New GRequest(1, 1)
        req.AddInquiryPermissions(MakeCoding("12-34567-8"), UTID, EACHS2InquiryOption.eWithABCounter, Status)
        Dim resp As GResponseView = req.Send(m_Config)
        Assert.Equal(GResponseView.StatusEnum.eOk, resp.Status)
        Return resp.HSHAnswer.GetInquiry(EACHS2InquiryType.eInquiryPermission).GetFirstTicket()
    End Function

    <Fact>
    Public Sub WhitelistedPermissionIsReadBackWithItsG7Data()
        Dim utid As String = MakeUTID("12-34567-8")
        Assert.Equal(GResponseView.StatusEnum.eOk, SendWhiteList(EACHS2Action.INCREASE_PERMISSION, utid, NewPermission("7-AB-3-1005-1", 5)).Status)

        Dim perm As GPermission = ReadPermissions(utid, EACHS2InquiryPermissionStatus.eAll).GetFirstPermission()
        Assert.Equal("7-AB-3-1005-1", perm.UPId)
        Assert.Equal("ABC07", perm.GetG7TicketCode())
        Assert.Equal(3, perm.GetG7CashDeskCode())
        Assert.Equal(1005, perm.GetG7TicketId())
        Dim startDate, endDate As Date
        perm.GetG7Validity(startDate, endDate)
        Assert.Equal(#1/17/2026 4:59:59 AM#, endDate)
    End Sub

    <Fact>
    Public Sub WrongIssuerIsRefused()
        m_Config.HS2IssuerID = 2
        Dim resp As GResponseView = GRequest.Test(m_Config)
        Assert.Equal(GResponseView.StatusEnum.HS2_ISSUERID_ERROR, resp.Status)
        Assert.Equal("Unknown issuer", resp.GBError.message.Message)
    End Sub

    <Fact>
    Public Sub DecreaseAddsTheSignedDeltaToTheQuantity()
        Dim utid As String = MakeUTID("12-34567-8")
        SendWhiteList(EACHS2Action.INCREASE_PERMISSION, utid, NewPermission("7-AB-3-1006-1", 5))
        Dim delta As New GPermission
        delta.UPId = "7-AB-3-1006-1"
        delta.AddTSProperty(New GTSProperty("DAYS", (-3).ToString("+0;-0")))
        Assert.Equal(GResponseView.StatusEnum.eOk, SendWhiteList(EACHS2Action.DECREASE_PERMISSION, utid, delta).Status)

        Dim perm As GPermission = ReadPermissions(utid, EACHS2InquiryPermissionStatus.eAll).GetFirstPermission()
        Assert.Equal("2", perm.TSPropertyList.Find(Function(p) p.TType = "DAYS").Id)
    End Sub

    <Fact>
    Public Sub BlockedPermissionLeavesTheValidOnes()
        Dim utid As String = MakeUTID("12-34567-8")
        SendWhiteList(EACHS2Action.INCREASE_PERMISSION, utid, NewPermission("7-AB-3-1007-1", 5))
        SendWhiteList(EACHS2Action.INCREASE_PERMISSION, utid, NewPermission("7-AB-3-1007-2", 5))
        Dim req As New GRequest(1, 1)
        req.AddBlock(MakeCoding("12-34567-8"), utid, "7-AB-3-1007-1", EACHS2BlockingReason.UNDEFINED, "", Date.Today, Date.Today.AddDays(1))
        Assert.Equal(GResponseView.StatusEnum.eOk, req.Send(m_Config).Status)

        Dim ticket As GTicket = ReadPermissions(utid, EACHS2InquiryPermissionStatus.eValid)
        Assert.Equal(1, ticket.GetNumberOfPermission())
        Assert.Equal("7-AB-3-1007-2", ticket.GetFirstPermission().UPId)
    End Sub

    <Fact>
    Public Sub SecondRecordWithTheSameUPIdIsAWriteError()
        Dim utid As String = MakeUTID("12-34567-8")
        SendWhiteList(EACHS2Action.INCREASE_PERMISSION, utid, NewPermission("7-AB-3-1008-1", 5))
        Assert.Equal(GResponseView.StatusEnum.HS2_WRITEERROR, SendWhiteList(EACHS2Action.INCREASE_PERMISSION, utid, NewPermission("7-AB-3-1008-1", 5)).Status)
    End Sub

    <Fact>
    Public Sub UnreachableServerIsACommunicationError()
        m_Server.Stop()
        Assert.Equal(GResponseView.StatusEnum.eErrorCommunication, GRequest.Test(m_Config).Status)
    End Sub
End Class
