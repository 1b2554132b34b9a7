''' <summary>
''' The kiosk's card-to-screen path: a reader whose antenna holds card 12-34567, an access control
''' that answers for it, and frmShow's timer step (DoTimer) that reads the card and picks what the
''' screen shows. Needs G7PATH=g7, db/setup (GData) and a display (xvfb-run).
''' </summary>
Public Class KioskTests

    ''' <summary>A reader with one card on its antenna.</summary>
    Private Class CardOnReader
        Inherits GKDLibCS.BLLDevice
        Protected Overrides Function Transceive(ByVal telegram As String) As String
            Return "OK 12 34567 0 0"
        End Function
    End Class

    ''' <summary>An access control that answers the card with the permissions it is given.</summary>
    Private Class CardAccessControl
        Inherits GSDControl.GAccessControl
        Public Response As GSDControl.PermissionResponseView
        Public Overrides Function GetKeycardPermissions(ByVal CompanyCode As String, ByVal DataCarrier As GKDLibCS.RFDataCarrier) As GSDControl.PermissionResponseView
            Return Response
        End Function
    End Class

    Private Shared Function ShowCard(ByVal response As GSDControl.PermissionResponseView) As GuiKDReader.frmShow
        Assert.True(New GData.GDGlobal().GD.Init(), "GData: run db/setup with G7PATH=g7")
        GuiKDReader.GGlobal.MMessage.Init("Message\GMGUIKDReader.mdb")
        GSDControl.GAccessControl.CurrentAccessControl = New CardAccessControl With {.Response = response}
        GuiKDReader.GGlobal.bllkd = New CardOnReader
        Dim f As New GuiKDReader.frmShow
        GetType(GuiKDReader.frmShow).GetMethod("DoTimer", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
        Return f
    End Function

    Private Shared Function Field(ByVal f As GuiKDReader.frmShow, ByVal name As String) As Object
        Return GetType(GuiKDReader.frmShow).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact>
    Public Sub KnownCardShowsItsPermission()
        Dim card As New GSDControl.DataCarrierIdView("12-34567")
        Dim p As New GSDControl.PermissionView(card) With {.Id = "1", .Label = "Day pass", .EndValidityDate = Date.Today.AddDays(3)}
        Dim perms As New GSDControl.GPermissionCollection
        perms.Add(p)
        Dim f = ShowCard(New GSDControl.PermissionResponseView With {.RequestStatus = New GSDControl.ValidationView(True), .Permissions = perms})

        Assert.Equal(GuiKDReader.frmShow.ShowState.Permission, Field(f, "_showState"))
        Dim shown = DirectCast(Field(f, "_permissions"), List(Of GuiKDReader.PermissionData))
        Assert.Single(shown)
        Assert.Equal("Day pass", shown(0).strSkipass)
        Assert.True(shown(0).IsValid)
        Assert.EndsWith(Date.Today.AddDays(3).ToString("dd/MM/yyyy"), shown(0).strValidity)
    End Sub

    <Fact>
    Public Sub UnreadableCardShowsNoSkipassMessage()
        Dim f = ShowCard(New GSDControl.PermissionResponseView With {.RequestStatus = New GSDControl.ValidationView(False)})

        Assert.Equal(GuiKDReader.frmShow.ShowState.Message, Field(f, "_showState"))
        Assert.Equal(GuiKDReader.GGlobal.MMessage.FindMessage(0, 1), Field(f, "_messageValue"))
    End Sub
End Class
