''' <summary>
''' Carries the result of a card check, which is either a carrier read over RF, an id taken from a
''' barcode, or a status with an optional error message. The carrier and barcode constructors set
''' Success. The status-only constructors leave both the carrier and the barcode id as Nothing. When
''' a carrier is present it takes precedence over the barcode id in MyDataCarrierId, and
''' DataCarrierId turns whichever id is chosen into text.
''' </summary>
Public Class CheckKCView

#Region "Properties"
    Private _status As CheckKCStatus
    Private _errorMessage As String
    Private _datacarrier As GKDLibCS.RFDataCarrier
    Private _barcodeId As GSDControl.DataCarrierIdView
#End Region

#Region "Constructor"
    Friend Sub New(ByVal datacarrier As GKDLibCS.RFDataCarrier)
        _datacarrier = datacarrier
        _status = CheckKCStatus.Success
    End Sub

    Friend Sub New(ByVal status As CheckKCStatus)
        _datacarrier = Nothing
        _status = status
    End Sub

    Friend Sub New(ByVal status As CheckKCStatus, _
                   ByVal errorMessage As String)
        _datacarrier = Nothing
        _status = status
        _errorMessage = errorMessage
    End Sub

    Friend Sub New(ByVal barcodeId As GSDControl.DataCarrierIdView)
        _barcodeId = barcodeId
        _status = CheckKCStatus.Success
    End Sub
#End Region

#Region "HiddenProperties"
    Friend ReadOnly Property DataCarrier() As GKDLibCS.RFDataCarrier
        Get
            Return _datacarrier
        End Get
    End Property

    Friend ReadOnly Property MyDataCarrierId() As GSDControl.DataCarrierIdView
        Get
            ' A carrier wins over the barcode id, and each call builds a new id object from its
            ' Descriptor.
            If Not _datacarrier Is Nothing Then
                Return New GSDControl.DataCarrierIdView(DataCarrier.Descriptor)
            Else
                ' This is Nothing for results created from a status alone.
                Return _barcodeId
            End If
        End Get
    End Property
#End Region

#Region "Properties"
    Public ReadOnly Property Status() As CheckKCStatus
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return _errorMessage
        End Get
    End Property

    Public ReadOnly Property IsPrivilegeCard() As Boolean
        Get
            ' A status-only or barcode result has no carrier, so it can never count as a privilege
            ' card.
            If _datacarrier Is Nothing OrElse
                        _datacarrier.Layers Is Nothing Then
                Return False
            End If
            ' The loop stops at the first layer whose ApplicationNumber is 26. A carrier with an
            ' empty layer list gives False.
            For Each l As GKDLibCS.RFLayer In _datacarrier.Layers
                If l.ApplicationNumber = 26 Then
                    Return True
                End If
            Next l
            Return False
        End Get
    End Property

    Public ReadOnly Property IsExternalAntenna() As Boolean
        Get
            If _datacarrier Is Nothing Then
                Return False
            End If
            ' The value 40 covers the bits 8 and 32. For example, a reading unit of 8 gives 8 And
            ' 40 = 8, which is True, while 16 gives 16 And 40 = 0, which is False.
            Return Not ((CInt(_datacarrier.ActualReadingUnit) And 40) = 0)
        End Get
    End Property

    Public ReadOnly Property DataCarrierId() As String
        Get
            ' When there is neither a carrier nor a barcode id, this returns an empty string
            ' rather than Nothing.
            If MyDataCarrierId Is Nothing Then
                Return String.Empty
            End If
            ' When this shared config flag is on, only the serial number is shown instead of the
            ' full ToString form.
            If UpgradeSupport.GGSDC.CommonConfig.ReadOnlyModeForCoder Then
                Return MyDataCarrierId.SerialNumber
            End If
            Return MyDataCarrierId.ToString()
        End Get
    End Property
#End Region

End Class
