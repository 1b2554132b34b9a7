''' <summary>
''' The input rules of the masked and numeric boxes.
''' </summary>
Public Class ControlTests

    ''' <summary>
    ''' Typing into a GMask as a user does (the key handler is protected).
    ''' </summary>
    Private Class TypedMask
        Inherits GXMask.GMask
        Public Sub Type(ByVal keys As String)
            For Each c As Char In keys
                OnKeyPress(New KeyPressEventArgs(c))
            Next
        End Sub
    End Class

    <Fact>
    Public Sub MaskPlacesTypedDigitsAroundLiteralsAndRefusesLetters()
        Dim msk As New TypedMask
        Dim changes As Integer
        AddHandler msk.Change, Sub(s, e) changes += 1
        msk.Mask = "##:##"
        ' Without PromptInclude the free places are left out of Text.
        Assert.Equal(":", msk.Text)
        msk.Type("1x2")
        Assert.Equal("12:", msk.Text)
        msk.Type("30")
        Assert.Equal("12:30", msk.Text)
        Assert.True(changes >= 4)
        ' Back frees the last digit, and the literal is skipped on the way.
        msk.Type(ChrW(Keys.Back))
        Assert.Equal("12:3", msk.Text)
    End Sub

    <Fact>
    Public Sub MaskFormatsAssignedTextAndUpperCasesWithoutUpperLower()
        Dim msk As New GXMask.GMask
        msk.Mask = "##/##/####"
        msk.Text = "12052020"
        Assert.Equal("12/05/2020", msk.Text)
        msk.Text = "1/2"
        Assert.Equal("12//", msk.Text)
        Dim code As New TypedMask
        code.UpperLower = False
        code.Mask = "AAAAA"
        code.Type("ab-c")
        Assert.Equal("ABC", code.Text)
    End Sub

    <Fact>
    Public Sub NumericShowsValuesThroughItsFormatAndSign()
        Dim num As New GXNumeric.GNumeric
        num.ViewFormat = "##,##0.0#"
        num.Text = Str(1234.5)
        Assert.Equal(1234.5.ToString("##,##0.0#"), CType(num, Windows.Forms.Control).Text)
        Assert.Equal(1234.5, CDbl(num.Text))
        num.Text = "-3"
        Assert.Equal("3.0", CType(num, Windows.Forms.Control).Text.Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, "."))
        num.Negative = True
        num.Text = "-3"
        Assert.Equal(-3.0, CDbl(num.Text))
        num.Text = "abc"
        Assert.Equal(0.0, CDbl(num.Text))
        num.GAllowEmpty = True
        num.Text = ""
        Assert.Equal("", num.Text)
    End Sub

    ''' <summary>
    ''' A list given another query shows that query's columns and rows only.
    ''' </summary>
    <Fact>
    Public Sub GridGivenAnotherQueryShowsItsColumnsOnly()
        Assert.True(GBasic.GBGlobal.GB.Init(False))
        Dim frm As New Form
        Dim grid As New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        frm.Controls.Add(grid)
        Dim list As New GUI.GTDBGrid(grid) With {.Req = "SELECT 'x' AS a"}
        list.Init("GData")
        list.Req = "SELECT 'y' AS b"
        list.Refresh()
        Assert.Equal({"b"}, grid.Columns.Cast(Of C1.Win.C1TrueDBGrid.C1DataColumn)().Select(Function(c) c.DataField))
        Assert.Equal("y", grid.Columns(0).CellText(0))
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' A year, month or day field holding letters or too large a number is invalid.
    ''' </summary>
    <Fact>
    Public Sub DatePartFieldsRefuseTextThatIsNoNumber()
        Dim gu As GUI.GGUI = New GUI.GUIGlobal().GU
        Assert.False(gu.IsYearFieldValid("abcd"))
        Assert.False(gu.IsMonthFieldValid("99999"))
        Assert.False(gu.IsDayFieldValid("1x"))
        Assert.True(gu.IsDayFieldValid("31"))
    End Sub

End Class
