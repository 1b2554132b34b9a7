Option Explicit On
Option Strict On

''' <summary>
''' Ticket issuing: every ticket of a line is one print request of GDevice, queued in the
''' PRINT\WAIT folder of the cash desk's first printer for the print task; an issuing is done
''' when none of its requests waits any more, and tells how many were printed.
''' </summary>
Public Class GIssuingService
    Inherits IssuingService

    Private Enum LocalizationEnum As Integer
        NoPrinter
    End Enum

    Private Const _cLocalizationDomain As Integer = 11

    Private Shared Function FindMessage(localizationNumber As LocalizationEnum) As String
        Return GGlobal.MyGMessage.FindMessage(_cLocalizationDomain, CInt(localizationNumber))
    End Function

    ' The requests queued for each issuing, by issuing id.
    Private ReadOnly _requests As New Dictionary(Of String, List(Of GDevice.GRequest))()

    Private Shared _myInstance As GIssuingService
    Public Shared ReadOnly Property MyInstance() As GIssuingService
        Get
            If _myInstance Is Nothing Then
                _myInstance = New GIssuingService()
            End If
            Return _myInstance
        End Get
    End Property

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The cash desk's preference [Print] AuFilDeLEau (LocalIni\&lt;season&gt;\GUISale.ini) issues
    ''' the tickets of each line at once; without it they are issued at the end of the transaction.
    ''' </summary>
    Public Overrides Function GetIssuingPreference(login As LoginView, shift As ShiftView, transaction As TransactionView) As IssuingPreferenceView
        Dim config As New GBasic.GConfig(System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.Combine(GGlobal.MyGBasic.GLocalPath, "LocalIni"), GGlobal.MyGBasic.ActiveSeasonCode), "GUISale.ini"))
        Dim immediate As Boolean
        config.ReadBoolean("Print", "AuFilDeLEau", False, immediate)
        Return New IssuingPreferenceView(If(immediate, IssuingAutomaticModeEnum.Operation, IssuingAutomaticModeEnum.Transaction))
    End Function

    Public Overrides Function StartBatchTicketsIssuing(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperations As ProductOperationView()) As IssuingView()
        Dim issuings As New List(Of IssuingView)()
        For Each productOperation As ProductOperationView In productOperations
            issuings.Add(StartTicketsIssuing(login, shift, transaction, productOperation))
        Next
        Return issuings.ToArray()
    End Function

    ''' <summary>
    ''' One request per ticket of the line, each for one ticket of the batch of the line.
    ''' </summary>
    Public Overrides Function StartTicketsIssuing(login As LoginView, shift As ShiftView, transaction As TransactionView, productOperation As ProductOperationView) As IssuingView
        Dim issuing As New IssuingView()
        issuing.ProductOperationId = productOperation.Id
        Dim printers As GDevice.GPrinter() = Nothing
        If GGlobal.MyGDevice.Init() Then
            printers = GDevice.GPrinter.GetAllPrinters()
        End If
        If printers Is Nothing OrElse printers.Length = 0 Then
            issuing.Status = IssuingStatusEnum.Finish
            issuing.WarningMessage = FindMessage(LocalizationEnum.NoPrinter)
            Return issuing
        End If
        Dim printer As GDevice.GPrinter = printers(0)
        Dim state As GSale.GSCashState = GGlobal.MyGSale.SCashState
        Dim requests As New List(Of GDevice.GRequest)()
        For numOrder As Integer = 1 To productOperation.Quantity
            Dim request As New GDevice.GRequest()
            request.RequestType = GDevice.GDeclaration.ERequestType.ERTPrint
            request.Code.Value = CStr(GGlobal.MyGBasic.InternalRef())
            request.CompanyCode.Value = login.CompanyId
            request.CashDeskCode.Value = state.CashDeskCode.Value
            request.CashDeskModelCode.Value = state.CashDeskModelCode.Value
            request.UserCode.Value = state.UserCode.Value
            request.LocalPrinterCode = printer.LocalPrinterCode
            request.DistantPrinterCode = printer.DistantPrinterCode
            If printer.Papers.Count > 0 Then
                request.PaperSource = printer.Papers(1).PaperSourceCode
            End If
            request.TicketCode.Value = GBasic.GGBasic.GetCodeFromId(productOperation.ProductId).Value & CStr(GBasic.GGBasic.GetValidityUnitFromId(productOperation.ProductId))
            request.Description = productOperation.StringRepresentation
            request.PriceGroupCode.Value = GBasic.GGBasic.GetCodeFromId(productOperation.PriceCategoryId).Value
            request.StartValidityDate.Value = productOperation.ValidityStartDate
            If Not productOperation.NoValidityEndDate Then
                request.StopValidityDate.Value = productOperation.ValidityEndDate
            End If
            request.IsDeposit = productOperation.Deposit
            request.Quantity = 1
            request.BatchNumOrder = numOrder
            request.BatchQuantity = productOperation.Quantity
            If Not request.AddNew() Then
                issuing.WarningMessage = GetExceptionString()
                Exit For
            End If
            requests.Add(request)
        Next
        _requests(issuing.Id) = requests
        issuing.Status = IssuingStatusEnum.IssuingInWaitingQueue
        Return issuing
    End Function

    ''' <summary>
    ''' While a request waits the issuing stays in the queue; then it is finished with the number of
    ''' tickets printed, and the status of a request that failed as warning.
    ''' </summary>
    Public Overrides Sub UpdateIssuing(login As LoginView, shift As ShiftView, transaction As TransactionView, issuing As IssuingView)
        Dim requests As List(Of GDevice.GRequest) = Nothing
        If Not _requests.TryGetValue(issuing.Id, requests) Then
            Return
        End If
        For Each request As GDevice.GRequest In requests
            If request.IsStillWaiting() Then
                issuing.Status = IssuingStatusEnum.IssuingInWaitingQueue
                Return
            End If
        Next
        Dim printed As Integer = 0
        For Each request As GDevice.GRequest In requests
            Dim result As New GDevice.GRequest()
            If GGlobal.MyGDevice.FindRequestInProcess(request.CashDeskCode, request.Code, request.LocalPrinterCode, request.DistantPrinterCode, result) Then
                If result.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess Then
                    printed += 1
                Else
                    issuing.WarningMessage = GDevice.GRequest.GetStatus(result.Status)
                End If
                result.DeleteInProcess()
            End If
        Next
        issuing.IssuingQuantity = printed
        issuing.Status = IssuingStatusEnum.Finish
        _requests.Remove(issuing.Id)
    End Sub
End Class
