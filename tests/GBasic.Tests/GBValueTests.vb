''' <summary>
''' The null of the value wrappers: what a NULL column gives and how it goes back to SQL.
''' </summary>
Public Class GBValueTests

    <Fact>
    Public Sub NullColumnsStayNullUntilAValueIsSet()
        Dim amount As New GBDouble(5)
        amount.SQLToVB(DBNull.Value)
        Assert.True(amount.DoubleIsNull())
        Assert.Equal(0.0, amount.Value)
        Assert.Equal("NULL", amount.VBtoSQL())
        amount.Value = 2.5
        Assert.Equal("2.5", amount.VBtoSQL())
        Dim d As New GBDate
        d.SQLToVB(DBNull.Value)
        Assert.True(d.DateIsNull())
        Assert.Equal("NULL", d.DateTimeVBtoSQL())
    End Sub

End Class
