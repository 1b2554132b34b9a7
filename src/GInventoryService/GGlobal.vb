' Holds the process-wide helper objects for messages, configuration, basic settings, data, sale
' and application info. Each is created on first access and kept in a module field, so every
' caller gets the same instance. For basic, data and sale the property returns the GB, GD or GSL
' member of the holder object rather than the holder itself.
Option Explicit On
Option Strict On

Friend Module GGlobal
    Private _myGMessage As GBasic.GMMessage
    Public ReadOnly Property MyGMessage() As GBasic.GMMessage
        Get
            If _myGMessage Is Nothing Then
                _myGMessage = New GBasic.GMMessage()
            End If
            Return _myGMessage
        End Get
    End Property

    Private _myGConfig As GBasic.GConfig
    Public ReadOnly Property MyGConfig() As GBasic.GConfig
        Get
            If _myGConfig Is Nothing Then
                _myGConfig = New GBasic.GConfig()
            End If
            Return _myGConfig
        End Get
    End Property

    ''' <summary>
    ''' The field holds the GBGlobal wrapper while the property hands out its GB object, so callers
    ''' only ever reach GB.
    ''' </summary>
    Private _myGBasic As GBasic.GBGlobal
    Public ReadOnly Property MyGBasic() As GBasic.GGBasic
        Get
            If _myGBasic Is Nothing Then
                _myGBasic = New GBasic.GBGlobal()
            End If
            Return _myGBasic.GB
        End Get
    End Property
    Private _myGData As GData.GDGlobal
    Public ReadOnly Property MyGData() As GData.GGData
        Get
            If _myGData Is Nothing Then
                _myGData = New GData.GDGlobal()
            End If
            Return _myGData.GD
        End Get
    End Property

    Private _myGSale As GSale.GSLGlobal
    Public ReadOnly Property MyGSale() As GSale.GGSale
        Get
            If _myGSale Is Nothing Then
                _myGSale = New GSale.GSLGlobal()
            End If
            Return _myGSale.GSL
        End Get
    End Property

    Private _myGPLApplication As GPLApplication.GGPLApplication

    Public ReadOnly Property MyGPLApplication() As GPLApplication.GGPLApplication
        Get
            If _myGPLApplication Is Nothing Then
                _myGPLApplication = New GPLApplication.GGPLApplication()
            End If
            Return _myGPLApplication
        End Get
    End Property
End Module
