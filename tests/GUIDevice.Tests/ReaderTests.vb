' The reader window, on the device program of GUIDeviceTests' fixture.
Partial Public Class GUIDeviceTests

    <Fact>
    Public Sub ANewReaderWhoseSaveFailsStaysOpenAndIsSavedOnceByTheNextOK()
        ' GDevice.ini can't be written (a folder holds its name): OK shows the error and the new
        ' bar-code reader's window stays open; once the file can be written, OK saves one reader.
        Dim ini As String = Path.Combine(F.Root, "LocalIni", "S1", "GDevice.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        Dim keptIni As Byte() = If(File.Exists(ini), File.ReadAllBytes(ini), Nothing)
        File.Delete(ini)
        Directory.CreateDirectory(ini)
        mdiReader.ShowNew(GDevice.GReaderType.GetKnownReaderType(GDevice.GDeclaration.EReaderType.ERDBarCode))
        Dim box As mdiReader = Assert.IsType(Of mdiReader)(GGlobal.FormToShow)
        Try
            box.Show()
            Application.DoEvents()
            box._optConnect_2.Checked = True
            Assert.True(box.cmdOK.Enabled)
            Dim errorShown As Boolean
            WhenShown(Function(shown)
                          If shown.GetType().Name <> "frmError" Then Return False
                          errorShown = True
                          shown.Close()
                          Return True
                      End Function)
            box.cmdOK.PerformClick()
            Assert.True(errorShown)
            Assert.True(box.Visible)

            Directory.Delete(ini)
            box.cmdOK.PerformClick()
            Assert.False(box.Visible)
            Assert.Contains("NumberOfReader=1" & vbCrLf, F.Saved())
            Assert.Contains("[Reader1]" & vbCrLf & "Type=" & CInt(GDevice.GDeclaration.EReaderType.ERDBarCode) & vbCrLf, F.Saved())
        Finally
            box.Dispose()
            For Each made As GDevice.GReader In GDevice.GReader.GetAllReaders()
                made.Delete()
            Next
            If Directory.Exists(ini) Then Directory.Delete(ini)
            If keptIni IsNot Nothing Then File.WriteAllBytes(ini, keptIni) Else File.Delete(ini)
        End Try
    End Sub

End Class
