''' <summary>
''' The list of tickets with their price settings (DesignReport\TicketDetailList.rpt by default).
''' </summary>
Public Class GReportTicketDetailList

    Private Shared Rows As DataTable

    ''' <summary>
    ''' Reads the rows of the list; False when the query fails.
    ''' </summary>
    Public Shared Function Make(ByVal Company As GData.GCompany, ByVal Query As String) As Boolean
        Rows = GRGlobal.GR.ReadRows(Query)
        Make = Rows IsNot Nothing
    End Function

    ''' <summary>
    ''' Shows or prints the rows read by the last Make.
    ''' </summary>
    Public Shared Sub Edit(ByVal Company As GData.GCompany, ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal Title As String, ByVal FileName As String, ByVal Formulas As List(Of String))
        GRGlobal.GR.Edit(Rows, "TicketDetailList.rpt", Company, Destination, Title, FileName, Formulas)
    End Sub

End Class
