''' <summary>
''' A template: a file Template\&lt;Name&gt;.sql under GPath. Its first lines starting with "--"
''' describe it; the statements, ended by ";" at the end of a line, fill the GData database for
''' a new company, each ? standing for the company code.
''' </summary>
Public Class GTemplateData

    Public Name As String = ""
    Public Description As String = ""
    Public FileName As String = ""

    ''' <summary>
    ''' The templates in Template under GPath, by name; none when the folder does not exist.
    ''' </summary>
    Public Shared Function GetAllTemplates() As GTemplateData()
        Dim list As New List(Of GTemplateData)
        Dim folder As String = GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GPath, "Template")
        If System.IO.Directory.Exists(folder) Then
            Dim files() As String = System.IO.Directory.GetFiles(folder, "*.sql")
            Array.Sort(files, StringComparer.OrdinalIgnoreCase)
            For Each f As String In files
                Dim t As New GTemplateData
                t.FileName = f
                t.Name = System.IO.Path.GetFileNameWithoutExtension(f)
                For Each line As String In System.IO.File.ReadAllLines(f)
                    If Not line.StartsWith("--") Then Exit For
                    t.Description = (t.Description & " " & line.Substring(2).Trim).Trim
                Next
                list.Add(t)
            Next
        End If
        Return list.ToArray
    End Function

    ''' <summary>
    ''' Runs the statements in one transaction on a connection of its own (the program's is
    ''' closed meanwhile). False, with the error in GB.Error, when one fails: nothing is kept.
    ''' </summary>
    Public Function ApplyTemplate(ByVal CompanyCode As String) As Boolean
        Dim db As New GMDB
        Dim OK As Boolean = db.Init(GData.GDGlobal.GD.DSN)
        If OK Then
            db.BeginTransaction()
            For Each statement As String In System.Text.RegularExpressions.Regex.Split(System.IO.File.ReadAllText(FileName), ";[ \t]*\r?\n")
                Dim sql As String = System.Text.RegularExpressions.Regex.Replace(statement, "^\s*--.*$", "", System.Text.RegularExpressions.RegexOptions.Multiline).Trim.TrimEnd(";"c)
                If sql = "" Then Continue For
                Dim codes(sql.Split("?"c).Length - 2) As Object
                For i As Integer = 0 To codes.Length - 1
                    codes(i) = CompanyCode
                Next
                OK = db.ExecuteQuery(sql, codes)
                If Not OK Then Exit For
            Next
            db.EndTransaction(OK)
        End If
        db.Dispose()
        Return OK
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
