''' <summary>
''' State of a firmware download, as reported in FirmwareUpdateProgress.
''' </summary>
Public Enum FirmwareDownloadStateEnum
    Start
End Enum
