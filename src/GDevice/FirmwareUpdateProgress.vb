''' <summary>
''' Pairs a firmware download's percentage done with its download state, both set by the
''' constructor.
''' </summary>
Public Class FirmwareUpdateProgress
    Public Property PercentageDone As Integer
    Public Property State As FirmwareDownloadStateEnum

    Public Sub New(percentageDone As Integer, state As FirmwareDownloadStateEnum)
        Me.PercentageDone = percentageDone
        Me.State = state
    End Sub
End Class
