''' <summary>
''' Gives the one GGReport of the program.
''' </summary>
Public Class GRGlobal

    Private Shared GRI As GGReport

    Public Shared ReadOnly Property GR() As GGReport
        Get
            If GRI Is Nothing Then GRI = New GGReport
            GR = GRI
        End Get
    End Property

End Class

''' <summary>
''' The folder of the report files: DesignReport under G7Path.
''' </summary>
Public Class GGReport

    Public ReportPath As String = ""

    ''' <summary>
    ''' Sets the folder of the report files; GB must be initialised.
    ''' </summary>
    Public Function InitRessources() As Boolean
        ReportPath = GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.G7Path, "DesignReport")
        InitRessources = True
    End Function

    ''' <summary>
    ''' The rows of Query read from the GData database, or Nothing when the query fails.
    ''' </summary>
    Friend Function ReadRows(ByVal Query As String) As DataTable
        Dim db As New GMDB
        Dim rows As DataTable = Nothing
        If db.Init(GData.GDGlobal.GD.DSN) Then
            If Not db.ExecuteQueryWithResultNoNbr(Query, rows) Then rows = Nothing
        End If
        db.Dispose()
        Return rows
    End Function

    ''' <summary>
    ''' Sends the rows to the report file, with the formulas "Name='text'" and the company
    ''' heading FGH1Company. An empty file name, or a folder, takes DefaultFile in ReportPath.
    ''' </summary>
    Friend Sub Edit(ByVal Rows As DataTable, ByVal DefaultFile As String, ByVal Company As GData.GCompany, ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal Title As String, ByVal FileName As String, ByVal Formulas As List(Of String))
        Dim doc As New GUI.GReportDoc
        If String.IsNullOrEmpty(FileName) OrElse System.IO.Directory.Exists(FileName) Then
            FileName = GBGlobal.GB.ConcatDirectoryFile(ReportPath, DefaultFile)
        End If
        doc.ReportFileName = FileName
        doc.ReportTitle = If(Title, "")
        doc.WindowTitle = If(Title, "")
        doc.WindowState = System.Windows.Forms.FormWindowState.Maximized
        doc.Destination = Destination
        doc.DataSource = Rows
        Dim i As Integer
        For i = 0 To Formulas.Count - 1
            doc.Formulas(i) = Formulas(i)
        Next
        doc.Formulas(i) = "FGH1Company='" & Company.Name.VBtoCR & " (" & Company.Code.VBtoCR & ")'"
        doc.Action = 1
    End Sub

End Class
