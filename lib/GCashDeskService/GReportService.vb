Option Explicit On
Option Strict On

''' <summary>
''' The reports of the cash desk: the shift report, the takings of the shift in GSale by payment
''' type (its payments and credit notes), with the shift's turnover (its sales); it is also the report of the
''' cash at the shift's change and of its cash figures (the sales screen's Reports action).
''' </summary>
Public Class GReportService
    Inherits ReportService

    Private Enum LocalizationEnum As Integer
        ShiftReport
    End Enum

    Private Const _cLocalizationDomain As Integer = 13
    Private Const _cShiftReportId As String = "ShiftReport"

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    Private Shared _myInstance As GReportService
    Public Shared ReadOnly Property MyInstance() As GReportService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GReportService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetReports(login As LoginView, shift As ShiftView, reportType As Torvozo.Services.ReportTypeEnum) As Torvozo.Services.ReportView()
        Select Case reportType
            Case Torvozo.Services.ReportTypeEnum.ShiftReport, Torvozo.Services.ReportTypeEnum.Any, Torvozo.Services.ReportTypeEnum.CashChange, Torvozo.Services.ReportTypeEnum.CashFigures
            Case Else
                Return New Torvozo.Services.ReportView() {}
        End Select
        If shift Is Nothing Then
            Return New Torvozo.Services.ReportView() {}
        End If
        Dim report As New Torvozo.Services.ReportView()
        report.Id = _cShiftReportId
        report.StringRepresentation = FindMessage(LocalizationEnum.ShiftReport)
        Return New Torvozo.Services.ReportView() {report}
    End Function

    Public Overrides Function GetReportDocument(login As LoginView, shift As ShiftView, report As Torvozo.Services.ReportView, attributes As Torvozo.Services.AttributeView(), addressee As Torvozo.Services.AttributeView()) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        If report Is Nothing OrElse report.Id <> _cShiftReportId OrElse shift Is Nothing Then
            Return Nothing
        End If
        Dim rs As GBasic.GMDBResultSet = Nothing
        ' Sales: the payments of the shift's transactions; money put in or taken out is none.
        If Not GGlobal.MyGSale.ExecuteQueryWithResult("SELECT PaymentTypeCode, COUNT(*) AS Payments, SUM(Amount+Difference) AS Amount, SUM(CASE WHEN TransactionCode IN (SELECT TransactionCode FROM SOperation WHERE SCashState_InternalRef=? AND OperationType=?) THEN Amount+Difference ELSE 0 END) AS Sales" &
                " FROM SOperation WHERE SCashState_InternalRef=? AND OperationType IN (?,?) GROUP BY PaymentTypeCode ORDER BY PaymentTypeCode", rs, 0,
                shift.Id, CInt(GSale.GDeclaration.EOperation.EOpeTransaction), shift.Id, CInt(GSale.GDeclaration.EOperation.EOpePayment), CInt(GSale.GDeclaration.EOperation.EOAvoir)) Then
            Return Nothing
        End If
        Dim takings As New DataTable("Takings")
        For Each column As String In New String() {"PaymentType", "Payments", "Amount"}
            takings.Columns.Add(column, GetType(Object))
        Next
        Dim turnover As Double = 0
        Do While Not rs.EOF
            takings.Rows.Add(rs.rdoColumns("PaymentTypeCode").Value, rs.rdoColumns("Payments").Value, GGlobal.MyGData.MainCurrency.FormatCurr(CDbl(rs.rdoColumns("Amount").Value)))
            turnover += CDbl(rs.rdoColumns("Sales").Value)
            rs.MoveNext()
        Loop
        rs.Close()
        Dim document As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        document.SummaryInfo.ReportTitle = report.StringRepresentation
        document.SetParameterValue("Shift", shift.StringRepresentation)
        document.SetParameterValue("Turnover", GGlobal.MyGData.MainCurrency.FormatCurr(turnover))
        document.SetDataSource(takings)
        Return document
    End Function
End Class
