Imports System.Text

''' <summary>
''' The SQL of the functions that SQL Server and Access write differently (GB.SQLConverter). Every
''' database is PostgreSQL, so one form serves whatever base type the caller names: PostgreSQL's
''' own, or the Access function that db/tsql.sql defines (datediff, datepart, vbformat).
''' </summary>
Public Class GSQLConverter

    Public Function GCStr(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "CAST(" & Expression & " AS varchar)"
    End Function

    Public Function GCLng(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "CAST(" & Expression & " AS integer)"
    End Function

    ''' <summary>
    ''' The whole part of a number (towards zero).
    ''' </summary>
    Public Function GCFix(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "TRUNC(" & Expression & ")"
    End Function

    Public Function GChr(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "CHR(" & Expression & ")"
    End Function

    Public Function GTrim(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "LTRIM(RTRIM(" & Expression & "))"
    End Function

    Public Function GUCase(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "UPPER(" & Expression & ")"
    End Function

    ''' <summary>
    ''' The length without trailing blanks.
    ''' </summary>
    Public Function GLen(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String) As String
        Return "LEN(" & Expression & ")"
    End Function

    ''' <summary>
    ''' Length characters of Expression from Start (from 1); both are SQL expressions.
    ''' </summary>
    Public Function GMid(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Start As String, ByVal Length As String) As String
        Return "SUBSTRING(" & Expression & ", " & Start & ", " & Length & ")"
    End Function

    ''' <summary>
    ''' The position (from 1, 0 when absent) of the text Find in Expression.
    ''' </summary>
    Public Function GInStr(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Find As String) As String
        Return "STRPOS(" & Expression & ", " & New GBString(Find).VBtoSQL() & ")"
    End Function

    ''' <summary>
    ''' Prefix followed by Expression, or by the text Replacement where it is NULL, as Name.
    ''' </summary>
    Public Function GReplaceNull(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Name As String, ByVal Prefix As String, ByVal Replacement As String) As String
        Return Prefix & "ISNULL(" & Expression & ", " & New GBString(Replacement).VBtoSQL() & ") AS " & Name
    End Function

    ''' <summary>
    ''' The date Expression as Name, NULL where it holds the zero date of SQL Server or Access.
    ''' </summary>
    Public Function GReplaceDateNullByNull(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Name As String) As String
        Return "CASE WHEN " & Expression & " <= '1900-01-01' THEN NULL ELSE " & Expression & " END AS " & Name
    End Function

    ''' <summary>
    ''' The number of Interval (Access: yyyy, q, m, d, ww, h, n, s) boundaries between two dates.
    ''' </summary>
    Public Function GDateDiff(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Interval As String, ByVal StartDate As String, ByVal EndDate As String) As String
        Return "DATEDIFF('" & Interval & "', " & StartDate & ", " & EndDate & ")"
    End Function

    ''' <summary>
    ''' The Interval part (Access: yyyy, q, m, y, d, w, ww, h, n, s) of a date.
    ''' </summary>
    Public Function GDatePart(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Interval As String, ByVal Expression As String) As String
        Return "DATEPART('" & Interval & "', " & Expression & ")"
    End Function

    ''' <summary>
    ''' The number Expression as text in the Format of VB (0, #, comma and point), Format being a
    ''' SQL expression.
    ''' </summary>
    Public Function GFormatDouble(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Format As String) As String
        Return "VBFORMAT(" & Expression & ", " & Format & ")"
    End Function

    ''' <summary>
    ''' The date Expression as text in Format, written as VB's Format or .NET's date patterns take
    ''' it (yyyy/mm/dd, hh:nn, dddd, dd/MM/yyyy...).
    ''' </summary>
    Public Function GFormatDate(ByVal BaseType As GDeclaration.EDBDriverType, ByVal Expression As String, ByVal Format As String) As String
        Return "TO_CHAR(" & Expression & ", " & New GBString(ToCharPattern(Format)).VBtoSQL() & ")"
    End Function

    ''' <summary>
    ''' A date pattern of VB or .NET as a pattern of PostgreSQL's to_char. m is the minute after an
    ''' hour or before a second, the month elsewhere; other letters are kept as text.
    ''' </summary>
    Friend Shared Function ToCharPattern(ByVal Format As String) As String
        Dim runs As New List(Of String)
        Dim i As Integer = 0
        While i < Format.Length
            Dim j As Integer = i
            While j < Format.Length AndAlso Format(j) = Format(i)
                j += 1
            End While
            runs.Add(Format.Substring(i, j - i))
            i = j
        End While
        Dim sb As New StringBuilder
        For k As Integer = 0 To runs.Count - 1
            Dim run As String = runs(k)
            Select Case run(0)
                Case "y"c
                    sb.Append(If(run.Length <= 2, "YY", "YYYY"))
                Case "M"c, "m"c
                    If run(0) = "m"c AndAlso run.Length <= 2 AndAlso (NearToken(runs, k, -1, "hH") OrElse NearToken(runs, k, 1, "s")) Then
                        sb.Append(If(run.Length = 1, "FMMI", "MI"))
                    Else
                        sb.Append(Choose(Math.Min(run.Length, 4), "FMMM", "MM", "Mon", "FMMonth"))
                    End If
                Case "d"c
                    sb.Append(Choose(Math.Min(run.Length, 4), "FMDD", "DD", "Dy", "FMDay"))
                Case "h"c, "H"c
                    sb.Append(If(run.Length = 1, "FMHH24", "HH24"))
                Case "n"c
                    sb.Append(If(run.Length = 1, "FMMI", "MI"))
                Case "s"c
                    sb.Append(If(run.Length = 1, "FMSS", "SS"))
                Case Else
                    If Char.IsLetter(run(0)) Then
                        sb.Append("""").Append(run).Append("""")
                    Else
                        sb.Append(run)
                    End If
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' True when the nearest letter run before (Direction -1) or after (1) run k starts with one
    ''' of Letters.
    ''' </summary>
    Private Shared Function NearToken(ByVal runs As List(Of String), ByVal k As Integer, ByVal Direction As Integer, ByVal Letters As String) As Boolean
        Dim n As Integer = k + Direction
        While n >= 0 AndAlso n < runs.Count
            If Char.IsLetter(runs(n)(0)) Then Return Letters.IndexOf(runs(n)(0)) >= 0
            n += Direction
        End While
        Return False
    End Function

End Class
