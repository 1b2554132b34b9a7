''' <summary>
''' The texts of GuiData's windows: an editor with many fields reads as words from its catalogue.
''' </summary>
Partial Public Class GuiDataTests

    ''' <summary>The texts of Parent's controls, their items and those of their children.</summary>
    Private Shared Iterator Function ShownTexts(ByVal Parent As Control) As IEnumerable(Of String)
        For Each Child As Control In Parent.Controls
            Yield Child.Text
            If TypeOf Child Is ComboBox Then
                For Each Item As Object In CType(Child, ComboBox).Items
                    Yield CType(Child, ComboBox).GetItemText(Item)
                Next
            End If
            For Each Text As String In ShownTexts(Child)
                Yield Text
            Next
        Next
    End Function

    <Fact>
    Public Sub TheCurrencyEditorOpenedFromItsListShowsNoCatalogueKeyButInItsTitle()
        StartMainWindow()
        Dim List As New frmCurrencyList
        List.Show()
        Application.DoEvents()
        List.cmdNew.PerformClick()
        Application.DoEvents()
        Dim Editor As mdiCurrency = GGlobal.mdiMainForm.MDIs.OfType(Of mdiCurrency)().Single()
        Dim Keys As String() = ShownTexts(Editor).Where(Function(t) Text.RegularExpressions.Regex.IsMatch(t, "GM\w+ \d+\.\d+")).ToArray()
        Assert.True(Keys.Length = 0, String.Join(" | ", Keys))
        Assert.True(boxes.Count = 0, String.Join(" | ", boxes))
        Editor.Close()
    End Sub
End Class
