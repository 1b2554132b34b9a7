''' <summary>
''' Start of the export tool: initialises the export component and opens the batch list.
''' </summary>
Module Start
    Sub Main()
        Application.EnableVisualStyles()
        If BririRixGlobal_definst.GGEXP.Init(False) Then
            BririRixGlobal_definst.GGEXP.ShowBatchList()
        End If
    End Sub
End Module
