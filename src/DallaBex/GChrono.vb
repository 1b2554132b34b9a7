''' <summary>
''' Closes the form when the BValid button is clicked; no other logic runs.
''' </summary>
Friend Class GChrono

    Private Sub BValid_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BValid.Click
        Me.Close()
    End Sub

End Class
