' Drives a Key Duo key detector on a serial port as a printer, mapping each printer request
' (authorization encoding, cancel, recycle, rental, serial and permission reads, monetic and
' firmware operations) onto the GKDEncode helpers. Init must run first: it initialises the base
' libraries, loads the ini and message database, parses the COM port from Printer.Param into the
' shared NumPortKD and tests the device. Most request operations create a short-lived BLLKDLib
' through GetKd inside a Using block, open it via OpenPortUpdateRequest, call one helper, then
' persist the request with UpdateInProcess. Firmware work goes through a separate device factory
' and afterwards re-runs TestKD.
Imports GDevice
Imports SelraLia

Imports GSDKeyD.GKDEncode
Imports KeyDetectorLib
Imports System.Collections.ObjectModel
Imports TorvoZo.Devices

''' <summary>
''' Driver for Kartendetektor Duo
''' </summary>
Public Class KeyDuoPrinterDriver
  Inherits GPrinterDriver
  Implements IFirmwareUpdatable
  Implements IPrinterMonetic
  Implements IPrinterReadPermission
  Implements IPrinterRecycle
  Implements IPrinterRental

  ''' <summary>
  ''' Batch flag captured by Init and forwarded to every encode in Edit.
  ''' </summary>
  Private bBatchPrint As Boolean
  ''' <summary>
  ''' Set when a firmware update starts; until then it keeps its default value, which
  ''' GetFirmwareUpdateProgress reports as 0%.
  ''' </summary>
  Private _dtStartFirmwareUpdate As DateTime

  Public Sub New(ByVal Printer As GPrinter)
    MyBase.New(Printer)

    Class_Initialize_Renamed()
  End Sub

  ''' <summary>
  ''' Replaces the module-level Config and MMessage, so the objects created by the newest driver
  ''' instance are the ones the whole module uses.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    Config = New GBasic.GConfig
    MMessage = New GBasic.GMMessage
  End Sub

  Public Overrides Function Init(ByVal bBatchMode As Boolean, ByRef errorMsg As String) As Boolean
    Dim iniFilename As String
    Dim Message As String = Nothing  'Initialise par compatibilté fonction CGMessage.Init

    bBatchPrint = bBatchMode
    With GBasicGBGlobal_definst.GB
      ' If any base library fails to initialise, execution jumps to ExitWhenError and the function
      ' returns False without setting errorMsg.
      If Not .Init(True, "", "") Then GoTo ExitWhenError

      If Not GDeviceGDevGlobal_definst.GDev.Init() Then GoTo ExitWhenError
      If Not GUIGUIGlobal_definst.GU.Init() Then GoTo ExitWhenError

      If Not GSDKeyDGSDKDGlobal_definst.GSDKD.Init() Then GoTo ExitWhenError

      'Load module configuration
      iniFilename = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\GDrvKeyDuo.ini"

      ' Config must be initialised with the ini path before any read; the message database path
      ' defaults to a relative path that is joined to G7Path below.
      Config.Init(iniFilename)
      If Not Config.ReadString("Database", "Message", "Message\GMGDrvKeyDuo.mdb", Message, False) Then
        errorMsg = GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMConfigError) & " GDrvKeyDuo.ini"
        Return False
      End If

      If Not MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & Message) Then
        errorMsg = GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EIMMessageError) & " GDrvKeyDuo"
        Return False
      End If

      ReadConfig(Config)
      ' The port number is the text of Param up to the first comma, from the fourth character on:
      ' "COM3,x" gives Left = "COM3", Mid from 4 = "3", so NumPortKD = 3. Param must contain a
      ' comma, or Left gets a negative length and throws.
      NumPortKD = CShort(Mid(Left(Printer.Param, InStr(Printer.Param, ",", CompareMethod.Binary) - 1), 4))

      ' The full test also enables chips and sends all authorizations, so a detector that opens
      ' but does not respond makes Init fail with the status text from GetStatus.
      Dim testStatus As ERequestStatus = Me.TestKD(True, True)
      If testStatus <> ERequestStatus.ERSSuccess Then
        errorMsg = GDeviceGDevGlobal_definst.GDev.GetStatus(testStatus)
        Return False
      End If

      Return True
    End With

ExitWhenError:
  End Function


  Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
    With New frmConfigureAndTest
      .ObjPr = Me
      .ShowDialog()
    End With
  End Function


  Public Overrides Function Cancel(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)

    Using kd As BLLKDLib = GetKd()
      ' On port failure OpenPortUpdateRequest has already set and persisted the error status, so
      ' it is simply returned.
      If Not OpenPortUpdateRequest(kd, Request) Then Return Request.Status

      ' On success the whole quantity counts as processed; otherwise the status is not changed
      ' here and whatever the helper left is persisted.
      If ACCancelKeycard(kd, Request, bExtAntenna) Then
        Request.Status = ERequestStatus.CanceledTicket
        Request.NumberOfPrinted = Request.Quantity
      End If
    End Using

    Request.UpdateInProcess()
    Return Request.Status
  End Function

  Public Function Recycle(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus Implements GDevice.IPrinterRecycle.Recycle
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)

    Using kd As BLLKDLib = GetKd()
      If Not OpenPortUpdateRequest(kd, Request) Then Return Request.Status

      If GSDKeyD.GKDEncode.Recycle(kd, Request, bExtAntenna) Then
        Request.Status = ERequestStatus.ERSSuccess
      End If
      ' Both counts are set to the recycled-keycard count whether or not Recycle succeeded.
      Request.NumberOfPrinted = Request.NumberOfRecycledKeycard
      Request.Quantity = Request.NumberOfRecycledKeycard
    End Using
    Request.UpdateInProcess()
    Return Request.Status
  End Function

  Public Function RentalRead(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus Implements GDevice.IPrinterRental.RentalRead
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)
    Request.NumberOfPrinted = Request.Quantity

    Using kd As BLLKDLib = GetKd()
      If Not OpenPortUpdateRequest(kd, Request) Then Return Request.Status

      ReadRental(kd, Request, bExtAntenna)
    End Using

    ' Once the port opens, the request is reported successful with its full quantity; ReadRental's
    ' outcome does not affect the status.
    Request.Status = ERequestStatus.ERSSuccess
    Request.NumberOfPrinted = Request.Quantity
    Request.UpdateInProcess()
    Return Request.Status
  End Function

  Public Function RentalWrite(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus Implements GDevice.IPrinterRental.RentalWrite
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)

    Using kd As BLLKDLib = GetKd()
      If Not OpenPortUpdateRequest(kd, Request) Then Return Request.Status

      If RentalCode(kd, Request, bExtAntenna) Then
        Request.NumberOfPrinted = Request.Quantity
        ' A written rental leaves the request in Processing rather than success.
        Request.Status = ERequestStatus.Processing
      End If
    End Using
    Request.UpdateInProcess()
    Return Request.Status
  End Function

  Public Function EjectCard(ByVal Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.EjectCard
    Request.NumberOfPrinted = Request.Quantity
    Request.Status = ERequestStatus.ERSSuccess
    ' No device access: the request is marked fully done and the result of persisting it is
    ' returned.
    Return Request.UpdateInProcess()
  End Function

  Public Overrides Function GetStatus() As ERequestStatus
    ' Light check: connect and send the fixed telegram only, without enabling chips.
    Return TestKD(False, False)
  End Function

  ''' <summary>
  ''' A connection failure maps to EErrorDeviceDatatransfer and any failure while talking to the
  ''' device maps to GDevStateCommunicationError; sendAllAuthorizations matters only when
  ''' enableChips is True.
  ''' </summary>
  Private Function TestKD(ByVal enableChips As Boolean, ByVal sendAllAuthorizations As Boolean) As ERequestStatus
    Using kd As BLLKDLib = GetKd()
      Try
        kd.Connect()
      Catch ex As Exception
        Trace(TraceLevel.Error, "Error OpenPort COM" & NumPortKD)
        Return ERequestStatus.EErrorDeviceDatatransfer
      End Try

      Try
        kd.SendAsciiTelegram("u0001000000")

        If enableChips Then
          kd.EnableChips()
          If sendAllAuthorizations Then
            kd.SendAllAuthorizations()
          End If
        End If
      Catch ex As Exception
        Trace(TraceLevel.Error, "Error KeyDetectector does not respond - COM" & NumPortKD & " : " & ex.Message)
        Return ERequestStatus.GDevStateCommunicationError
      End Try
    End Using

    Return ERequestStatus.ERSSuccess
  End Function


  ''' <summary>
  ''' Authorization
  ''' </summary>
  Public Overrides Function Edit(ByVal Request As GDevice.GRequest, ByRef StringToPrint As String) As GDevice.GDeclaration.ERequestStatus
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)

    ' The writing state is persisted before any device work, so the request shows as in progress
    ' while encoding runs.
    Request.Status = ERequestStatus.EWriting
    Request.UpdateInProcess()

    ' Specimen requests never touch the detector and complete immediately with the full quantity.
    If Request.IsSpecimen Then
      Request.NumberOfPrinted = Request.Quantity
      Request.Status = ERequestStatus.ERSSuccess
      Request.UpdateInProcess()
      Return Request.Status
    Else
      Using kd As BLLKDLib = GetKd()

        If Not OpenPortUpdateRequest(kd, Request) Then Return Request.Status

        ' Each call encodes one keycard, so a success adds one to NumberOfPrinted and leaves the
        ' request in Processing.
        If ACEncodeKeycard(kd, Request, False, bDeleteExpiredlevels, bExtAntenna, bBatchPrint).Value Then
          Request.NumberOfPrinted += 1
          Request.Status = ERequestStatus.Processing
        End If
      End Using
      Request.UpdateInProcess()
      Return Request.Status
    End If
  End Function

  Public Function GetSerialNumber(ByVal Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.GetSerialNumber
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)
    ' Cleared first so the return value reflects only what ReadPersoClient stores during this
    ' call.
    Request.SerialNumber.Value = ""
    Request.NumberOfPrinted = Request.Quantity

    Using kd As BLLKDLib = GetKd()
      If Not OpenPortUpdateRequest(kd, Request) Then Return False

      ReadPersoClient(kd, Request, bExtAntenna)
    End Using

    Request.Status = ERequestStatus.ERSSuccess
    Request.UpdateInProcess()
    Return (Request.SerialNumber.Value <> "")
  End Function

  Public Function ReadPermission(ByVal Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.ReadPermission
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)

    Using kd As BLLKDLib = GetKd()
      ' Unlike the other operations this connects directly, so a port failure sets eRSBadPort
      ' without logging or persisting the request.
      Try
        kd.Connect()
      Catch ex As Exception
        Request.Status = ERequestStatus.eRSBadPort
        Return False
      End Try
      GSDKeyD.GKDEncode.ReadPermission(kd, Request, bExtAntenna)
    End Using

    ' The status is set but not persisted with UpdateInProcess here.
    Request.Status = ERequestStatus.ERSSuccess
    Return True

  End Function

  Public Function TreatMonetic(ByVal Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus Implements GDevice.IPrinterMonetic.TreatMonetic
    Dim bExtAntenna As Boolean = Me.UseExternAerial(Request)

    Using kd As BLLKDLib = GetKd()
      If Not OpenPortUpdateRequest(kd, Request) Then Return Request.Status

      ' Each case either sets success and jumps to exitfunction, which leaves the Using block and
      ' disposes kd, or falls through with the status as the helper left it.
      Select Case Request.MoneticFunction
        ' Totals and AFF need no card access but still require the port to open first.
        Case GDeclaration.ERTRequestMoneticType.EOperationTotal, GDeclaration.ERTRequestMoneticType.EOperationAFF
          Request.Status = ERequestStatus.ERSSuccess
          GoTo exitfunction
        Case GDeclaration.ERTRequestMoneticType.EGetValue
          'Get balance
          If ReadMonetic(kd, Request, bExtAntenna) Then
            Request.Status = ERequestStatus.ERSSuccess
            GoTo exitfunction
          End If
        Case GDeclaration.ERTRequestMoneticType.EDebit
          If WriteMonetic(kd, Request, bExtAntenna) Then
            Request.Status = ERequestStatus.ERSSuccess
            GoTo exitfunction
          End If

        ' An unknown function is rejected with the enum name appended to StatusText.
        Case Else
          Request.Status = ERequestStatus.GDevStateWrongParameter
          Request.StatusText = "TreatMonetic Unknown function " & Request.MoneticFunction.ToString()
      End Select
    End Using

exitfunction:
    Request.UpdateInProcess()
    Return Request.Status

  End Function

  ''' <summary>
  ''' Returns False for every request, so every helper call in this class receives False for the
  ''' antenna flag.
  ''' </summary>
  Private Function UseExternAerial(ByVal Request As GDevice.GRequest) As Boolean
    Return False
  End Function

  Private Function GetKd() As BLLKDLib
    ' Creates a new connection object on each call; the port enum is zero-based, so NumPortKD 3
    ' maps to value 2, at 19200 baud. Callers own it and dispose it through Using.
    Return New BLLKDLib(CType(0 + NumPortKD - 1, KDLibPort), 19200)
  End Function

  ''' <summary>
  ''' On failure this logs, sets EErrorDeviceDatatransfer with the port in StatusText and persists
  ''' the request, so callers only need to return Request.Status.
  ''' </summary>
  Private Function OpenPortUpdateRequest(ByVal bllkd As BLLKDLib, ByVal Request As GDevice.GRequest) As Boolean
    Try
      bllkd.Connect()
    Catch ex As Exception
      Trace(TraceLevel.Error, "Error OpenPort KD : COM" & NumPortKD & " " & ex.Message)
      Request.Status = ERequestStatus.EErrorDeviceDatatransfer
      Request.StatusText = "Port COM" & NumPortKD
      Request.UpdateInProcess()
      Return False
    End Try
    Return True
  End Function

  Public Overrides Sub Dispose()
    ' Sends a closing telegram on a fresh connection; any error is swallowed so disposal does not
    ' throw.
    Using kd As BLLKDLib = GetKd()
      Try
        kd.Connect()
        kd.SendAsciiTelegram("u0002000000")
      Catch
      End Try
    End Using

  End Sub


#Region "IFirmwareUpdate Support"

  Public Function QueryFirmwareUpdates() As GDevice.GFirmwareUpdate() Implements GDevice.IFirmwareUpdatable.QueryFirmwareUpdates
    ' When the printer type has no update directory, no updates are offered and no device is
    ' opened.
    Dim updateDirectory As String = Me.Printer.PrinterType.GetFirmwareUpdateDirectory()
    If String.IsNullOrEmpty(updateDirectory) Then Return Nothing

    ' Firmware work uses the device factory with a port name built from NumPortKD, e.g. "com3",
    ' instead of a BLLKDLib connection.
    Dim config As New KeyDetectorDuoConfig("com" & NumPortKD.ToString(), "KDDuo")
    Dim kd As Device = DeviceFactory.CreateDevice(config)
    Try
      kd.Initialize()

      Dim ikd As IUpdatable = TryCast(kd, IUpdatable)
      If ikd Is Nothing Then Return Nothing
      ' Devices older than 2.0.65 are offered no updates; e.g. version 2.0.64 compares below it
      ' and Nothing is returned.
      If kd.Version.CompareTo(New Version(2, 0, 65)) < 0 Then Return Nothing
      Dim updates As Collection(Of FirmwareUpdate) = ikd.CheckFirmwareUpdate(updateDirectory)
      If updates.Count = 0 Then Return Nothing
      Dim result As New List(Of GDevice.GFirmwareUpdate)
      For Each it As FirmwareUpdate In updates
        result.Add(ConvertFirmwareUpdate(it))
      Next
      Return result.ToArray()
    Catch ex As Exception
      Trace(TraceLevel.Error, "QueryFirmwareUpdates Error: " & ex.Message)
      Return Nothing
    Finally
      ' Runs on every path once the device exists, including the early Returns: the factory device
      ' is released, then TestKD(True, False) re-enables chips through BLLKDLib without resending
      ' authorizations.
      kd.Dispose()
      TestKD(True, False)
    End Try

  End Function

  Private Function ConvertFirmwareUpdate(ByVal updt As FirmwareUpdate) As GDevice.GFirmwareUpdate
    Return New GDevice.GFirmwareUpdate(updt.FullFileName)
  End Function
  Private Function FormatVersion(ByVal version As Version) As String
    Return String.Format("{0:00}.{1:00}.{2:00}", version.Major, version.Minor, version.Build)
  End Function

  Public Function ApplyFirmwareUpdate(ByVal firmwareUpdate As GDevice.GFirmwareUpdate) As Boolean Implements GDevice.IFirmwareUpdatable.ApplyFirmwareUpdate
    ' Recorded before anything can fail, so progress starts counting even if the update is then
    ' rejected.
    _dtStartFirmwareUpdate = DateTime.Now

    Dim config As New KeyDetectorDuoConfig("com" & NumPortKD.ToString(), "KDDuo")
    Dim kd As Device = DeviceFactory.CreateDevice(config)
    Try
      kd.Initialize()
      Dim ikd As IUpdatable = TryCast(kd, IUpdatable)
      If ikd Is Nothing Then Return False
      ' The function reaches True only when the device is updatable and UpdateFirmware raised no
      ' exception.
      ikd.UpdateFirmware(firmwareUpdate.Filename)
    Catch ex As Exception
      Trace(TraceLevel.Error, "ApplyFirmwareUpdate Error: " & ex.Message)
      Return False
    Finally
      ' As in QueryFirmwareUpdates, the device is released and chips are re-enabled even when the
      ' update failed.
      kd.Dispose()
      TestKD(True, False)
    End Try
    Return True
  End Function

  Public Overloads Function GetFirmwareUpdateProgress() As GDevice.FirmwareUpdateProgress Implements GDevice.IFirmwareUpdatable.GetFirmwareUpdateProgress
    '--> Progres 0-90 seconds : download file (0-75% progress)
    '--> Progres 90-180 seconds : flash to controller  (75-100% progress)

    Dim progressRatio As Integer

    ' Equal to DateTime's default value when no update has been started on this instance.
    If _dtStartFirmwareUpdate = Nothing Then
      progressRatio = 0
    Else
      Dim totalSeconds As Double = DateTime.Now.Subtract(_dtStartFirmwareUpdate).TotalSeconds

      ' A negative elapsed time, e.g. after the clock was set back, reports 0.
      If (totalSeconds < 0) Then
        progressRatio = 0
      ElseIf (totalSeconds < 90) Then
        ' The first 90 s map linearly to 0-75%: at 45 s, 45/90*75 = 37.5, which CInt rounds to 38.
        progressRatio = CInt((totalSeconds / 90.0) * 75.0)
      Else
        ' The next 90 s add up to 25%: at 135 s, 75 + CInt(12.5) = 75 + 12 = 87 with CInt's
        ' round-half-to-even; from 180 s on it is capped at 100.
        progressRatio = 75 + CInt(((totalSeconds - 90.0) / 90.0) * 25.0)
        If (progressRatio > 100) Then progressRatio = 100
      End If
    End If

    Return New FirmwareUpdateProgress(progressRatio, FirmwareDownloadStateEnum.Start)
  End Function

#End Region

End Class
