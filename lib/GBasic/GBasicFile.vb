''' <summary>
''' A file given by its full path. Path may end in a pattern (*.jpg) for Delete.
''' </summary>
Public Class GBasicFile

    Public Path As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal Path As String)
        Me.Path = Path
    End Sub

    ''' <summary>
    ''' True when the file exists; WithError sets GB.Error when it does not.
    ''' </summary>
    Public Function IsAccessible(Optional ByVal WithError As Boolean = False) As Boolean
        If File.Exists(Path) Then Return True
        If WithError Then GBGlobal.Instance.Error.InitWithString(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMFile), GDeclaration.EErrorLevel.ELError, "GBasicFile", "IsAccessible", Path)
        Return False
    End Function

    Public Function Copy(ByVal Target As String, Optional ByVal Overwrite As Boolean = False) As Boolean
        Return GBGlobal.Instance.CopyFile(Path, Target, Overwrite)
    End Function

    ''' <summary>
    ''' Deletes the file, or every file that the pattern of Path matches.
    ''' </summary>
    Public Function Delete() As Boolean
        Try
            Dim name As String = IO.Path.GetFileName(Path)
            If name.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
                For Each f As String In Directory.GetFiles(GetDirPath(), name)
                    File.Delete(f)
                Next
                Return True
            End If
            If Not File.Exists(Path) Then Return False
            File.Delete(Path)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GBasicFile", "Delete", Path)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gives the file the name NewName in its folder.
    ''' </summary>
    Public Function Rename(ByVal NewName As String) As Boolean
        Dim target As String = IO.Path.Combine(GetDirPath(), NewName)
        Try
            File.Move(Path, target)
            Path = target
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            GBGlobal.Instance.Error.InitWithString(ex.Message, GDeclaration.EErrorLevel.ELError, "GBasicFile", "Rename", Path)
            Return False
        End Try
    End Function

    Public Function GetDirPath() As String
        Return IO.Path.GetDirectoryName(Path)
    End Function

    Public Function GetName() As String
        Return IO.Path.GetFileName(Path)
    End Function

    Public Function GetVersionNumber() As String
        Return Diagnostics.FileVersionInfo.GetVersionInfo(Path).FileVersion
    End Function

    Public Function IsReadOnly() As Boolean
        Return HasAttribute(FileAttributes.ReadOnly)
    End Function

    Public Function IsHidden() As Boolean
        Return HasAttribute(FileAttributes.Hidden)
    End Function

    Public Function IsArchive() As Boolean
        Return HasAttribute(FileAttributes.Archive)
    End Function

    Public Function IsSystem() As Boolean
        Return HasAttribute(FileAttributes.System)
    End Function

    Private Function HasAttribute(ByVal Attribute As FileAttributes) As Boolean
        Return (File.GetAttributes(Path) And Attribute) = Attribute
    End Function

    Public Function GetSize() As Long
        Return New FileInfo(Path).Length
    End Function

    ''' <summary>
    ''' When the file was last written.
    ''' </summary>
    Public Function GetFileDateTime() As GBDate
        Return New GBDate(File.GetLastWriteTime(Path))
    End Function

    Public Overrides Function ToString() As String
        Return Path
    End Function

End Class

''' <summary>
''' A folder (Root) and the walk through its files and subfolders.
''' </summary>
Public Class GDirectory

    Public Root As String = ""

    Private mFiles As IEnumerator(Of String)
    Private mSubDirectories As IEnumerator(Of String)

    Public Function IsAccessible(Optional ByVal WithError As Boolean = False) As Boolean
        Return GBGlobal.Instance.DirIsAccessible(Root, WithError)
    End Function

    ''' <summary>
    ''' Makes the folder and the folders above it that are missing.
    ''' </summary>
    Public Function Create() As Boolean
        Return GBGlobal.Instance.MakeDirectory(Root)
    End Function

    Public Function NumberOfFiles(Optional ByVal Pattern As String = "*.*") As Integer
        If Not Directory.Exists(Root) Then Return 0
        Return Directory.GetFiles(Root, Pattern).Length
    End Function

    ''' <summary>
    ''' The first file of Root that Pattern matches; Nothing when there is none.
    ''' </summary>
    Public Function FindFirstFile(Optional ByVal Pattern As String = "*.*") As GBasicFile
        If Not Directory.Exists(Root) Then Return Nothing
        mFiles = CType(Directory.GetFiles(Root, Pattern), IEnumerable(Of String)).GetEnumerator()
        Return FindNextFile()
    End Function

    Public Function FindNextFile() As GBasicFile
        If mFiles Is Nothing OrElse Not mFiles.MoveNext() Then Return Nothing
        Return New GBasicFile(mFiles.Current)
    End Function

    ''' <summary>
    ''' The name (without its path) of the first subfolder of Root; False when there is none.
    ''' </summary>
    Public Function FindFirstSubDirectoryWithoutPath(ByRef Name As String) As Boolean
        If Not Directory.Exists(Root) Then Return False
        Dim names As New List(Of String)
        For Each d As String In Directory.GetDirectories(Root)
            names.Add(Path.GetFileName(d))
        Next
        names.Sort(StringComparer.OrdinalIgnoreCase)
        mSubDirectories = names.GetEnumerator()
        Return FindNextSubDirectoryWithoutPath(Name)
    End Function

    Public Function FindNextSubDirectoryWithoutPath(ByRef Name As String) As Boolean
        If mSubDirectories Is Nothing OrElse Not mSubDirectories.MoveNext() Then Return False
        Name = mSubDirectories.Current
        Return True
    End Function

End Class

''' <summary>
''' The drives of the machine; the callers make one and use none of it.
''' </summary>
Public Class GDrive
End Class
