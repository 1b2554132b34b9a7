Imports GDta.GDTAPersist

''' <summary>
''' GDta on the database GDta (db/GDta.sql), reached by its ODBC DSN.
''' </summary>
<Collection("GDta")>
Public Class GDtaTests
    Implements IDisposable

    Private mdb As GMDB

    Public Sub New()
        Assert.True(GGDta.ConnectDB(mdb), "DSN GDta: run db/setup")
        For Each Table As String In New String() {"OrderAttribute", "TicketItem", "OrderItem", "[Order]", "Partner", "PartnerContract"}
            mdb.ExecuteQuery("DELETE FROM " & Table)
        Next
        mdb.ExecuteQuery("INSERT INTO Partner (CompanyCode, Code, Label, Type) VALUES ('1', 'P1', 'Partner 1', 2)")
        mdb.ExecuteQuery("INSERT INTO PartnerContract (Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, ClientId, UserName, Password) VALUES ('1', 'P1', '1', 'C1', 'cl', 'us', 'pw')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mdb.Dispose()
    End Sub

    <Fact>
    Public Sub OrderIsStoredAndRetrievedWithItsTicketsAndSubItems()
        Dim pc As New GPartnerContract
        Dim partner As New GPartner
        Assert.True(pc.Find(New GBString("cl"), New GBString("us"), New GBString("pw"), mdb))
        Assert.True(partner.Find(pc.Partner_CompanyCode, pc.Partner_Code, mdb))

        Dim order As New Order
        order.Id = "O1"
        order.Date = New Date(2024, 5, 1, 10, 30, 0)
        order.DeliveryMode = GDeclaration.EDeliveryMode.Express
        order.Attributes.Add(New StringAttribute("Ref", "X-9"))
        Dim toi As New TicketOrderItem
        toi.Id = "I1"
        toi.ProductId = "T1"
        toi.Quantity = 2
        toi.TicketPrice = 12.5D
        toi.ValidFrom = New Date(2024, 6, 1)
        toi.ValidFromSpecified = True
        For Each id As String In New String() {"K1", "K2"}
            Dim ti As New TicketItem
            ti.Id = id
            ti.PermissionSerialNumber = "S" & id
            toi.TicketItems.Add(ti)
        Next
        Dim subItem As New OrderItem
        subItem.Id = "I2"
        subItem.Quantity = 4
        toi.OrderItems.Add(subItem)
        order.OrderItems.Add(toi)
        Assert.True(Order.AddNew(partner, pc, order, mdb, True))

        Dim back As Order = Order.Retrieve(pc, "O1", PersistenceDepthEnum.Partial, mdb)
        Assert.Equal(order.Date, back.Date)
        Assert.Equal(GDeclaration.EDeliveryMode.Express, back.DeliveryMode)
        Assert.Equal("X-9", CType(back.Attributes(0), StringAttribute).Value)
        Dim item As TicketOrderItem = Assert.IsType(Of TicketOrderItem)(Assert.Single(back.OrderItems))
        Assert.Equal(12.5D, item.TicketPrice)
        Assert.True(item.ValidFromSpecified)
        Assert.Equal(New String() {"SK1", "SK2"}, item.TicketItems.ConvertAll(Function(t) t.PermissionSerialNumber).ToArray())
        Assert.Equal(4, Assert.IsType(Of OrderItem)(Assert.Single(item.OrderItems)).Quantity)

        ' The booking that holds a sub item is found from the item, a cancelation is not.
        Dim cancel As Order = back.Clone()
        cancel.Id = "O2"
        cancel.CanceledId = "O1"
        cancel.OrderItems.Clear()
        Assert.True(Order.AddNew(partner, pc, cancel, mdb, True))
        Assert.Equal("O1", Order.Retrieve(partner, item, PersistenceDepthEnum.None, mdb).Id)
        Assert.Empty(Order.Retrieve(pc, "O2", PersistenceDepthEnum.None, mdb).OrderItems)
    End Sub

    <Fact>
    Public Sub FailedItemLeavesNoPartOfTheOrder()
        Dim pc As New GPartnerContract
        Dim partner As New GPartner
        Assert.True(pc.Find(New GBString("cl"), New GBString("us"), New GBString("pw"), mdb))
        Assert.True(partner.Find(pc.Partner_CompanyCode, pc.Partner_Code, mdb))
        Dim order As New Order
        order.Id = "O3"
        order.Date = Now
        For i As Integer = 1 To 2
            Dim oi As New OrderItem
            oi.Id = "DUP"
            order.OrderItems.Add(oi)
        Next
        Assert.False(Order.AddNew(partner, pc, order, mdb, True))
        Assert.Null(Order.Retrieve(pc, "O3", PersistenceDepthEnum.None, mdb))
    End Sub

End Class
