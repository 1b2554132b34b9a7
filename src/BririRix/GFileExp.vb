' Writes text lines to one file whose path and encoding come from Init, and reports write failures
' through the shared GGEXPI.Error object instead of throwing. TraceLine filters messages against
' the maximum level kept for trace files. Each message it keeps is shown on frmWorking and
' appended to the file after a timestamp. Init must run before any write, since the path and
' encoding are only set there.
Imports System.IO

Public Class GFileExp
    Private mvarEncodingMode As GDeclaration.EEncodingMode = GDeclaration.EEncodingMode.ANSI
    Private mvarTraceLevelMax As GDeclaration.ETraceLevel
    Private mvarFileType As GDeclaration.EFileType
    Private mvarPath As String

    Public ReadOnly Property Path() As String
        Get
            Path = mvarPath
        End Get
    End Property
    Public Function Show(ByRef AdditionalTitle As String) As Boolean
        Dim frm As New frmFileExp
        frm.FileType = mvarFileType
        frm.FilePath = mvarPath
        frm.AdditionalTitle = AdditionalTitle
        frm.ShowDialog()
    End Function
    ''' <summary>
    ''' The trace maximum is stored only for EFTTrace. For any other type it keeps its previous
    ''' value, which on a new object is ETLNone (0).
    ''' </summary>
    Public Sub Init(ByRef Path As String, ByRef FileType As GDeclaration.EFileType, ByVal EncodingMode As GDeclaration.EEncodingMode, Optional ByRef TraceLevelMax As GDeclaration.ETraceLevel = GDeclaration.ETraceLevel.ETLNone)
        mvarPath = Path
        mvarFileType = FileType
        mvarEncodingMode = EncodingMode
        If FileType = GDeclaration.EFileType.EFTTrace Then
            mvarTraceLevelMax = TraceLevelMax
        End If
    End Sub
    Public Sub TraceLine(ByRef s As String, ByRef Level As GDeclaration.ETraceLevel)
        ' Example: with a maximum of ETLExport (2), a level-2 message is shown and written while a
        ' level-3 message is dropped; with ETLNone, only level-0 messages pass.
        If Level <= mvarTraceLevelMax Then
            frmWorking.DefInstance.WriteLine_Renamed(s)
            WriteLine_Renamed(CStr(Now) & " " & s)
        End If
    End Sub
    Private Enum EGFileExp
        EWriteError = 0
    End Enum
    ''' <summary>
    ''' Opens the file in append mode for each line and closes it at once, so every line is on disk
    ''' when this returns. On any exception it records a Fatal error with the path and the exception
    ''' message, then returns False.
    ''' </summary>
    Public Function WriteLine_Renamed(ByRef s As String) As Boolean
        Try
            Using sw As New StreamWriter(mvarPath, True, GetEncoding)
                sw.WriteLine(s)
                sw.Flush()
                sw.Close()
            End Using
            WriteLine_Renamed = True
        Catch ex As Exception
            BririRix.GGlobal.GGEXPI.Error.Init(BririRix.GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGFileExp, EGFileExp.EWriteError, GBasic.GDeclaration.EErrorLevel.Fatal, "GFileExp", "WriteLine", mvarPath, ex.Message)
            WriteLine_Renamed = False
        End Try
    End Function
    ''' <summary>
    ''' Opening with append False creates the file or empties an existing one; failures are reported
    ''' the same way as in WriteLine_Renamed.
    ''' </summary>
    Public Function CreateEmptyFile() As Boolean
        Try
            Dim sw As New StreamWriter(mvarPath, False, GetEncoding)
            sw.Close()
            CreateEmptyFile = True
        Catch ex As Exception
            BririRix.GGlobal.GGEXPI.Error.Init(BririRix.GGlobal.MMessage, GDeclaration.EGGEXPDomain.EGGEXPDGFileExp, EGFileExp.EWriteError, GBasic.GDeclaration.EErrorLevel.Fatal, "GFileExp", "CreateEmptyFile", mvarPath, ex.Message)
            CreateEmptyFile = False
        End Try
    End Function
    ''' <summary>
    ''' ANSI and any unlisted value fall to Encoding.Default, the system's default encoding.
    ''' </summary>
    Private Function GetEncoding() As System.Text.Encoding
        Select Case mvarEncodingMode
            Case GDeclaration.EEncodingMode.Unicode
                GetEncoding = System.Text.Encoding.Unicode
            Case GDeclaration.EEncodingMode.UTF8
                GetEncoding = System.Text.Encoding.UTF8
            Case Else
                GetEncoding = System.Text.Encoding.Default
        End Select
    End Function
End Class
