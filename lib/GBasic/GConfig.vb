''' <summary>
''' An ini file (sections [Name], lines Key=Value). Every read and write goes to the file, as the
''' Windows profile calls did; names of sections and keys are compared without case.
''' </summary>
Public Class GConfig

    Private mFileName As String

    ''' <summary>
    ''' Once asked to keep the file open between calls; every call here reads or writes the file
    ''' whatever it says.
    ''' </summary>
    Public bUseOpenFile As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal FileName As String)
        Init(FileName)
    End Sub

    Public Sub New(ByVal FileName As String, ByVal UseOpenFile As Boolean)
        Init(FileName)
        bUseOpenFile = UseOpenFile
    End Sub

    Public Sub Init(ByVal FileName As String)
        mFileName = FileName
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return mFileName
        End Get
    End Property

    ''' <summary>
    ''' Reads Key of Section into Value. A missing file, section or key gives the default, sets
    ''' NotFound and returns False.
    ''' </summary>
    Public Function ReadString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByRef Value As String, Optional ByRef NotFound As Boolean = False) As Boolean
        Dim lines As List(Of String) = ReadLines()
        Dim index As Integer = FindKey(lines, Section, Key)
        If index < 0 Then
            Value = DefaultValue
            NotFound = True
            Return False
        End If
        Dim line As String = lines(index)
        Value = line.Substring(line.IndexOf("="c) + 1).Trim()
        NotFound = False
        Return True
    End Function

    ''' <summary>
    ''' ReadString for values of any length (the Windows profile call cut them at its buffer).
    ''' </summary>
    Public Function ReadExtendedString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String, ByRef Value As String, Optional ByRef NotFound As Boolean = False) As Boolean
        Return ReadString(Section, Key, DefaultValue, Value, NotFound)
    End Function

    Public Function ReadBoolean(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Boolean, ByRef Value As Boolean, Optional ByRef NotFound As Boolean = False) As Boolean
        Dim s As String = Nothing
        If Not ReadString(Section, Key, "", s, NotFound) Then
            Value = DefaultValue
            Return False
        End If
        ' Written as True/False, but 1/0 and -1 are read too.
        Select Case s.ToUpperInvariant()
            Case "TRUE", "1", "-1", "YES", "Y"
                Value = True
            Case "FALSE", "0", "NO", "N", ""
                Value = False
            Case Else
                Value = DefaultValue
                Return False
        End Select
        Return True
    End Function

    Public Function ReadLong(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Integer, ByRef Value As Integer, Optional ByRef NotFound As Boolean = False) As Boolean
        Dim s As String = Nothing
        Dim n As Integer
        If ReadString(Section, Key, "", s, NotFound) AndAlso Integer.TryParse(s, n) Then
            Value = n
            Return True
        End If
        Value = DefaultValue
        Return False
    End Function

    ''' <summary>
    ''' A VB6 Integer: 16 bits.
    ''' </summary>
    Public Function ReadInteger(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Short, ByRef Value As Short, Optional ByRef NotFound As Boolean = False) As Boolean
        Dim n As Integer
        Dim found As Boolean = ReadLong(Section, Key, DefaultValue, n, NotFound) AndAlso n >= Short.MinValue AndAlso n <= Short.MaxValue
        Value = If(found, CShort(n), DefaultValue)
        Return found
    End Function

    Public Function ReadDouble(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Double, ByRef Value As Double, Optional ByRef NotFound As Boolean = False) As Boolean
        Dim s As String = Nothing
        Dim d As Double
        If ReadString(Section, Key, "", s, NotFound) AndAlso Double.TryParse(s.Replace(","c, "."c), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
            Value = d
            Return True
        End If
        Value = DefaultValue
        Return False
    End Function

    ''' <summary>
    ''' Sets Key of Section to Value, adding the section and the key where they are missing.
    ''' </summary>
    Public Function WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        Dim lines As List(Of String) = ReadLines()
        Dim index As Integer = FindKey(lines, Section, Key)
        If index >= 0 Then
            lines(index) = Key & "=" & Value
        Else
            Dim first As Integer, last As Integer
            If FindSection(lines, Section, first, last) Then
                ' After the section's last non-blank line.
                Dim at As Integer = last
                While at > first AndAlso lines(at - 1).Trim() = ""
                    at -= 1
                End While
                lines.Insert(at, Key & "=" & Value)
            Else
                lines.Add("[" & Section & "]")
                lines.Add(Key & "=" & Value)
            End If
        End If
        Return WriteLines(lines)
    End Function

    Public Function WriteBoolean(ByVal Section As String, ByVal Key As String, ByVal Value As Boolean) As Boolean
        Return WriteString(Section, Key, If(Value, "True", "False"))
    End Function

    Public Function WriteLong(ByVal Section As String, ByVal Key As String, ByVal Value As Integer) As Boolean
        Return WriteString(Section, Key, CStr(Value))
    End Function

    Public Function WriteInteger(ByVal Section As String, ByVal Key As String, ByVal Value As Integer) As Boolean
        Return WriteString(Section, Key, CStr(Value))
    End Function

    ''' <summary>
    ''' A date and time, written yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Public Function WriteDate(ByVal Section As String, ByVal Key As String, ByVal Value As Date) As Boolean
        Return WriteString(Section, Key, Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
    End Function

    Public Function ReadDate(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Date, ByRef Value As Date, Optional ByRef NotFound As Boolean = False) As Boolean
        Dim s As String = Nothing
        Dim d As Date
        If ReadString(Section, Key, "", s, NotFound) AndAlso Date.TryParse(s, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
            Value = d
            Return True
        End If
        Value = DefaultValue
        Return False
    End Function

    Public Function WriteDouble(ByVal Section As String, ByVal Key As String, ByVal Value As Double) As Boolean
        Return WriteString(Section, Key, Value.ToString(Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' Writes Keys(0 to Count-1) with Values(0 to Count-1) into Section.
    ''' </summary>
    Public Function WriteSection(ByVal Section As String, ByVal Count As Short, ByVal Keys() As String, ByVal Values() As String) As Boolean
        For i As Integer = 0 To Count - 1
            If Not WriteString(Section, Keys(i), Values(i)) Then Return False
        Next
        Return True
    End Function

    Public Function DeleteKey(ByVal Section As String, ByVal Key As String) As Boolean
        Dim lines As List(Of String) = ReadLines()
        Dim index As Integer = FindKey(lines, Section, Key)
        If index < 0 Then Return False
        lines.RemoveAt(index)
        Return WriteLines(lines)
    End Function

    Public Function DeleteSection(ByVal Section As String) As Boolean
        Dim lines As List(Of String) = ReadLines()
        Dim first As Integer, last As Integer
        If Not FindSection(lines, Section, first, last) Then Return False
        lines.RemoveRange(first - 1, last - first + 1)
        Return WriteLines(lines)
    End Function

    ''' <summary>
    ''' The keys of Section, in file order, with their values.
    ''' </summary>
    Public Function ReadSection(ByVal Section As String, ByRef Keys As Collection) As Boolean
        Keys = New Collection
        Dim entries As List(Of KeyValuePair(Of String, String)) = SectionEntries(Section)
        If entries Is Nothing Then Return False
        For Each e As KeyValuePair(Of String, String) In entries
            If Not Keys.Contains(e.Key) Then Keys.Add(e.Value, e.Key)
        Next
        Return True
    End Function

    ''' <summary>
    ''' The keys of Section and their values in two arrays (from 0), Count long.
    ''' </summary>
    Public Function ReadSection(ByVal Section As String, ByRef Count As Short, ByRef Keys() As String, ByRef Values() As String) As Boolean
        Dim entries As List(Of KeyValuePair(Of String, String)) = SectionEntries(Section)
        If entries Is Nothing Then
            Count = 0
            Keys = Nothing
            Values = Nothing
            Return False
        End If
        Count = CShort(entries.Count)
        ReDim Keys(entries.Count - 1)
        ReDim Values(entries.Count - 1)
        For i As Integer = 0 To entries.Count - 1
            Keys(i) = entries(i).Key
            Values(i) = entries(i).Value
        Next
        Return True
    End Function

    ''' <summary>
    ''' The keys of Section of the file FileName with their values; Nothing when the section is
    ''' missing.
    ''' </summary>
    Public Function ReadSection(ByVal FileName As String, ByVal Section As String) As Dictionary(Of String, String)
        Init(FileName)
        Dim entries As List(Of KeyValuePair(Of String, String)) = SectionEntries(Section)
        If entries Is Nothing Then Return Nothing
        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each e As KeyValuePair(Of String, String) In entries
            If Not values.ContainsKey(e.Key) Then values.Add(e.Key, e.Value)
        Next
        Return values
    End Function

    Private Function SectionEntries(ByVal Section As String) As List(Of KeyValuePair(Of String, String))
        Dim lines As List(Of String) = ReadLines()
        Dim first As Integer, last As Integer
        If Not FindSection(lines, Section, first, last) Then Return Nothing
        Dim entries As New List(Of KeyValuePair(Of String, String))
        For i As Integer = first To last - 1
            Dim p As Integer = lines(i).IndexOf("="c)
            If p > 0 AndAlso Not lines(i).TrimStart().StartsWith(";") Then
                entries.Add(New KeyValuePair(Of String, String)(lines(i).Substring(0, p).Trim(), lines(i).Substring(p + 1).Trim()))
            End If
        Next
        Return entries
    End Function

    ' UTF-8 written without a byte order mark, which other readers of the file (unixODBC) would
    ' take for text.
    Private Shared ReadOnly IniEncoding As New Text.UTF8Encoding(False)

    Private Function ReadLines() As List(Of String)
        If mFileName Is Nothing OrElse Not File.Exists(mFileName) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(mFileName, IniEncoding))
    End Function

    Private Function WriteLines(ByVal lines As List(Of String)) As Boolean
        Try
            File.WriteAllLines(mFileName, lines.ToArray(), IniEncoding)
            Return True
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lines first to last-1 are the body of Section (first is the line after its header).
    ''' </summary>
    Private Shared Function FindSection(ByVal lines As List(Of String), ByVal Section As String, ByRef first As Integer, ByRef last As Integer) As Boolean
        first = -1
        For i As Integer = 0 To lines.Count - 1
            Dim t As String = lines(i).Trim()
            If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                If first >= 0 Then
                    last = i
                    Return True
                End If
                If String.Equals(t.Substring(1, t.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase) Then first = i + 1
            End If
        Next
        last = lines.Count
        Return first >= 0
    End Function

    Private Shared Function FindKey(ByVal lines As List(Of String), ByVal Section As String, ByVal Key As String) As Integer
        Dim first As Integer, last As Integer
        If Not FindSection(lines, Section, first, last) Then Return -1
        For i As Integer = first To last - 1
            Dim p As Integer = lines(i).IndexOf("="c)
            If p > 0 AndAlso String.Equals(lines(i).Substring(0, p).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

End Class
