''' <summary>
''' The test tool's permission inquiry (frmMain.DisplayAllPermissions) against the HS2 stand-in,
''' run in this process on a free port (needs a display: run under xvfb-run).
''' </summary>
Public Class HandshakeTests
    Implements IDisposable

    Private ReadOnly m_Server As New HS2Server.Server("1")
    Private ReadOnly m_Form As New TestHandshake.frmMain

    Public Sub New()
        m_Server.Start("127.0.0.1", 0)
        m_Form.Show()
        m_Form.Controls.Find("txtIpAddress", True)(0).Text = "127.0.0.1"
        CType(m_Form.Controls.Find("updPort", True)(0), NumericUpDown).Value = m_Server.Port
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Close()
        m_Server.Stop()
    End Sub

    Private ReadOnly Property DisplayText() As String
        Get
            Return m_Form.Controls.Find("txtDisplay", True)(0).Text
        End Get
    End Property

    <Fact>
    Public Sub PermissionSentThroughGHandShakeIsListedByTheTool()
        Dim perm As New GPermission With {.UPId = "25-1-3-4711-1"}
        perm.AddTSProperty(New GTSProperty("Product", "DAY1"))
        Dim record As New GWhiteListRecord
        record.SetCodingAndUTID(EACHS2Coding.eRFChip, "12-34567")
        record.AddPermission(perm)
        Dim request As New GRequest(1, 1)
        request.AddWhitelistRecord(record)
        Dim config As New GConfig
        config.HS2ServerName.Value = "127.0.0.1"
        config.HS2ServerPort = m_Server.Port
        Assert.Equal(GResponseView.StatusEnum.eOk, request.Send(config).Status)

        Assert.True(m_Form.DisplayAllPermissions(New CodingAndUTID(EACHS2Coding.eRFChip, "12-34567")))
        Assert.Contains("NumberOfPermission: 1", DisplayText)
        Assert.Contains("UPID:25-1-3-4711-1", DisplayText)
        Assert.Contains("TicketCode:DAY1 Id:4711", DisplayText)
    End Sub

    ''' <summary>
    ''' "Coder Unlimited" opens the Co460 at the device serial number of Ini\GKDLibCS.ini (the
    ''' CoderUnlimited stand-in on a free port here) and Read KC shows the UTID of its chip.
    ''' </summary>
    <Fact>
    Public Sub CoderUnlimitedReadsTheChipOfTheCoder()
        Dim chip As New Bll4StandIn.Bll4Module
        Dim coder As Net.Sockets.TcpListener = CoderUnlimited.Program.Listen(0, IO.Path.GetTempFileName(), chip)
        Dim root As String = IO.Path.Combine(IO.Path.GetTempPath(), "TestHandshake" & Diagnostics.Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(IO.Path.Combine(root, "Ini"))
        IO.File.WriteAllText(IO.Path.Combine(root, "Ini", "GKDLibCS.ini"), "[Co460]" & vbLf & "DeviceSerialNumber=127.0.0.1:" & CType(coder.LocalEndpoint, Net.IPEndPoint).Port & vbLf)
        Dim g7 As String = Environment.GetEnvironmentVariable("G7PATH")
        Environment.SetEnvironmentVariable("G7PATH", root)
        Try
            CType(m_Form.Controls.Find("optCoUnlimited", True)(0), RadioButton).Checked = True
            CType(m_Form.Controls.Find("cmdReadKC", True)(0), Button).PerformClick()
        Finally
            Environment.SetEnvironmentVariable("G7PATH", g7)
            IO.Directory.Delete(root, True)
        End Try

        Assert.Contains("Co460 connected", DisplayText)
        Assert.Equal(GDevice.GGDevice.MakeSerialNumberWithCheckDigit(CType(chip.ChipId, GDevice.GDeclaration.EChipType), chip.SerialNumber.ToString()), m_Form.Controls.Find("txtSerialNumber", True)(0).Text)
        m_Form.Close()
        coder.Stop()
    End Sub

    <Fact>
    Public Sub RefusedConnectionIsReportedAndNothingIsListed()
        m_Server.Stop()
        Assert.False(m_Form.DisplayAllPermissions(New CodingAndUTID(EACHS2Coding.eRFChip, "12-34567")))
        Assert.Contains("status=eErrorCommunication", DisplayText)
    End Sub

End Class
