Imports System.Reflection

''' <summary>
''' The partner web service as the README starts it (xsp4 on the database GDta, booking through the
''' Handshake-2 stand-in), with the partner of tests/WebService.Tests/Partner.sql and the catalogue
''' of Catalogue.sql. Stopped when the tests are done.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable

    Public ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
    Public ReadOnly Url As String
    Private ReadOnly hs2 As New HS2Server.Server("1")
    Private ReadOnly xsp As Diagnostics.Process

    Public Sub New()
        hs2.Start("127.0.0.1", 0)
        Dim m As New GMDB
        Assert.True(m.Init("GDta"), "DSN GDta: run db/setup")
        For Each file As String In {"WebService.Tests/Partner.sql", "GUIDTATestContractor.Tests/Catalogue.sql"}
            For Each statement As String In IO.File.ReadAllText(IO.Path.Combine(Root, "tests", file)).Split(";"c)
                Dim lines = statement.Split(ControlChars.Lf).Where(Function(l) Not l.TrimStart().StartsWith("--"))
                If String.Join("", lines).Trim() <> "" Then Assert.True(m.ExecuteQuery(String.Join(ControlChars.Lf, lines)), statement)
            Next
        Next
        Assert.True(m.ExecuteQuery("UPDATE ConfigHS2 SET PortNumber=? WHERE CompanyCode='C1'", hs2.Port))
        m.Dispose()

        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim psi As New Diagnostics.ProcessStartInfo("mono", "bin/xsp4.exe --address 127.0.0.1 --port " & port & " --root web --nonstop") With {
            .WorkingDirectory = Root, .UseShellExecute = False}
        psi.EnvironmentVariables("G7PATH") = IO.Path.Combine(Root, "g7")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        xsp = Diagnostics.Process.Start(psi)
        Url = "http://127.0.0.1:" & port & "/GWSDTA.asmx"
        For i As Integer = 1 To 150
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                End Using
                Return
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Throw New Exception("xsp4 did not start")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        xsp.Kill()
        xsp.WaitForExit()
    End Sub
End Class

''' <summary>
''' The test client driven as its user drives it: load the catalogue, fill the basket through the
''' order line dialog, book it, cancel a line.
''' </summary>
Public Class TestContractorTests
    Implements IClassFixture(Of ServiceFixture)

    Private ReadOnly service As ServiceFixture
    Private ReadOnly f As frmMain
    ' Forms other than the main window and the order line dialog (message boxes) are closed and
    ' their text kept, so that a failure shows instead of waiting for a click.
    Private ReadOnly boxes As New List(Of String)
    Private ReadOnly watchdog As New Timer With {.Interval = 200}

    Public Sub New(ByVal service As ServiceFixture)
        Me.service = service
        ' As at the start of the program: nothing loaded yet.
        GGlobal.Contractor = Nothing
        GGlobal.Catalog = Nothing
        f = New frmMain
        AddHandler watchdog.Tick, Sub()
                                      For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                          If Not TypeOf frm Is frmMain AndAlso Not TypeOf frm Is frmTicketOrderItem Then
                                              boxes.Add(frm.Text & ": " & String.Join(" ", frm.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                              frm.Close()
                                          End If
                                      Next
                                  End Sub
        watchdog.Start()
    End Sub

    Private Sub Login(ByVal Password As String)
        GGlobal.SelectedCatalogSetting = New GCatalogSettings("cl1", "user1", Password, "C1")
        GGlobal.mainForm = f
        GGlobal.WSUrl = service.Url
        GGlobal.InitWs()
    End Sub

    Private Shared Sub Press(ByVal b As Button)
        Assert.True(b.Enabled, b.Text & " is disabled")
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {EventArgs.Empty})
    End Sub

    ''' <summary>Add, choose the product (without data carrier) and its quantity, OK.</summary>
    Private Sub AddToBasket(ByVal Product As String, ByVal Quantity As Integer)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.OfType(Of frmTicketOrderItem)().FirstOrDefault()
                               If dlg Is Nothing Then Return
                               t.Stop()
                               dlg.cmbProduct.SelectedIndex = dlg.cmbProduct.FindStringExact(Product)
                               dlg.optWithoutDataCarrier.Checked = True
                               If dlg.numQuantity.Enabled Then dlg.numQuantity.Value = Quantity
                               Press(dlg.cmdOK)
                           End Sub
        t.Start()
        Press(f.Button_AddOrder)
    End Sub

    Private Function Scalar(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Dim m As New GMDB
        Dim rs As GMDBResultSet = Nothing
        Assert.True(m.Init("GDta"))
        Assert.True(m.ExecuteQueryWithResult(Sql, rs, 0, Values))
        Scalar = rs.rdoColumns(0).Value
        m.Dispose()
    End Function

    <Fact>
    Public Sub BasketFromTheCatalogueIsBookedAndALineCanceled()
        Login("pw1")
        Press(f.Button_getproductcatalog)
        Assert.Equal({"Day pass", "Key card"}, f.MyListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))

        AddToBasket("Day pass", 1)
        AddToBasket("Key card", 2)
        Dim nodes = f.TreeViewOrder.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) CType(n.Tag, OrderItemNode)).ToList()
        Dim ticket = Assert.IsType(Of GWSDTACommon.TicketOrderItem)(nodes(0).orderItem)
        Assert.Equal({"PR1", "AD", "STD"}, {ticket.ProductId, ticket.ConsumerCategoryId, ticket.PriceCategoryId})
        Assert.True(Assert.Single(ticket.TicketItems).IsBookingWithoutDatacarrier)
        Assert.IsType(Of GWSDTACommon.OrderItem)(nodes(1).orderItem)

        Press(f.Button_BookOrder)
        Assert.Empty(boxes)
        Assert.All(f.TreeViewOrder.Nodes(0).Nodes.Cast(Of TreeNode)(), Sub(n) Assert.Equal(0, n.ImageIndex))
        Dim keyCard As GWSDTACommon.OrderItem = nodes(1).orderItem
        Assert.Equal("PR2", CStr(Scalar("SELECT ProductId FROM OrderItem WHERE Id=?", keyCard.Id)))
        Assert.Equal(2, CInt(Scalar("SELECT Quantity FROM OrderItem WHERE Id=?", keyCard.Id)))
        Assert.Equal("PR1", CStr(Scalar("SELECT ProductId FROM OrderItem WHERE Id=?", ticket.Id)))

        ' A click on the line: the tree has its window, the selection raises AfterSelect.
        Assert.NotEqual(IntPtr.Zero, f.TreeViewOrder.Handle)
        f.TreeViewOrder.SelectedNode = f.TreeViewOrder.Nodes(0).Nodes(1)
        Press(f.cmdCancel)
        Assert.Empty(boxes)
        Assert.Contains("Cancelation succeeded", f.TextBox_log.Text)
        ' The booked line (operation 0) counts what is canceled; the cancellation is a line of its own.
        Assert.Equal(2, CInt(Scalar("SELECT CanceledQuantity FROM OrderItem WHERE Id=? AND OperationType=0", keyCard.Id)))
    End Sub

    <Fact>
    Public Sub RefusedLoginLeavesTheCatalogueEmptyAndTheBasketClosed()
        Login("wrong")
        Press(f.Button_getproductcatalog)
        Assert.Empty(f.MyListView.Items)
        Assert.Contains("ERROR", f.TextBox_log.Text)
        Assert.False(f.Button_AddOrder.Enabled)
    End Sub

    ''' <summary>A merchandise line opened again and confirmed keeps the quantity it was given.</summary>
    <Fact>
    Public Sub ReopenedMerchandiseLineKeepsItsQuantity()
        Login("pw1")
        Press(f.Button_getproductcatalog)
        AddToBasket("Key card", 2)
        Dim line As TreeNode = f.TreeViewOrder.Nodes(0).Nodes(0)
        Assert.NotEqual(IntPtr.Zero, f.TreeViewOrder.Handle)
        f.TreeViewOrder.SelectedNode = line
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.OfType(Of frmTicketOrderItem)().FirstOrDefault()
                               If dlg Is Nothing Then Return
                               t.Stop()
                               Press(dlg.cmdOK)
                           End Sub
        t.Start()
        Press(f.Button_OpenOrder)
        Assert.Equal(2UL, CType(line.Tag, OrderItemNode).orderItem.Quantity)
    End Sub

    ''' <summary>The additional products of a day pass: none to choose, so nothing to confirm.</summary>
    <Fact>
    Public Sub AdditionalProductOfADayPassCannotBeConfirmedWithoutOne()
        Dim dlg As New frmTicketOrderItem With {.mainProduct = New GWSDTACommon.TicketProduct}
        Try
            dlg.Show()
            Assert.Equal(0, dlg.cmbProduct.Items.Count)
            Assert.False(dlg.cmdOK.Enabled)
        Finally
            dlg.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Proxy ticked without its address, OK refused, then Cancel: the settings and the service
    ''' address and credentials in use stay as they were.
    ''' </summary>
    <Fact>
    Public Sub ConfigCanceledAfterAMissingProxyAddressChangesNothing()
        Login("pw1")
        Dim settings = GUIDTATestContractor.My.MySettings.Default
        Dim useProxy As Boolean = settings.UseProxy, address As String = settings.ws_add
        Dim dlg As New frmConfig
        dlg.CheckBox_proxy.Checked = True
        dlg.TextBox_proxyUrl.Text = ""
        dlg.ComboBox_wsUrl.Text = "http://127.0.0.1:1/Other.asmx"
        dlg.TextBox_login.Text = "user2"
        Press(dlg.OK_Button)
        Press(dlg.Cancel_Button)
        Assert.Equal({"Invalid settings: OK"}, boxes)
        Assert.Equal(useProxy, settings.UseProxy)
        Assert.Equal(address, settings.ws_add)
        Assert.Equal(service.Url, GGlobal.WSUrl)
        Assert.Equal("user1", GGlobal.SelectedCatalogSetting.Login)
    End Sub
End Class
