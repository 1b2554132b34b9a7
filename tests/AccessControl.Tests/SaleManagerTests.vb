Imports GDTASaleAPI
Imports GDTASaleAPI.ACHandShake

''' <summary>
''' Partner bookings through GDTASaleAPI against the HS2 stand-in, started in-process on a free port.
''' </summary>
Public Class SaleManagerTests
    Implements IDisposable

    Private ReadOnly m_Server As New HS2Server.Server("1")
    Private ReadOnly m_Com As New AccessControlCommunicationView
    Private ReadOnly m_Manager As New SaleManager
    Private ReadOnly m_Card As New DataCarrierIdView(9, "4455667", "3", SymbologyEnum.Batch)

    Public Sub New()
        m_Server.Start("127.0.0.1", 0)
        m_Com.ServerName = "127.0.0.1"
        m_Com.ServerPort = m_Server.Port
        m_Com.IssuerID = 1
        m_Com.ReceiverID = 1
        m_Com.DayChange = #5:00:00 AM#
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Server.Stop()
    End Sub

    ''' <summary>A two-day product (composed end) sold for 10 January, cash desk 3, serial 1005.</summary>
    Private Function NewOrderItem(ByVal UPId As String) As OrderItemView
        Dim oiv As New OrderItemView
        oiv.DatacarrierId = m_Card
        oiv.ValidityStartDate = #1/10/2026#
        oiv.G7PermissionId.CompanyCode = "1"
        oiv.G7PermissionId.CashDeskCode = "3"
        oiv.G7PermissionId.SerialNumber = 1005
        oiv.G7PermissionId.Upid = UPId
        oiv.DTAProperties.Add(New StringPropertyView("HS2-Product", "ABC02"), "HS2-Product")
        oiv.DTAProperties.Add(New StringPropertyView("HS2-DAYS", "2"), "HS2-DAYS")
        oiv.DTAProperties.Add(New StringPropertyView("HS2-EndDate-Type", "HS2-EndDate-Type-Composed"), "HS2-EndDate-Type")
        oiv.DTAProperties.Add(New StringPropertyView("HS2-EndDate-UnitNumber", "2"), "HS2-EndDate-UnitNumber")
        oiv.DTAProperties.Add(New StringPropertyView("HS2-EndDate-Unit", "HS2-EndDate-Unit-d"), "HS2-EndDate-Unit")
        Return oiv
    End Function

    <Fact>
    Public Sub BookedPermissionRunsFromDayChangeToDayChange()
        Dim booked As ValidationView = m_Manager.BookOrderItem(m_Com, NewOrderItem("7-01-3-1005-1"))
        Assert.True(booked.Value, booked.ErrorMessage)
        Assert.Equal("1005", booked.ValidationId)

        Dim perm As PermissionView = Nothing
        Assert.True(m_Manager.GetPermission(m_Com, m_Card, "7-01-3-1005-1", perm).Value)
        Assert.Equal(#1/10/2026 5:00:00 AM#, perm.ValidFrom)
        Assert.Equal(#1/12/2026 4:59:59 AM#, perm.ValidTo)
        Assert.Equal(2, perm.PurchasedDays)
        Assert.Equal(2, perm.RemainingDays)
    End Sub

    <Fact>
    Public Sub CancelFindsThePermissionByCashDeskAndSerial()
        m_Manager.BookOrderItem(m_Com, NewOrderItem("7-01-3-1005-1"))
        Dim oiv As OrderItemView = NewOrderItem("")
        Assert.True(m_Manager.ValidateCancelOrderItem(m_Com, oiv).Value)
        Assert.True(m_Manager.CancelOrderItem(m_Com, oiv).Value)

        Dim valid As List(Of PermissionView) = Nothing
        Assert.True(m_Manager.GetPermissions(m_Com, m_Card, Nothing, Nothing, True, valid).Value)
        Assert.Empty(valid)
    End Sub

    <Fact>
    Public Sub UnknownPermissionCannotBeCancelled()
        m_Manager.BookOrderItem(m_Com, NewOrderItem("7-01-3-1005-1"))
        Dim oiv As OrderItemView = NewOrderItem("")
        oiv.G7PermissionId.SerialNumber = 1006
        Dim result As ValidationView = m_Manager.ValidateCancelOrderItem(m_Com, oiv)
        Assert.False(result.Value)
        Assert.Equal("Permission 3-1006 not found", result.ErrorMessage)
    End Sub

    <Fact>
    Public Sub UnreachableServerGivesTheSocketErrorCode()
        m_Server.Stop()
        Dim result As ValidationView = m_Manager.BlockDataCarrier(m_Com, m_Card, Now, Now.AddYears(1), "Keycard blocked")
        Assert.False(result.Value)
        Assert.Equal(CInt(Net.Sockets.SocketError.ConnectionRefused), result.ErrorCode)
    End Sub
End Class
