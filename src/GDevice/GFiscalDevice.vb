' Finds a fiscal device implementation through an XML file in the local FiscalDevice folder,
' creates the named class from its assembly by reflection, and exposes it as an IFiscalDevice
' adapter. The first read of Adapter, directly or through IsAvailable or IShiftAvailable, runs
' Init once. Init calls GetImplementationNames and then CreateFiscalDevice, which attaches
' handlers that log the adapter's events. The enabled flag, channel and device id are read and
' written through LoadConfig and SaveConfig, apart from the loading. Destroy detaches the handlers
' and disposes the adapter, and because Init never runs again, Adapter then returns Nothing.
Imports GBasic.FormsTools
Imports TorvoZo.FiscalDevices
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Public Class GFiscalDevice
  Private Const _fiscalDevice As String = "FiscalDevice"
  Private _trace As SelraLia.GTrace = New SelraLia.GTrace(SelraLia.TraceSourceEnum.FiscalDevice)

  Private _dllPath As String
  Private _className As String
  Private _fiscalDeviceAdapter As IFiscalDevice
  ''' <summary>
  ''' Set once and never cleared, so a failed lookup or instantiation is not retried and the adapter
  ''' stays Nothing.
  ''' </summary>
  Private _initDone As Boolean
  Public Params As GFiscalDeviceParams

  Public ReadOnly Property IsAvailable() As Boolean
    Get
      ' Reading Adapter triggers the one-time load, so the first call may read a file and load an
      ' assembly.
      Return Adapter IsNot Nothing
    End Get
  End Property

  Public ReadOnly Property IsEnabled() As Boolean
    Get
      Return Params.Enabled
    End Get
  End Property

  Public ReadOnly Property Adapter() As IFiscalDevice
    Get
      Init()
      Return _fiscalDeviceAdapter
    End Get
  End Property

  Public ReadOnly Property IShiftAvailable() As Boolean
    Get
      ' False when no adapter loaded, since TypeOf on Nothing yields False; true only when the
      ' loaded object also implements IShift.
      Return TypeOf Adapter Is TorvoZo.FiscalDevices.IShift
    End Get
  End Property

  Private Sub Init()
    If _initDone Then Return
    ' The flag is set before the work, so an exception thrown while reading the XML reaches only
    ' the first caller, and later accesses return Nothing.
    _initDone = True

    ' Both the XML file and any dll name without a directory separator are resolved against this
    ' folder.
    Dim implementationPath As String = Path.Combine(GB.GLocalPath, _fiscalDevice)
    If GetImplementationNames(implementationPath, _dllPath, _className) Then
      CreateFiscalDevice()
    End If
  End Sub

  Friend Sub LoadConfig(ByVal config As GBasic.GConfig)
    Call GDevI.Config.ReadBoolean(_fiscalDevice, "Enabled", False, Params.Enabled)

    Dim val As String = Nothing
    GDevI.Config.ReadString(_fiscalDevice, "CommunicationChannel", "", val, False)
    ' VB Trim turns Nothing into an empty string, so the params never hold Nothing from a missing
    ' key.
    Params.CommunicationChannel = Trim(val)

    val = Nothing
    GDevI.Config.ReadString(_fiscalDevice, "DeviceId", "", val, False)
    Params.DeviceId = Trim(val)
  End Sub

  ''' <summary>
  ''' Writes the same keys LoadConfig reads, with Enabled as 1 or 0; the values are appended as they
  ''' are, without escaping.
  ''' </summary>
  Friend Function SaveConfig() As String
    Dim sb As New StringBuilder
    sb.AppendLine("[FiscalDevice]")
    sb.AppendLine("Enabled=" + CStr(IIf(Params.Enabled, "1", "0")))
    sb.AppendLine("CommunicationChannel=" + Params.CommunicationChannel)
    sb.AppendLine("DeviceId=" + Params.DeviceId)

    Return sb.ToString
  End Function

  Private Function CreateFiscalDevice() As Boolean
    Dim obj As Object = Nothing

    Try
      'Logik einbinden und Devices initialisieren
      Dim reference = Activator.CreateInstanceFrom(_dllPath, _className)
      obj = reference.Unwrap
      _trace.Print(SelraLia.TraceLevel.Info, "Instantiating object '{0}' from '{1}'.", _className, _dllPath)
    Catch ex As Exception
      _trace.Print(SelraLia.TraceLevel.Error, "Error instantiating fiscal device object '{0}'/'{1}' : {2}", _dllPath, _className, ex.ToString())
      Return False
    End Try

    ' TryCast yields Nothing instead of throwing when the created type does not implement the
    ' interface.
    _fiscalDeviceAdapter = TryCast(obj, IFiscalDevice)
    If _fiscalDeviceAdapter Is Nothing Then
      _trace.Print(SelraLia.TraceLevel.Error, "Error: object '{0}'/'{1}' does not implement IFiscalDevice", _dllPath, _className)
      Return False
    End If

    ' The handlers only forward to the trace; they stay attached until Destroy removes them.
    AddHandler _fiscalDeviceAdapter.Trace, AddressOf FiscalDevice_Trace

    AddHandler _fiscalDeviceAdapter.DeviceStateChanged, AddressOf FiscalDevice_DeviceStateChanged
    AddHandler _fiscalDeviceAdapter.ErrorCleared, AddressOf FiscalDevice_ErrorCleared
    AddHandler _fiscalDeviceAdapter.ErrorOccurred, AddressOf FiscalDevice_ErrorOccurred
    AddHandler _fiscalDeviceAdapter.IrregularityDetected, AddressOf FiscalDevice_IrregularityDetected
    AddHandler _fiscalDeviceAdapter.Journalize, AddressOf FiscalDevice_Journalize
    Return True
  End Function

  Public Sub Destroy()
    If _fiscalDeviceAdapter IsNot Nothing Then
      RemoveHandler _fiscalDeviceAdapter.Trace, AddressOf FiscalDevice_Trace

      RemoveHandler _fiscalDeviceAdapter.DeviceStateChanged, AddressOf FiscalDevice_DeviceStateChanged
      RemoveHandler _fiscalDeviceAdapter.ErrorCleared, AddressOf FiscalDevice_ErrorCleared
      RemoveHandler _fiscalDeviceAdapter.ErrorOccurred, AddressOf FiscalDevice_ErrorOccurred
      RemoveHandler _fiscalDeviceAdapter.IrregularityDetected, AddressOf FiscalDevice_IrregularityDetected
      RemoveHandler _fiscalDeviceAdapter.Journalize, AddressOf FiscalDevice_Journalize


      ' The handlers are removed first, so events raised during Dispose are not logged.
      _fiscalDeviceAdapter.Dispose()
      _fiscalDeviceAdapter = Nothing
    End If
    ' Logged even when no adapter was ever created.
    _trace.Print(SelraLia.TraceLevel.Info, "Destroy FiscalDevice")
  End Sub

  Private Sub FiscalDevice_Journalize(sender As Object, e As JournalizeEventArgs)
    If e Is Nothing Then Return
    _trace.Print(SelraLia.TraceLevel.Info, "FiscalDevice_Journalize: Data=""{0}"".", e.ToExtendedString())
  End Sub

  Private Sub FiscalDevice_IrregularityDetected(sender As Object, e As IrregularityDetectedEventArgs)
    If e Is Nothing Then Return
    _trace.Print(SelraLia.TraceLevel.Info, "FiscalDevice_IrregularityDetected: Data=""{0}"".", e.ToExtendedString())
  End Sub

  Private Sub FiscalDevice_ErrorOccurred(sender As Object, e As ErrorOccurredEventArgs)
    If e Is Nothing Then Return
    _trace.Print(SelraLia.TraceLevel.Info, "FiscalDevice_ErrorOccurred: Data=""{0}"".", e.ToExtendedString())
  End Sub

  Private Sub FiscalDevice_ErrorCleared(sender As Object, e As ErrorClearedEventArgs)
    If e Is Nothing Then Return
    _trace.Print(SelraLia.TraceLevel.Info, "FiscalDevice_ErrorCleared: Data=""{0}"".", e.ToExtendedString())
  End Sub

  Private Sub FiscalDevice_DeviceStateChanged(sender As Object, e As EventArgs)
    If e Is Nothing Then Return
    _trace.Print(SelraLia.TraceLevel.Info, "FiscalDevice_DeviceStateChanged.")
  End Sub

  Private Sub FiscalDevice_Trace(sender As Object, e As TraceEventArgs)
    If e Is Nothing Then Return
    Dim traceData = New StringBuilder
    traceData.Append("FiscalDevice_Trace: ")
    traceData.Append(e.Message)
    ' The adapter's own trace level is passed through unchanged; only the message gets a prefix.
    _trace.Print(e.Level, traceData.ToString())
  End Sub

  Private Function GetImplementationNames(ByVal implementationPath As String, ByRef dllName As String, ByRef className As String) As Boolean
    Dim implementationFilename = Path.Combine(implementationPath, "TorvoZo.FiscalDevice.xml")
    If File.Exists(implementationFilename) = False Then
      _trace.Print(SelraLia.TraceLevel.Info, "Implementation file not found (" + implementationFilename + ")")
      Return False
    End If

    ' Cleared only after the file is found, so when it is missing the caller's variables keep
    ' their values.
    dllName = ""
    className = ""

    Using fileReader As StreamReader = File.OpenText(implementationFilename)
      Dim settings As New XmlReaderSettings
      ' DTDs are refused and no resolver is set, so the file cannot pull in external entities or
      ' documents.
      settings.DtdProcessing = DtdProcessing.Prohibit
      settings.XmlResolver = Nothing
      Dim xPath As XPathDocument = New XPathDocument(XmlReader.Create(fileReader, settings))
      Dim navigator = xPath.CreateNavigator()
      ' The pattern matches a FiscalDevice element at any depth, not only the root, and only the
      ' first match is read.
      Dim iterator = navigator.Select("//FiscalDevice")
      If iterator.MoveNext Then
        Dim children = iterator.Current.SelectChildren(XPathNodeType.Element)
        ' When an element repeats, the later value overwrites the earlier one, so the last DllName
        ' or ClassName wins.
        While (children.MoveNext)
          Dim elem As XPathNavigator = children.Current
          Select Case elem.Name
            Case "DllName"
              dllName = elem.Value
            Case "ClassName"
              className = elem.Value
            Case Else
              _trace.Print(SelraLia.TraceLevel.Warning, "Unsupported element <{0}> in XML file {1}", elem.Name, implementationFilename)
          End Select
        End While
      Else
        _trace.Print(SelraLia.TraceLevel.Error, "Root element 'FiscalDevice' not found within XML file <{0}>", implementationFilename)
        Return False
      End If
    End Using

    ' Both values are required; a file with only DllName fails here and no instance is attempted.
    If String.IsNullOrEmpty(dllName) OrElse String.IsNullOrEmpty(className) Then
      _trace.Print(SelraLia.TraceLevel.Error, "Missing values in  XML file <{0}> : dll <{1}> - class <{2}>", implementationFilename, dllName, className)
      Return False
    End If

    ' Only the platform separator is checked: on Windows "Dev.dll" becomes
    ' "<local>\FiscalDevice\Dev.dll", while "sub\Dev.dll" is kept as it is.
    If dllName.Contains(Path.DirectorySeparatorChar) = False Then
      dllName = Path.Combine(implementationPath, dllName)
    End If

    Return True
  End Function

End Class
