Imports GDevice.GDeclaration
Imports GKDLibCS

''' <summary>
''' Driver of the key-detector and mobile-reader gates (EPTKeyDetectorGate, EPTMobileReaderGate,
''' PrinterKDGateSoftwareNolog) and of the ticket readers (TICKETREADER, TICKETREADER_H_0_LC2,
''' TICKETREADER_SI0), created by GPrinterFactory.CreatePrinterDriver. Its chip unit is reached as
''' GuiKDReader reaches it: a ticket reader as the ticket-reader family device of its type on the
''' port of its Param (BLLSIO, 058's reader layer), a gate on the key-card link of its COM port
''' (BLLKDLib). A request codes the card on the reader through the access control (GSDKeyD).
''' </summary>
Public Class GGDrvKDGate
    Inherits GDevice.GPrinterDriver
    Implements GDevice.IPrinterReadPermission

    Private _port As String
    Private _bBatch As Boolean

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub

    Public Overrides Function Init(ByVal bBatch As Boolean, ByRef errorMsg As String) As Boolean
        _bBatch = bBatch
        _port = Trim(Split(Printer.Param, ",")(0))
        If Not New GDevice.GDevGlobal().GDev.Init() OrElse Not New GSDKeyD.GSDKDGlobal().GSDKD.Init() Then
            errorMsg = "GSDKeyD"
            Return False
        End If
        Return True
    End Function

    ''' <summary>The reader's chip unit, connected; the caller disposes it.</summary>
    Private Function OpenReader() As BLLDevice
        Dim family As TicketReaderFamilyEnum
        Select Case Printer.PrinterTypeCode
            Case EPrinterType.TICKETREADER : family = TicketReaderFamilyEnum.KDLibro
            Case EPrinterType.TICKETREADER_H_0_LC2 : family = TicketReaderFamilyEnum.MiTW63
            Case EPrinterType.TICKETREADER_SI0 : family = TicketReaderFamilyEnum.CR95HFSIO
            Case Else
                Dim kd As New BLLKDLib(CType(CInt(Mid(_port, 4)) - 1, KDLibPort), 19200)
                kd.Connect()
                Return kd
        End Select
        Dim device As TorvoZo.Devices.TicketReaderFamily = BLLSIO.CreateTicketReaderFamilyDevice(_port, family)
        device.Connect()
        Return New BLLSIO(device.Communication)
    End Function

    ''' <summary>Ready when the reader takes the chips and the authorizations.</summary>
    Public Overrides Function GetStatus() As ERequestStatus
        Try
            Using bll As BLLDevice = OpenReader()
                bll.EnableChips()
                bll.SendAllAuthorizations()
            End Using
        Catch ex As Exception
            Return ERequestStatus.eRSBadKeyDetectorPort
        End Try
        Return ERequestStatus.ERSSuccess
    End Function

    ''' <summary>
    ''' Codes the card on the reader: NumberOfPrinted grows by one and the status stays
    ''' Processing. Specimens touch no card and count the whole quantity at once.
    ''' </summary>
    Public Overrides Function Edit(ByVal Request As GDevice.GRequest, ByRef StringToPrint As String) As ERequestStatus
        StringToPrint = ""
        If Request.IsSpecimen Then
            Request.NumberOfPrinted = Request.Quantity
            Request.Status = ERequestStatus.ERSSuccess
        Else
            Try
                Using bll As BLLDevice = OpenReader()
                    Dim response = GSDKeyD.GKDEncode.ACEncodeKeycard(bll, Request, False, False, False, _bBatch)
                    If response IsNot Nothing AndAlso response.Value Then
                        Request.NumberOfPrinted += 1S
                        Request.Status = ERequestStatus.Processing
                    End If
                End Using
            Catch ex As Exception
                GDevice.DevStatusAndInfo.UpdateRequestWithException(Request, ex)
            End Try
        End If
        Request.UpdateInProcess()
        Return Request.Status
    End Function

    Public Overrides Function Cancel(ByVal Request As GDevice.GRequest) As ERequestStatus
        Try
            Using bll As BLLDevice = OpenReader()
                If GSDKeyD.GKDEncode.ACCancelKeycard(bll, Request, False) Then
                    Request.Status = ERequestStatus.CanceledTicket
                    Request.NumberOfPrinted = Request.Quantity
                End If
            End Using
        Catch ex As Exception
            GDevice.DevStatusAndInfo.UpdateRequestWithException(Request, ex)
        End Try
        Request.UpdateInProcess()
        Return Request.Status
    End Function

    Public Function ReadPermission(ByVal Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.ReadPermission
        Using bll As BLLDevice = OpenReader()
            Return GSDKeyD.GKDEncode.ReadPermission(bll, Request, False)
        End Using
    End Function

    Public Function GetSerialNumber(ByVal Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.GetSerialNumber
        Request.SerialNumber.Value = ""
        Using bll As BLLDevice = OpenReader()
            GSDKeyD.GKDEncode.ReadPersoClient(bll, Request, False)
        End Using
        Return Request.SerialNumber.Value <> ""
    End Function

    ''' <summary>A card on a reader is taken away by hand: nothing to eject.</summary>
    Public Function EjectCard(ByVal Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.EjectCard
        Return True
    End Function

    ''' <summary>Reads the card on the reader and shows its serial number and layers.</summary>
    Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
        Dim text As String
        Try
            Using bll As BLLDevice = OpenReader()
                Dim card As RFDataCarrier = bll.ReadDataCarrier(BLLDevice.MakeReadingUnit(False))
                text = card.Descriptor.ToStringWithLuhnNumber()
                For Each layer As RFLayer In card.Layers
                    text &= vbCrLf & layer.LayerNumber & ": " & layer.ApplicationNumber & "/" & layer.CompanyNumber & " " & layer.ExpiryDate.ToString("g")
                Next
            End Using
        Catch ex As Exception
            text = ex.Message
        End Try
        MsgBox(text, MsgBoxStyle.Information, Printer.PrinterName)
        Return True
    End Function

    Public Overrides Sub Dispose()
    End Sub
End Class
