' Reads a keycard either directly through a KD library connection on a COM port or through the
' reader of an external view support, and turns every outcome into a CheckKCView status. CheckKC
' chooses the path: a configured port wins, then the external support, and otherwise it returns
' KeyDetectorNotFound. GReloadTicket only holds ticket and access-control settings as public
' fields.
Option Strict Off
Option Explicit On

Imports GTicket = GData.GTicket
Imports GKDLibCS
Imports GSDControl
Imports GData

Friend Class GReload

    ''' <summary>
    ''' When bKDDuoStandAlone is set the CAM reader is used, otherwise the RF reader.
    ''' </summary>
    Private Shared Function GetReadingUnits() As GKDLibCS.ReadingUnit
        If Not bKDDuoStandAlone Then
            Return GKDLibCS.ReadingUnit.RFReader
        Else
            Return GKDLibCS.ReadingUnit.CAMReader
        End If
    End Function


    Public Shared Function CheckKC() As CheckKCView
        ' KD DIRECT
        If NumPortKd > 0 Then
            Return ReadKCDirect()

            ' VIA EXTERNAL
        ElseIf Not ViewSupportForExternal Is Nothing Then
            Return ReadKCTsk(ViewSupportForExternal)
        End If
        Return New CheckKCView(CheckKCStatus.KeyDetectorNotFound)
    End Function

    Private Shared Function ReadKCDirect() As CheckKCView
        ' The port is offset from COM1 by NumPortKd - 1, so a setting of 1 selects COM1.
        Dim kdLib As New GKDLibCS.BLLKDLib(KDLibPort.COM1 + (NumPortKd - 1), 19200)

        Try
            kdLib.Connect()
        Catch ex As Exception
            Call kdLib.Dispose()
            Return New CheckKCView(CheckKCStatus.CommunicationDeviceError, ex.Message)
        End Try

        Dim ru As GKDLibCS.ReadingUnit = GetReadingUnits()
        Dim bllRfDataCarrier As GKDLibCS.RFDataCarrier

        ' The Finally disposes the connection on every path from here, including the returns
        ' inside the Catch blocks. Any BLL error other than 141 counts as unreadable, and any
        ' other exception as device not ready.
        Try
            bllRfDataCarrier = kdLib.ReadDataCarrier(ru, GSDControl.GAccessControl.GetBllReadFlags())
        Catch bllEx As GKDLibCS.BLLException
            If bllEx.BllError = 141 Then 'NON è ANCORA INSERITA NESSUNA KEYCARD
                Return New CheckKCView(CheckKCStatus.NoKeycard)
            Else 'CARD DETECTED BUT UNREADABLE
                Return New CheckKCView(CheckKCStatus.UnreadableKeycard, bllEx.Message)
            End If
        Catch e As Exception
            Return New CheckKCView(CheckKCStatus.DeviceNotReady, e.Message)
        Finally
            Call kdLib.Dispose()
        End Try
        Return New CheckKCView(bllRfDataCarrier)
    End Function

    Public Shared Function ReadKCTsk(ByVal viewSupport As GData.GViewSupport) As CheckKCView
        Dim reader As GDevice.GReader = viewSupport.Reader
        ' A new driver is installed on every call and must initialise before reading.
        reader.ReaderDriver = New GDrvPReader.GGDrvPReader
        If Not reader.ReaderDriver.Init(reader) Then
            Return New CheckKCView(CheckKCStatus.InvalidOperation, "ReaderDriver.Init failed")
        End If

        Dim readerPermission As IReaderPermission = reader.ReaderDriver
        Dim readData As IReaderPermission.ReadPermissionData = GACPermission.GGACPermission.ReadPermissions(readerPermission, UI.CompanyCode.Value, viewSupport.ReaderSource.Value, False)
        ' The read is ended before its result is examined. ReadedOk false means no keycard, while
        ' a successful read with an error status means the card is unreadable.
        readerPermission.EndReadPermission(GDevice.GDeclaration.EPaperSource.RFReader)

        If Not readData.ReadedOk Then Return New CheckKCView(CheckKCStatus.NoKeycard, readData.ErrorStatus)
        If Not String.IsNullOrEmpty(readData.ErrorStatus) Then Return New CheckKCView(CheckKCStatus.UnreadableKeycard, readData.ErrorStatus)

        Return New CheckKCView(readData.RFDataCarrier)
    End Function

End Class

Friend Class GReloadTicket
    Public TicketCode As String
    Public ACSkiTicket As GSDControl.GACSkiTicket
    Public ACSkiCustomerType As GSDControl.GACSkiCustomerType
    Public ACSkiValidity As GSDControl.GACSkiValidity
    Public bKeepFixedData As Boolean
    Public bFreeTime As Boolean

    Public Sub New()
    End Sub
End Class
