''' <summary>
''' A dialog opened and answered as a user does (needs a display: run under xvfb-run).
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Once the dialog is up, types Text into its field Field and presses Button.
    ''' </summary>
    Private Shared Sub Answer(ByVal Field As String, ByVal Text As String, ByVal ParamArray Buttons As String())
        Dim timer As New Timer With {.Interval = 200}
        Dim step_ As Integer = 0
        AddHandler timer.Tick,
            Sub(s, e)
                Dim dialog As Form = Form.ActiveForm
                If dialog Is Nothing AndAlso Application.OpenForms.Count > 0 Then dialog = Application.OpenForms(Application.OpenForms.Count - 1)
                If dialog Is Nothing Then Return
                If step_ = 0 Then dialog.Controls(Field).Text = Text
                If step_ < Buttons.Length Then CType(dialog.Controls(Buttons(step_)), Button).PerformClick()
                step_ += 1
                If step_ >= Buttons.Length Then timer.Stop()
            End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub AskIntegerReturnsTheNumberTypedWithinItsRange()
        Dim gu As GUI.GGUI = New GUI.GUIGlobal().GU
        Dim value As Integer = 5
        Answer("mskValue", "7", "cmdOK")
        Assert.Equal(DialogResult.OK, gu.AskInteger(1, 10, value))
        Assert.Equal(7, value)
    End Sub

    <Fact>
    Public Sub AskIntegerRefusesANumberOutOfRange()
        Dim gu As GUI.GGUI = New GUI.GUIGlobal().GU
        Dim value As Integer = 5
        ' OK does nothing while 99 is out of range; Cancel then closes and value stays.
        Answer("mskValue", "99", "cmdOK", "cmdCancel")
        Assert.Equal(DialogResult.Cancel, gu.AskInteger(1, 10, value))
        Assert.Equal(5, value)
    End Sub

    ''' <summary>
    ''' The list to choose from (the support of a layout's test print) shows OK and Cancel on their
    ''' panel, which Mono sized to no height from buttons anchored to its bottom; OK gives the item
    ''' chosen.
    ''' </summary>
    <Fact>
    Public Sub AskItemsShowsItsButtonsAndOKGivesTheItemChosen()
        Dim gu As GUI.GGUI = New GUI.GUIGlobal().GU
        Dim Outside As New List(Of String)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub(s, e)
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "frmItemList")
                If dialog Is Nothing Then Return
                timer.Stop()
                For Each b As Control In {dialog.Controls.Find("cmdOK", True)(0), dialog.Controls.Find("cmdCancel", True)(0)}
                    If Not b.Parent.ClientRectangle.Contains(b.Bounds) Then Outside.Add(b.Name & " " & b.Bounds.ToString() & " in " & b.Parent.Size.ToString())
                Next
                CType(dialog.Controls.Find("cmdOK", True)(0), Button).PerformClick()
            End Sub
        timer.Start()
        Assert.Equal(New Object() {"B"}, gu.AskItems(New GUI.AskItemsParams With {.List = {"A", "B"}, .DefaultSelectedItems = {"B"}}))
        Assert.Empty(Outside)
    End Sub

    ''' <summary>
    ''' The first item is chosen for the user, yet with nothing to choose (a layout's test print with
    ''' no support) the list opens empty and Cancel gives nothing.
    ''' </summary>
    <Fact>
    Public Sub AskItemsWithTheFirstChosenOpensOnAnEmptyList()
        Dim gu As GUI.GGUI = New GUI.GUIGlobal().GU
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub(s, e)
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "frmItemList")
                If dialog Is Nothing Then Return
                timer.Stop()
                CType(dialog.Controls.Find("cmdCancel", True)(0), Button).PerformClick()
            End Sub
        timer.Start()
        Try
            Assert.Empty(gu.AskItems(New GUI.AskItemsParams With {.List = New String() {}, .SelectFirstItem = True}))
        Finally
            timer.Stop()
        End Try
    End Sub

End Class
