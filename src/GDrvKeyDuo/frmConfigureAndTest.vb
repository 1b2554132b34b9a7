''' <summary>
''' A configuration and test dialog for a key detector device on a serial port and for firmware
''' updates of the printer held in ObjPr. On load, button captions come from the message tables. The
''' Read and Version buttons each open their own connection through OpenPortKD inside a Using block,
''' so the port is closed when the click ends. Update Firmware works through ObjPr, which the caller
''' must set before that button is used. Every result is appended as text lines to txtDisplay
''' through the Display overloads.
''' </summary>
Friend Class frmConfigureAndTest
	Inherits System.Windows.Forms.Form
    Public ObjPr As KeyDuoPrinterDriver
    Private Password As String

    ''' <summary>
    ''' These values are passed as the second argument to FindMessage, with 0 as the first, to fetch
    ''' the title and button captions.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EcmdRead = 1
        EApplicationIDCardOK = 3
        EApplicationIDCardNotOK = 4
        EcmdVersion = 5
        ECmdUpdateFirmware = 6
    End Enum

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Me.Close()
    End Sub

    Private Sub frmConfigureAndTest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        LoadMessage()

    End Sub

    Private Sub LoadMessage()

        ' The Cancel caption comes from the global translator, not from this form's message table.
        cmdClose.Text = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(GUI.GDeclaration.EGGUIDglobalMessages.EGUCancel)
        Text = GGlobal.MMessage.FindMessage(0, ELabel.ETitle)

        cmdRead.Text = GGlobal.MMessage.FindMessage(0, ELabel.EcmdRead)
        CmdVersion.Text = GGlobal.MMessage.FindMessage(0, ELabel.EcmdVersion)
        cmdUpdateFirmware.Text = GGlobal.MMessage.FindMessage(0, ELabel.ECmdUpdateFirmware)
    End Sub

    Private Function OpenPortKD() As KeyDetectorLib.BLLKDLib

        ' NumPortKD holds the COM number and the port enum is one lower: COM3 gives 2. The link
        ' runs at 19200 baud.
        Dim objKDLib As New KeyDetectorLib.BLLKDLib(CType(0 + GGlobal.NumPortKD - 1, KeyDetectorLib.KDLibPort), 19200)
        Try
            objKDLib.Connect()
        Catch ex As Exception
            MsgBox("Error OpenPort KeyDetector  COM" & GGlobal.NumPortKD & vbCrLf & ex.Message)
            ' After a failed connect, the object is disposed here and Nothing is returned. Callers
            ' test for Nothing and stop without another message.
            objKDLib.Dispose()
            Return Nothing
        End Try
        Return objKDLib
    End Function

    Private Sub cmdRead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRead.Click


        ' Using accepts Nothing and then skips Dispose, so the early Exit Sub below is allowed.
        Using objKDLib As KeyDetectorLib.BLLKDLib = OpenPortKD()

            If objKDLib Is Nothing Then
                Exit Sub
            End If
            Dim dir As KeyDetectorLib.Directory
            Try

                dir = objKDLib.ReadDirectory( _
                    KeyDetectorLib.ReadingUnit.RdgDU_KeyCard, _
                    GSDControl.GAccessControl.GetBllReadFlags())

            Catch ex As Exception

                ' Errors are shown as device status text in the display rather than a message box.
                ' Exit Sub still leaves the Using block, so the port is disposed.
                Dim infoError As GDevice.DevStatusAndInfo = New GDevice.DevStatusAndInfo(ex)
                Display(infoError.ToString)
                Exit Sub
            End Try

            Display(dir.Descriptor.ToStringWithLuhnNumber)

            For Each prop As GSDKeyD.DisplayProperty In GSDKeyD.GKDEncode.GetSerialNumberInfo(dir)
                ' The tab and the 25-character padding align the colons of all serial number
                ' properties.
                Display(vbTab & prop.Name.PadRight(25) & ": " & prop.Value)
            Next

            For Each entry As KeyDetectorLib.DirectoryEntry In dir.Entries

                ' Writes one line per directory entry: layer, then application and company
                ' numbers.
                Display("  Level {0}: {1} - {2}", entry.LayerNumber, _
                    entry.ApplicationNumber, entry.CompanyNumber)
            Next

        End Using
    End Sub

    Private Sub Display(ByVal msg As String)
        txtDisplay.AppendText(msg & vbCrLf)
    End Sub

    ''' <summary>
    ''' The text is used as a String.Format pattern, so any literal braces in it must be doubled.
    ''' </summary>
    Private Sub Display(ByVal format As String, ByVal ParamArray [params]() As Object)
        Display(String.Format(format, [params]))
    End Sub
    Private Sub CmdVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdVersion.Click

        Using objKDLib As KeyDetectorLib.BLLKDLib = OpenPortKD()

            If objKDLib Is Nothing Then
                Exit Sub
            End If


            Dim Line As String
            Cursor = Cursors.WaitCursor
            txtDisplay.ResetText()
            ' Lets the cleared text and the wait cursor paint before the serial calls block the UI
            ' thread.
            Application.DoEvents()
            ' Shows two version strings, read with indexes 0 and 1.
            For Idx As Integer = 0 To 1
                Line = objKDLib.GetKDVersion(Idx) & " "
                Display(Line)
            Next Idx


        End Using

        Cursor = Cursors.Default
    End Sub

    Private Sub cmdUpdateFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdateFirmware.Click
        Dim Dialog As New OpenFileDialog

        Dialog.InitialDirectory = ObjPr.Printer.PrinterType.GetFirmwareUpdateDirectory
        ' Matches KM plus six characters, with an extension that starts with O70.
        Dialog.Filter = "(KM??????.O70*)|KM??????.O70*"
        If Dialog.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim Res As Boolean

        Cursor = Cursors.WaitCursor
        Res = GDevice.frmFirmwareUpdate.UpdateSingleFirmware(Me.ObjPr, New GDevice.GFirmwareUpdate(Dialog.FileName))
        ' The clicked button is passed as sender so that its caption prefixes the outcome line.
        DisplayResultMessage(sender, Res, Nothing)


        Cursor = Cursors.Default
    End Sub

    Private Sub DisplayResultMessage(ByVal sender As Object, ByVal success As Boolean, ByVal info As String)

        Dim control As Windows.Forms.Control = TryCast(sender, Windows.Forms.Control)
        ' If sender is not a control, no caption is available and nothing is displayed.
        If control Is Nothing Then
            Exit Sub
        End If
        Dim message As String
        Dim messageResult As GUI.GDeclaration.EGGUIDglobalMessages
        If success Then
            messageResult = GUI.GDeclaration.EGGUIDglobalMessages.EGUSucceeded
        Else
            messageResult = GUI.GDeclaration.EGGUIDglobalMessages.EGUFailed
        End If
        ' The result has the form caption, then " : ", then Succeeded or Failed; a non-empty info
        ' is added after " - ".
        message = UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetCleanMessage(control.Text) & " : " & UpgradeSupport.GUIGUIGlobal_definst.GU.Translator.GetGlobalMessage(messageResult)

        If Not String.IsNullOrEmpty(info) Then
            message = message & " - " & info
        End If

        Display(message)
    End Sub

End Class
