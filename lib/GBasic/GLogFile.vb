''' <summary>
''' A text file that lines are added to. A bare file name is a file of the folder Log of the
''' install root; the folders of the file are made when missing.
''' </summary>
Public Class GLogFile
    Implements IDisposable

    Private mFileName As String = ""

    Public Sub Init(ByVal FileName As String)
        If Path.GetFileName(FileName) = FileName Then FileName = GBGlobal.Instance.ConcatDirectoryFile(GBGlobal.Instance.GPath & "\Log", FileName)
        mFileName = FileName
        Directory.CreateDirectory(Path.GetDirectoryName(mFileName))
    End Sub

    Public Function GetFilePath() As String
        Return mFileName
    End Function

    ''' <summary>
    ''' Empties the file.
    ''' </summary>
    Public Sub Reset()
        File.WriteAllText(mFileName, "")
    End Sub

    ''' <summary>
    ''' Adds Message, after the date and time when WithDate, and ends the line when NewLine.
    ''' </summary>
    Public Sub Log(ByVal Message As String, Optional ByVal WithDate As Boolean = True, Optional ByVal NewLine As Boolean = True)
        Dim text As String = Message
        If WithDate Then text = Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text
        If NewLine Then text &= Environment.NewLine
        File.AppendAllText(mFileName, text)
    End Sub

    ''' <summary>
    ''' Every Log writes through to the file, so there is nothing left to close.
    ''' </summary>
    Public Sub CloseLog()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseLog()
    End Sub

End Class
