Option Explicit On
Option Strict On

''' <summary>
''' Holds one object per shared library, as 009's GGlobal does. Each is created on its first read.
''' </summary>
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

    Private _myGDevice As GDevice.GDevGlobal
    Public ReadOnly Property MyGDevice() As GDevice.GGDevice
        Get
            If _myGDevice Is Nothing Then
                _myGDevice = New GDevice.GDevGlobal()
            End If
            Return _myGDevice.GDev
        End Get
    End Property

    Friend Function GetExceptionString() As String
        Return MyGBasic.Error.message.Message
    End Function
End Module
