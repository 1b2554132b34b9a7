Public Class GMMessageTests

    <Fact>
    Public Sub MissingTextShowsItsKey()
        Dim messages As New GMMessage
        Assert.True(messages.Init("C:\G7\Message\GMNoSuchCatalogue.mdb"))
        Assert.Equal("GMNoSuchCatalogue 12.3", messages.FindMessage(12, 3))
        Dim m As GMessage = Nothing
        Assert.False(messages.FindFirstMessage(12, m))
    End Sub

End Class
