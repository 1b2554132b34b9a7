Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' A report run as the programs set it up: the report file, its connection, formulas written
''' "Name='text'" (by index, through Formulas or FFormulas), the selection formula, sort fields
''' "{Table.Field}+" or "-", parameters "Name;Value;..." and the destination, each for the main
''' report or for the subreport named in SubreportToChange. Setting Action to 1 loads the report
''' and sends it to the destination through GReportViewer.
''' </summary>
Public Class GReportDoc
    Inherits GReportViewer

    Public ReportFileName As String = String.Empty
    Public ReportTitle As String = String.Empty
    Public Destination As DestinationEnum = DestinationEnum.ToWindow
    Public MarginBottom As Integer
    ' The rows the report shows instead of reading them itself (a DataTable, a DataSet).
    Public DataSource As Object

    ' The report whose settings are being given; String.Empty for the main report.
    Private _subreport As String = String.Empty
    Private ReadOnly _formulas As New Dictionary(Of String, Formula)
    Private ReadOnly _sortFields As New Dictionary(Of String, SortField)
    Private ReadOnly _parameters As New Dictionary(Of String, String)
    Private ReadOnly _selections As New Dictionary(Of String, String)
    Private ReadOnly _connectors As New Dictionary(Of String, ReportConnector)

    Public Sub New()
        ' One copy to the printer, as the Crystal control prints unless told otherwise.
        CopiesToPrinter = 1
    End Sub

    Public Property SubreportToChange() As String
        Get
            Return _subreport
        End Get
        Set(ByVal value As String)
            _subreport = If(value, String.Empty)
        End Set
    End Property

    Public WriteOnly Property Formulas(ByVal index As Integer) As String
        Set(ByVal value As String)
            ' The name is what stands before the first "=", the formula text what follows.
            Dim f As New Formula(_subreport, index, Mid(value, InStr(value, "=") + 1).Trim)
            f.name = Left(value, Math.Max(InStr(value, "=") - 1, 0)).Trim
            _formulas(f.GetKey) = f
        End Set
    End Property

    Public WriteOnly Property FFormulas(ByVal index As Integer) As String
        Set(ByVal value As String)
            Formulas(index) = value
        End Set
    End Property

    Public Property SelectionFormula() As String
        Get
            Dim s As String = Nothing
            _selections.TryGetValue(_subreport, s)
            Return If(s, String.Empty)
        End Get
        Set(ByVal value As String)
            _selections(_subreport) = value
        End Set
    End Property

    ''' <summary>
    ''' "{Table.Field}" with + (ascending) or - (descending) before or after it.
    ''' </summary>
    Public WriteOnly Property SortFields(ByVal index As Integer) As String
        Set(ByVal value As String)
            Dim name As String = value.Trim.Trim("+"c, "-"c).Trim("{"c, "}"c)
            Dim dot As Integer = InStr(name, ".")
            _sortFields(_subreport & index) = New SortField(Left(name, dot - 1), Mid(name, dot + 1), Not (value.Trim.StartsWith("-") Or value.Trim.EndsWith("-")))
        End Set
    End Property

    ''' <summary>
    ''' "Name;Value;..." sets parameter Name of the main report.
    ''' </summary>
    Public WriteOnly Property ParameterFields(ByVal index As Integer) As String
        Set(ByVal value As String)
            Dim parts() As String = Split(value, ";")
            _parameters(parts(0)) = If(parts.Length > 1, parts(1), String.Empty)
        End Set
    End Property

    ''' <summary>
    ''' An ODBC connection string "DSN=...;UID=...;PWD=...;".
    ''' </summary>
    Public WriteOnly Property Connect() As String
        Set(ByVal value As String)
            Dim c As New ReportConnector
            For Each part As String In Split(value, ";")
                Dim eq As Integer = InStr(part, "=")
                If eq = 0 Then Continue For
                Select Case UCase(Trim(Left(part, eq - 1)))
                    Case "DSN" : c.ServerOrDsn = Mid(part, eq + 1)
                    Case "DATABASE" : c.Database = Mid(part, eq + 1)
                    Case "UID" : c.UserId = Mid(part, eq + 1)
                    Case "PWD" : c.UserPwd = Mid(part, eq + 1)
                End Select
            Next
            _connectors(_subreport) = c
        End Set
    End Property

    ''' <summary>
    ''' 1 runs the report.
    ''' </summary>
    Public WriteOnly Property Action() As Short
        Set(ByVal value As Short)
            If value = 1 Then Run()
        End Set
    End Property

    ''' <summary>
    ''' Forgets the formulas, selections, sort fields and parameters, back on the main report.
    ''' </summary>
    Public Sub Reset()
        _formulas.Clear()
        _sortFields.Clear()
        _parameters.Clear()
        _selections.Clear()
        _subreport = String.Empty
    End Sub

    Public Sub SetMailParam(ByVal Server As String, ByVal Port As Integer, ByVal FromAddress As String, ByVal FileName As String, ByVal user As String, ByVal password As String, ByVal SSL As Boolean)
        Mail_Parameter = New MSMailParam(Server, Port, FromAddress, FileName, user, password, SSL)
    End Sub

    Public WriteOnly Property MSMail_ToList() As String
        Set(ByVal value As String)
            Mail_Parameter.MSMail_ToList = value
        End Set
    End Property

    Public WriteOnly Property MSMail_ccList() As String
        Set(ByVal value As String)
            Mail_Parameter.MSMail_ccList = value
        End Set
    End Property

    Public WriteOnly Property MSMail_bccList() As String
        Set(ByVal value As String)
            Mail_Parameter.MSMail_bccList = value
        End Set
    End Property

    Public WriteOnly Property MSMail_Subject() As String
        Set(ByVal value As String)
            Mail_Parameter.MSMail_Subject = value
        End Set
    End Property

    Public WriteOnly Property MSMail_Message() As String
        Set(ByVal value As String)
            Mail_Parameter.MSMail_Message = value
        End Set
    End Property

    ''' <summary>
    ''' The report file loaded with the title, the connection, the formulas (the subreports' too),
    ''' the selection, the sort fields and the parameters of the main report.
    ''' </summary>
    Public Function MakeDocument() As ReportDocument
        Dim doc As New ReportDocument
        doc.Load(ReportFileName)
        doc.SummaryInfo.ReportTitle = ReportTitle
        If DataSource IsNot Nothing Then doc.SetDataSource(DataSource)
        Dim c As ReportConnector = Nothing
        If _connectors.TryGetValue(String.Empty, c) Then doc.SetDatabaseLogon(c.UserId, c.UserPwd, c.ServerOrDsn, c.Database)
        Dim s As SortField = Nothing
        Dim i As Integer = 0
        While _sortFields.TryGetValue(i.ToString, s)
            doc.DataDefinition.SortFields.Add(New CrystalDecisions.CrystalReports.Engine.SortField With {.Field = "{" & s.table & "." & s.field & "}", .SortDirection = If(s.ascend, CrystalDecisions.Shared.SortDirection.AscendingOrder, CrystalDecisions.Shared.SortDirection.DescendingOrder)})
            i += 1
        End While
        For Each f As Formula In _formulas.Values
            If f.name = String.Empty Then Continue For
            If f.Report = String.Empty Then doc.DataDefinition.FormulaFields(f.name).Text = f.value Else doc.OpenSubreport(f.Report).DataDefinition.FormulaFields(f.name).Text = f.value
        Next
        Dim selection As String = Nothing
        If _selections.TryGetValue(String.Empty, selection) Then doc.RecordSelectionFormula = selection
        For Each p As KeyValuePair(Of String, String) In _parameters
            doc.SetParameterValue(p.Key, p.Value)
        Next
        Return doc
    End Function

    Private Sub Run()
        _reportDocument = MakeDocument()
        Print(Destination)
    End Sub

End Class
