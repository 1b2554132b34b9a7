' Shows the logs kept under GPath\History\Caller, one dated subfolder per entry, and lets the user
' view an entry's log.txt or delete the whole folder after confirming. The caller sets Caller,
' Title and optionally ic before the form loads. Load fills the list, selecting an entry checks
' the file and stores its path in currentFile, and that field then decides whether Show can
' display anything and whether Delete runs.
Imports System.IO
Imports GBasic
Imports GDeclaration

Public Class frmLogViewer

    ''' <summary>
    ''' Subfolder name under History; every path in the form is built from it, so it must be set
    ''' before Load.
    ''' </summary>
    Public Caller As String
    Public Title As String
    ''' <summary>
    ''' Left Nothing, the form keeps its default icon.
    ''' </summary>
    Public ic As System.Drawing.Icon = Nothing

    ''' <summary>
    ''' Full path of the selected entry's log.txt, or empty when nothing is selected or the file is
    ''' not accessible.
    ''' </summary>
    Private currentFile As String

    Private Sub frmLogViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        currentFile = String.Empty
        LoadMessage()
        Loadlstdate()
        UpdateContext()
    End Sub

    Private Sub LoadMessage()
        With GGlobal.GUII.Translator
            cmdClose.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUClose)
            cmdShow.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUDisplay)
            cmdReset.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
        End With
        Me.Text = Title
        If Not ic Is Nothing Then
            Me.Icon = ic
        End If
    End Sub

    Private Sub Loadlstdate()
        Dim CurrentDir As String = ""
        Dim found As Boolean
        Dim fm As New GBasic.GDirectory
        Dim lst As GBasic.GItem
        Dim strFullDates As String
        lstDate.Items.Clear()

        Dim lstFullDates As New List(Of String)

        fm.Root = GBGlobal.GB.GPath & "\History\" & Caller
        ' Folder names come back without their path; the search runs until the Find call reports
        ' no more.
        found = fm.FindFirstSubDirectoryWithoutPath(CurrentDir)

        While found
            lstFullDates.Add(CurrentDir)
            found = fm.FindNextSubDirectoryWithoutPath(CurrentDir)
        End While

        ' Lists the folders in the reverse of the order the directory search returned them.
        lstFullDates.Reverse()

        For Each CurrentDir In lstFullDates
            strFullDates = formatDateFromDirName(CurrentDir)
            ' Folders whose names do not parse as a date are left out; Code keeps the raw folder
            ' name for building paths and Label holds the text shown.
            If Not String.IsNullOrEmpty(strFullDates) Then
                lst = New GBasic.GItem

                lst.Code = CurrentDir
                lst.Label = strFullDates
                lstDate.Items.Add(lst)
            End If
        Next
    End Sub

    Private Function formatDateFromDirName(ByVal DirName As String) As String
        ' Characters 0-3 are the year, 4-5 month, 6-7 day, 8-9 hour and 10-11 minute; the last two
        ' are never read.
        If DirName.Length <> 14 Then
            Return String.Empty
        End If

        Dim strStub As String
        Dim intYear As Integer
        Dim intMonth As Integer
        Dim intDay As Integer
        Dim intHour As Integer
        Dim intMin As Integer
        Dim dt As Date

        strStub = DirName.Substring(0, 4)
        If Not Integer.TryParse(strStub, intYear) Then
            Return String.Empty
        End If

        strStub = DirName.Substring(4, 2)
        If Not Integer.TryParse(strStub, intMonth) Then
            Return String.Empty
        End If

        strStub = DirName.Substring(6, 2)
        If Not Integer.TryParse(strStub, intDay) Then
            Return String.Empty
        End If

        strStub = DirName.Substring(8, 2)
        If Not Integer.TryParse(strStub, intHour) Then
            Return String.Empty
        End If

        strStub = DirName.Substring(10, 2)
        If Not Integer.TryParse(strStub, intMin) Then
            Return String.Empty
        End If

        dt = New Date(intYear, intMonth, intDay, intHour, intMin, 0)

        ' "G" is the culture's short date plus long time, so seconds always show as zero.
        Return dt.ToString("G")
    End Function


    Private Sub UpdateContext()
        ' Show needs an accessible log file, while Delete is enabled by any selection.
        cmdShow.Enabled = Not String.IsNullOrEmpty(currentFile)
        cmdReset.Enabled = lstDate.SelectedIndex <> -1
    End Sub

    Private Sub lstDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDate.DoubleClick
        DisplayText()
    End Sub


    Private Sub lstDate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDate.SelectedIndexChanged
        ' Setting SelectedIndex to -1 after a delete raises this event, so it returns here.
        If lstDate.SelectedIndex = -1 Then
            Exit Sub
        End If
        Dim itm As GBasic.GItem = lstDate.SelectedItem
        Dim strFilename As String

        strFilename = GBGlobal.GB.GPath & "\History\" & Caller & "\" & itm.Code & "\log.txt"
        Dim bfi As New GBasicFile
        bfi.Path = strFilename

        If bfi.IsAccessible Then
            currentFile = strFilename
        Else
            currentFile = String.Empty
        End If
        ' Clears the previous entry's text so it is not taken for the new selection's log.
        txtLog.Text = String.Empty

        UpdateContext()
    End Sub

    Private Sub DisplayText()
        If String.IsNullOrEmpty(currentFile) Then
            Exit Sub
        End If

        ' A failed read is ignored and the text box keeps its current content.
        Try
            txtLog.Text = My.Computer.FileSystem.ReadAllText(currentFile)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShow.Click
        DisplayText()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        If lstDate.SelectedIndex = -1 Then
            Exit Sub
        End If

        ' Kept before the dialog so the same item is removed once its folder is deleted.
        Dim intIndex As Integer = lstDate.SelectedIndex

        ' Deletion goes ahead only when the selected entry's log file was found accessible.
        If String.IsNullOrEmpty(currentFile) Then
            Exit Sub

        End If

        Dim itm As GBasic.GItem = lstDate.SelectedItem
        Dim strTxt As String

        strTxt = GGlobal.GUII.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUClear) & " " & itm.Label
        If MsgBox(strTxt, vbOKCancel + vbQuestion, Title) = vbOK Then
            ' Removes the entire dated folder, then clears the list entry, text and currentFile so
            ' both buttons disable.
            My.Computer.FileSystem.DeleteDirectory(GBasic.GBGlobal.GB.GPath & "\History\" & Caller & "\" & itm.Code, FileIO.DeleteDirectoryOption.DeleteAllContents)
            lstDate.Items.RemoveAt(intIndex)
            lstDate.SelectedIndex = -1
            txtLog.Text = String.Empty
            currentFile = String.Empty
            UpdateContext()
        End If
    End Sub
End Class
