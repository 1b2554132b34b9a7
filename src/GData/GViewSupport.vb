Option Strict Off
Option Explicit On

''' <summary>
''' Pairs a data-layer support with the reader and reader source that read it (the view side of
''' GPrintSupport).
''' </summary>
Public Class GViewSupport

    Private ReadOnly _support As GSupport
    Private ReadOnly _reader As GDevice.GReader
    Private ReadOnly _readerSource As GDevice.PrinterSource

    Public Sub New(ByVal support As GSupport, ByVal reader As GDevice.GReader, ByVal readerSource As GDevice.PrinterSource)
        _support = support
        _reader = reader
        _readerSource = readerSource
    End Sub

    Public ReadOnly Property Support As GSupport
        Get
            Return _support
        End Get
    End Property

    Public ReadOnly Property Reader As GDevice.GReader
        Get
            Return _reader
        End Get
    End Property

    Public ReadOnly Property ReaderSource As GDevice.PrinterSource
        Get
            Return _readerSource
        End Get
    End Property

    ''' <summary>
    ''' The view supports that read permissions: one per reader support of the device configuration
    ''' (GDevice.GDSupportView) whose support the data layer knows; empty when there is none.
    ''' </summary>
    Public Shared ReadOnly Property ViewPermissionSupports As GViewSupport()
        Get
            Dim supports As New List(Of GViewSupport)
            For Each deviceSupport As GDevice.GDSupportView In GDevice.GDSupportView.GetAll()
                Dim support As GSupport = GDataProxy.GetSupport(New GBasic.GBString(deviceSupport.CompanyCode), New GBasic.GBString(deviceSupport.SupportCode))
                If support IsNot Nothing Then supports.Add(New GViewSupport(support, deviceSupport.Reader, deviceSupport.ReaderSource))
            Next
            Return supports.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Called with GPrintSupport.ResetCache when GData disconnects. View supports are made by
    ''' their callers and kept by GDevice (GDSupportView), so GData has none cached to drop.
    ''' </summary>
    Public Shared Sub ResetCache()
    End Sub

End Class
