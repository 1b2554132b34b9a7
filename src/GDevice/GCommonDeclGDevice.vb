''' <summary>
''' Fiscal device params have to follow the fiscal device interface. We
''' cannot use a key and value object because it does not support old style
''' devices based on a DLL.
''' </summary>
Public Structure GFiscalDeviceParams
  Public Enabled As Boolean
  Public CommunicationChannel As String ' This name is then used to retrieve communication params (IP, port...)
  Public DeviceId As String
End Structure

''' <summary>
''' Interface to be implemented by printer equipment device which have fimrware update functionnality
''' </summary>
Public Interface IFirmwareUpdatable
  ' This method has also to reset firmware update progress
  Function QueryFirmwareUpdates() As GFirmwareUpdate()
  ' This method will apply the firmware update
  Function ApplyFirmwareUpdate(firmwareUpdate As GFirmwareUpdate) As Boolean
  ''' <summary>
  ''' Progress counts from the last QueryFirmwareUpdates call, which must reset it, so query
  ''' updates before applying one to read a fresh value.
  ''' </summary>
  Function GetFirmwareUpdateProgress() As FirmwareUpdateProgress
End Interface
