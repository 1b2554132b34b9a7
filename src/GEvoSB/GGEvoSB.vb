' Drives an Evolis card printer through the sbEv* driver calls and, when a key-card port is set, a
' key detector used to encode RFID tickets before printing. Init loads the shared modules,
' configuration and message file, then creates the Evolis driver and checks the card feeder type.
' Edit runs each card through the same steps: select the feeder, check its state, pick up a
' ticket, encode it if needed, then clear the page, draw backgrounds, the access-control barcode
' and fields, and print. The key detector is reached either through a KD library port or through a
' gate device kept in `kd`, which stays open across calls. Feeder states are written to a
' supervision file, and Dispose closes the detector and destroys the driver.
Option Strict Off
Option Explicit On

Imports SelraLia.BasicHelper
Imports GKDLibCS
Imports GSDControl
Imports GSDKeyD
Imports GBasic.GGBasic
Imports GDevice
Imports GDevice.GDeclaration
Imports GBasic
Imports VBa = Microsoft.VisualBasic.Compatibility.VB6.Support

Public Class GGEvoSB
    Inherits GDevice.GPrinterDriver
    Implements GDevice.IPrinterMonetic
    Implements GDevice.IPrinterReadPermission

    ''' <summary>
    ''' Loaded by Init from LocalIni\GEvoSB.ini, then passed to ReadConfig to fill the driver
    ''' settings.
    ''' </summary>
    Public Config As GConfig

	''' <summary>
	''' Message labels, looked up through FindMsg in message group 2 of the loaded message file.
	''' </summary>
	Private Enum ELabel
        ErrInitDriverEvolis = 1     '=YES|NO ?
        ErrStackerDoesNotMatch      '=Le paramétrage du chargeur ne correspond pas au type d'imprimante
    End Enum

    ''' <summary>
    ''' Works only after Init has loaded MMessage from the path read in the ini file.
    ''' </summary>
    Private Shared Function FindMsg(label As ELabel) As String
        Return MMessage.FindMessage(2, label)
    End Function

    ''' <summary>
    ''' Set only after sbEvCreate succeeds, so that Dispose calls sbEvDestroy only when a driver
    ''' instance exists.
    ''' </summary>
    Private bInitDLLEvolisDone As Boolean

	''' <summary>
	''' Filled by EditAccessControlBarcode for each card and read back by EditFields for fields of
	''' type eAccessControlBarcode, so the same barcode data appears in both places.
	''' </summary>
	Private _saveAccessControlBarcodeData As String
	Private _saveAccessControlHumanReadableBC As String

    ''' <summary>
    ''' Gate connection kept across calls. ConnectKDGate creates it, IsKDGateAlive tests it, and
    ''' DisconnectKD closes it and clears it.
    ''' </summary>
    Private kd As TorvoZo.Devices.TicketReaderFamily

    ''' <summary>
    ''' Values saved to the supervision file by SaveFeederState. EFS_UNKNOWN (-1) is written for the
    ''' second feeder on printers that have only one.
    ''' </summary>
    Private Enum EFeederState
        EFS_UNKNOWN = -1
        EFS_OK
        EFS_EMPTY
        EFS_NEAR_EMPTY
    End Enum

#Region "PrintContext"

    ''' <summary>
    ''' Built on first use by the _printContext property and reused for every text and barcode drawn
    ''' through the device context.
    ''' </summary>
    Private __printContext As SelraLia.PrintContext
    Private ReadOnly Property _printContext As SelraLia.PrintContext
        Get
            If (__printContext Is Nothing) Then
                __printContext = New SelraLia.PrintContext(0, 0, 3 / 0.254)
            End If
            Return __printContext
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Gives the caller a BLLDevice through bll for the configured key-detector model, and the
    ''' caller disposes it with Using. With the KD library, the port enum value is NumPortKD - 1
    ''' (Nothing converts to 0), opened at 19200 baud. Any other model goes through the gate
    ''' connection, allowing 3 connect attempts, and wraps kd.Communication. The returned status
    ''' says whether bll can be used.
    ''' </summary>
    Friend Function OpenPort(ByRef bll As BLLDevice) As DevStatusAndInfo
        If KDModel = EEvoKDModel.eEvoKDLib Then
            ' Example: NumPortKD = 4 gives port value 3.
            Dim kddll = New BLLKDLib(CType(Nothing, KDLibPort) + NumPortKD - 1, 19200)
            bll = kddll
            Try
                kddll.Connect()
            Catch exc As Exception
                Trace(TraceLevel.Error, "Error OpenPort KD : COM{0} {1}", NumPortKD, exc.Message)
                ' This port text becomes the status info, so the operator sees which COM port
                ' failed.
                Dim infoText = "Port COM" & NumPortKD
                Return New DevStatusAndInfo(ERequestStatus.eRSBadKeyDetectorPort, infoText)
            End Try
            Return New DevStatusAndInfo(ERequestStatus.ERSSuccess)
        End If
        Dim result = ConnectAndInitKDGate(3, False)
        If (result.Code = ERequestStatus.ERSSuccess) Then
            bll = New BLLSIO(kd.Communication)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Wraps OpenPort for request-driven calls. On failure it copies the status code and text into
    ''' the request and publishes them, so the caller only has to return Request.Status.
    ''' </summary>
    Private Function OpenPortUpdateRequest(ByRef bll As BLLDevice, Request As GDevice.GRequest) As Boolean
        Dim result = OpenPort(bll)
        If (result.Code <> ERequestStatus.ERSSuccess) Then
            Request.Status = result.Code
            Request.StatusText = result.Info
            Request.UpdateInProcess()
            Return False
        End If
        Return True
    End Function

#Region "Constructor/Destructor (GGEvoSB)"
    ''' <summary>
    ''' The base constructor runs first, so Printer is set before Config and MMessage are created.
    ''' </summary>
    Public Sub New(Printer As GPrinter)
        MyBase.New(Printer)
        Class_Initialize_Renamed()
    End Sub


    Private Sub Class_Initialize_Renamed()
        Config = New GConfig
        MMessage = New GMMessage
    End Sub

#End Region

#Region "Inits (GGEvoSB)"

    ''' <summary>
    ''' Returns False when any step fails. The GoTo done paths reach the end with no Return, so the
    ''' Boolean function gives its default False. The order matters: the global modules must be
    ''' ready before GLocalPath and G7Path are read, and the message file must be loaded before
    ''' FindMsg is used for driver errors.
    ''' </summary>
    Public Overrides Function Init(bBatchMode As Boolean, ByRef errorMsg As String) As Boolean
        Dim Path As String = ""
        bBatchPrint = bBatchMode

        ' old second first must be gPath, but this piece of code jam ODBC driver of dbexpress
        With GBasicGBGlobal_definst.GB
            If Not .Init(True, "", "") Then GoTo done
        End With

        If Not GDeviceGDevGlobal_definst.GDev.Init Then GoTo done
        If Not GDataGDGlobal_definst.GD.Init Then GoTo done
        If Not GUIGUIGlobal_definst.GU.Init Then GoTo done
        If Not GSDControlGSDGlobal_definst.GGSDC.Init Then GoTo done
        If Not GSDKeyDGSDKDGlobal_definst.GSDKD.Init Then GoTo done

        ' The ini file is always read from the local path. The message file named in it is
        ' resolved against G7Path.
        Dim gInitPath = GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\GEvoSB.ini"
        Config.Init(gInitPath)

        With Config
            If Not .ReadString("Database", "Message", "", Path, False) Then
				GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMConfigError) & " GEvoSB.ini", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
				GoTo done
			End If
		End With

        If Not MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & Path) Then
			GBasicGBGlobal_definst.GB.ErrorInitMessage(MessageForInit(EInitMessages.EIMInitError) & " GEvoSB", Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            GoTo done
        End If

        ' Settings are read for this printer type before the driver is touched, because bSBDebug,
        ' the feeder settings and the rotation flags come from here.
        ReadConfig(Config, Printer.PrinterTypeCode)

        ' This is the first call into the Evolis driver. Any exception it raises is reported with
        ' the ErrInitDriverEvolis message instead of a raw driver error.
        Try
            sbEvSetDebugMode(IIf(bSBDebug, 1, 0))
        Catch exc As Exception
            errorMsg = FindMsg(ELabel.ErrInitDriverEvolis)
            Trace(TraceLevel.Error, errorMsg)
            Return False
        End Try
        If bSBDebug Then Trace(TraceLevel.Info, "Driver Evolis version=" & sbEvGetVersion())

        ' A return of 0 means the driver instance was not created, so bInitDLLEvolisDone stays
        ' False.
        If sbEvCreate(0) = 0 Then
            errorMsg = "Error Initializing Evolis Driver (sbEvCreate)"
            Trace(TraceLevel.Error, errorMsg)
            Return False
        End If
        bInitDLLEvolisDone = True

        ' The feeder type is detected only if printer init succeeded, so a single check of cr
        ' covers both calls.
        Dim cr = sbEvInitPrinter()
        Dim nb As Integer
        If cr = ErrorEvolis.EEvoOK Then
            cr = sbEvDetectTypeChargeur(nb)
        End If
        If cr <> ErrorEvolis.EEvoOK Then
            errorMsg = "Error Initializing Evolis Driver(sbEvInitPrinter) : " & GetErrorTextEvolis(cr)
            Trace(TraceLevel.Error, errorMsg)
            Return False
        End If
        ' The detected feeder type must match the configured model: CP820 expects nb = 1 and
        ' CP8000_KD expects nb = 0. Other printer types are not checked. Example: a CP820
        ' reporting nb = 0 fails with the stacker mismatch message and "(code:0)".
        If (Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.eCardPrinter_CP820 And nb <> 1) Or (Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.eCardPrinter_CP8000_KD And nb <> 0) Then
            errorMsg = FindMsg(ELabel.ErrStackerDoesNotMatch) & " (code:" & nb & ")"
            Trace(TraceLevel.Error, errorMsg)
            Return False
        End If

        ApplyParamToPrinter()

        Return True
done:
    End Function
#End Region

    ''' <summary>
    ''' Shows the modal configure-and-test dialog on this driver and always returns True.
    ''' allowConfig is not used.
    ''' </summary>
    Public Overrides Function ConfigureAndTest(ByVal allowConfig As Boolean) As Boolean
        Dim frm As New frmConfigureAndTest
        With frm
            .ObjPr = Me
            .ShowDialog()
        End With
        Return True
    End Function

#Region "cancel"
    ''' <summary>
    ''' Does not touch the printer. Setting NumberOfPrinted to Quantity marks the request complete,
    ''' so a resumed Edit loop would print nothing.
    ''' </summary>
    Public Overrides Function Cancel(Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus
        Dim result = ERequestStatus.ERSSuccess
        Request.NumberOfPrinted = Request.Quantity
        Request.Status = result
        Request.UpdateInProcess()
        Return result
    End Function
#End Region

    ''' <summary>
    ''' The feeder is tested first, so a feeder fault hides a detector fault. The CP820 skips the
    ''' key-detector test.
    ''' </summary>
    Public Overrides Function GetStatus() As GDevice.GDeclaration.ERequestStatus
        Dim result = TestFeeder()
        If result <> ERequestStatus.ERSSuccess Then Return result
        If (Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.eCardPrinter_CP820) Then
            Return ERequestStatus.ERSSuccess
        End If
        Return TestKD()
    End Function

#Region "EDit"

    ''' <summary>
    ''' False both when no gate was ever created and when the existing one reports it is not alive.
    ''' </summary>
    Friend Function IsKDGateAlive() As Boolean
        Return (kd IsNot Nothing AndAlso kd.IsAlive)
    End Function

    ''' <summary>
    ''' Does nothing if the gate is already alive. Otherwise it creates a new gate on
    ''' COM&lt;NumPortKD&gt; and retries Connect, waiting 500 ms between failures. After maxTry
    ''' failures it rethrows the last exception. Example: maxTry = 3 gives at most three attempts
    ''' and two waits (1 s in total).
    ''' </summary>
    Friend Sub ConnectKDGate(maxTry As Integer)
        If IsKDGateAlive() Then
            Return
        End If
        Dim port = "COM" & NumPortKD
        kd = BLLSIO.CreateTicketReaderFamilyDevice(port, TicketReaderFamilyEnum.Duo)
        Dim count = 0
        While (True)
            Try
                kd.Connect()
            Catch ex As Exception
                Trace(TraceLevel.Warning, "Connect Error {0}/{1}: {2}", count + 1, maxTry, ex.Message)
                If Threading.Interlocked.Increment(count) >= maxTry Then
                    Throw ex
                End If
                Threading.Thread.Sleep(500)
                Continue While
            End Try
            Exit While
        End While
    End Sub

    ''' <summary>
    ''' Shared, so these flags are common to all instances of this class, while `kd` belongs to each
    ''' instance.
    ''' </summary>
    Private Shared _isConnectedAndConfigured As Boolean
    Private Shared _initKDDuoDone As Boolean

    ''' <summary>
    ''' Reuses an existing configured, live gate unless forceConnection is set. The flag is cleared
    ''' before reconnecting, so a failure in either step leaves it False and the next call tries
    ''' again. Connect and init failures both return eRSBadKeyDetectorPort, with the exception
    ''' message as info.
    ''' </summary>
    Friend Function ConnectAndInitKDGate(maxTry As Integer, forceConnection As Boolean) As DevStatusAndInfo
        If (Not forceConnection AndAlso _isConnectedAndConfigured AndAlso IsKDGateAlive()) Then Return New DevStatusAndInfo(ERequestStatus.ERSSuccess)
        _isConnectedAndConfigured = False
        Try
            ConnectKDGate(maxTry)
        Catch ex As Exception
            Trace(TraceLevel.Error, "Connect Error: " & ex.ToString())
            Return New DevStatusAndInfo(ERequestStatus.eRSBadKeyDetectorPort, ex.Message)
        End Try
        Try
            InitKDGate()
        Catch ex As Exception
            Trace(TraceLevel.Error, "Init Error: " & ex.ToString())
            Return New DevStatusAndInfo(ERequestStatus.eRSBadKeyDetectorPort, ex.Message)
        End Try
        _isConnectedAndConfigured = True
        Return New DevStatusAndInfo(ERequestStatus.ERSSuccess)
    End Function

    ''' <summary>
    ''' Uses a temporary BLLSIO over the open gate communication. The 100 ms pause comes before
    ''' chips are enabled and authorizations are sent.
    ''' </summary>
    Private Sub InitKDGate()
        Using bll = New BLLSIO(kd.Communication)
            System.Threading.Thread.Sleep(100)
            bll.EnableChips()
            bll.SendAllAuthorizations()
        End Using
    End Sub

    ''' <summary>
    ''' A NumPortKD of 0 or less means no key detector is configured, so the printer is reported
    ''' ready. For the gate model, a successful OpenPort is the only check. For the KD library, a
    ''' telegram is sent to see whether the device answers.
    ''' </summary>
    Private Function TestKD() As GDevice.GDeclaration.ERequestStatus
        If (NumPortKD <= 0) Then Return ERequestStatus.ERSSuccess
        Dim bll As BLLDevice = Nothing
        Dim result = OpenPort(bll)
        If (result.Code <> ERequestStatus.ERSSuccess) Then Return result.Code
        If KDModel = EEvoKDModel.eEvoKDGate Then Return ERequestStatus.ERSSuccess ' no test possible
        Using bll
            Try
                bll.SendAsciiTelegram("u0001000000")
                ' Chips and authorizations are sent only after the first successful test. The flag
                ' is shared, so later tests skip this step.
                If Not _initKDDuoDone Then
                    bll.EnableChips()
                    bll.SendAllAuthorizations()
                    _initKDDuoDone = True
                End If
            Catch ex As Exception
                Trace(TraceLevel.Error, "TestKD KeyDetectector does not respond - COM" & NumPortKD & " : " & ex.Message)
                Return ERequestStatus.eRSBadKeyDetector
            End Try
        End Using
        Return ERequestStatus.ERSSuccess
    End Function

    '=========================================
    'Get Status TestFeeder
    '
    'Input Variables:
    '
    'GetStatus : True == No error
    '=========================================
    Private Function TestFeeder(Optional nBac As ESetBacSelection = ESetBacSelection.ESBSBoth) As GDevice.GDeclaration.ERequestStatus

        Dim Bac1Empty, Bac1empty1, Bac2Empty, Bac2Empty1 As Boolean

        Dim cr As ErrorEvolis
        Dim State1, State2, State3 As Integer

        Dim i As Short = Nothing

        Dim result As ERequestStatus = ERequestStatus.ERSSuccess

        ' Polls the card state up to 5 times. It stops early only when the call succeeds and
        ' State1 is not negative, and each failed poll is traced.
        For i = 1 To 5
            cr = sbEvGetCardState(State1, State2, State3)
            If cr = ErrorEvolis.EEvoOK And State1 >= 0 Then Exit For
            Trace(TraceLevel.Error, "TestFeeder Error  " & i & "/5 cr=" & cr & "  state1=" & State1 & " " & GetErrorTextEvolis(cr))
        Next
        ' Only a driver error aborts. A successful call whose State1 is still negative after 5
        ' polls is treated as state 0 below.
        If cr <> ErrorEvolis.EEvoOK Then Return TranslateErrorEvolis(cr)

        If State1 < 0 Then State1 = 0

		' The CP820 reports a single feeder: State1 = 1 means empty and any other value means OK.
		If Printer.PrinterTypeCode = GDevice.GDeclaration.EPrinterType.eCardPrinter_CP820 Then
			Dim mvarFeeder1 As EFeederState

			If State1 = 1 Then
				result = ERequestStatus.eRSSupplyEmpty
                mvarFeeder1 = EFeederState.EFS_EMPTY
            Else
                mvarFeeder1 = EFeederState.EFS_OK
            End If
            Dim dummy As EFeederState = EFeederState.EFS_UNKNOWN
            SaveFeederState(mvarFeeder1, dummy)

            Return result
        End If

        ' State1 bit 0 and bit 1 mark feeder 1 and feeder 2 as empty. State2 gives the near-empty
        ' bits, which count only when the same feeder is not empty. Example: State1 = 2 and State2
        ' = 1 give feeder 1 near-empty and feeder 2 empty.
        Bac1Empty = (State1 And 1) <> 0
        Bac2Empty = (State1 And 2) <> 0
        Bac1empty1 = ((State1 And 1) = 0) And ((State2 And 1) <> 0)
        Bac2Empty1 = ((State1 And 2) = 0) And ((State2 And 2) <> 0)

        Dim mvarFeeder = CType(IIf(Bac1Empty, EFeederState.EFS_EMPTY, IIf(Bac1empty1, EFeederState.EFS_NEAR_EMPTY, EFeederState.EFS_OK)), EFeederState)
        Dim mvarFeeder2 = CType(IIf(Bac2Empty, EFeederState.EFS_EMPTY, IIf(Bac2Empty1, EFeederState.EFS_NEAR_EMPTY, EFeederState.EFS_OK)), EFeederState)

        ' With both feeders selected, supply is empty only when both are empty. Example: State1 =
        ' 2 gives success for ESBSBoth and ESBSBac1 but eRSSupplyEmpty for ESBSBac2.
        Select Case nBac
            Case ESetBacSelection.ESBSBoth
                If Bac1Empty And Bac2Empty Then
                    result = ERequestStatus.eRSSupplyEmpty
                End If
            Case ESetBacSelection.ESBSBac1
                If Bac1Empty Then
                    result = ERequestStatus.eRSSupplyEmpty
                End If
            Case ESetBacSelection.ESBSBac2
                If Bac2Empty Then
                    result = ERequestStatus.eRSSupplyEmpty
                End If
        End Select

        ' Feeder states are saved whatever the result, so supervision also sees near-empty feeders
        ' that do not stop printing.
        SaveFeederState(mvarFeeder, mvarFeeder2)

        Return result

    End Function

#Region "Compatibility VB6"
    ''' <summary>
    ''' Set by Init from its bBatchMode argument and passed to the encode calls.
    ''' </summary>
    Private bBatchPrint As Boolean

    ' for compatibility with old version
    Public Overrides Function Edit(Request As GDevice.GRequest, ByRef StringToPrint As String) As GDevice.GDeclaration.ERequestStatus
        ' The request is published as printing before anything else, so callers see progress even
        ' when it fails early.
        Request.Status = GDevice.GDeclaration.ERequestStatus.InPrinting
        Request.UpdateInProcess()

        If Request.PaperSource = EPaperSource.ePSContactless Then ' Contactless
            Return EditContactless(Request)
        End If

        Dim cr As ErrorEvolis
        Dim bacSelection As ESetBacSelection
        ' FeederA and FeederB map to the same feeders as Source1 and Source2. Any other source
        ' lets the driver use both feeders.
        Select Case Request.PaperSource
            Case GDevice.GDeclaration.EPaperSource.ePSSource1, EPaperSource.ePSKeyCardPrinterFeederA
                bacSelection = ESetBacSelection.ESBSBac1
            Case GDevice.GDeclaration.EPaperSource.ePSSource2, EPaperSource.ePSKeyCardPrinterFeederB
                bacSelection = ESetBacSelection.ESBSBac2
            Case Else
                bacSelection = ESetBacSelection.ESBSBoth
        End Select

        cr = sbEvSetBacSelection(bacSelection)

        Dim result As ERequestStatus = TranslateErrorEvolis(cr)
        If result <> ERequestStatus.ERSSuccess Then
            Request.Status = result
            Request.UpdateInProcess()
            Return Request.Status
        End If

        Dim card, retry As Integer

        ' Starts after the cards already printed, so a request that stopped partway resumes with
        ' the next card and does not print from 1 again.
        For card = Request.NumberOfPrinted + 1 To Request.Quantity

			' The feeder is checked again for every card, so a feeder that empties mid-request
			' stops the loop with the cards printed so far counted.
			result = TestFeeder(bacSelection)
			If result <> ERequestStatus.ERSSuccess Then
				Request.Status = result
				Request.UpdateInProcess()
                Return Request.Status
            End If

            ' Encoding happens only for key-card sources, never for specimens, and only when a key
            ' detector port is configured. Each attempt takes a ticket to the coding position,
            ' opens the detector, and encodes. A failed attempt ejects the ticket and tries again
            ' with a fresh one.
            If IsSourceKeyCard(Request.PaperSource) And Not Request.IsSpecimen And NumPortKD > 0 Then
                ' Choose a RFID Ticket with Headset
                ' import rfid badges from headset coding
                For retry = 1 To MaxRetryEncode
                    Request.Status = ERequestStatus.InPrinting
                    Request.StatusText = ""
					If Not GetTicket(Request, True) Then Return Request.Status

					Dim bll As BLLDevice = Nothing
					If Not OpenPortUpdateRequest(bll, Request) Then Return Request.Status
					Using bll
						Dim resp = GKDEncode.ACEncodeKeycard(bll, Request, bAutoRecycleRearStack, bDeleteExpiredlevels, IsExternal(Request.PaperSource), bBatchPrint)
						' A successful encode leaves the retry loop with the ticket still under
						' the antenna, ready to be moved to the print head.
						If resp.Value Then Exit For
						Trace(TraceLevel.Error, "Edit Error DataEncode (step " & retry & "/" & MaxRetryEncode & ") status=" & Request.Status)
					End Using

                    If Not EjectTicketBack(Request) Then Return Request.Status

                    Dim ejectOK = True

                    ' Encode errors and bad-directory errors stop the request at once instead of
                    ' retrying.
                    Select Case Request.Status
                        Case ERequestStatus.eRSKeyCardEncodeError, ERequestStatus.eRSBadDirCard
                            ejectOK = False
                    End Select

                    ' The last failed attempt also stops the request, after the bad ticket has
                    ' been ejected.
                    If retry = MaxRetryEncode Then ejectOK = False

                    If Not ejectOK Then
                        Request.UpdateInProcess()
                        Return Request.Status
                    End If
                Next retry

                If Not MoveTicketToPrintPos(Request) Then Return Request.Status
                ' Moves a ticket to the print position
            Else
                If Not GetTicket(Request, False) Then Return Request.Status
            End If

            ' The page is cleared before each card. The access-control barcode is drawn before the
            ' fields because EditFields copies the barcode values it saves.
            sbEvPageClear()
            EditBackgrounds(Request)
            ' If barcode permissions fail, the ticket picked for this card is ejected unprinted
            ' and the request stops.
            If Not EditAccessControlBarcode(Request) Then
                Request.UpdateInProcess()
                EjectTicketBack(Request)
                Return Request.Status
            End If
            EditFields(Request)
            If Not PrintTicket(Request) Then Return Request.Status

            ' Counted only after the print succeeds, so a failed print is retried when the request
            ' resumes.
            Request.NumberOfPrinted += 1

        Next card

		' Run again at the end only to refresh the saved feeder states. Its result is ignored.
		TestFeeder(ESetBacSelection.ESBSBoth)
        Request.Status = ERequestStatus.ERSSuccess
        Request.UpdateInProcess()
		Return Request.Status

	End Function


	''' <summary>
	''' Encodes a contactless card without printing, and with the automatic rear-stack recycle
	''' turned off. On success one card is counted and the status becomes eRSContactlessOK.
	''' Otherwise the status is left as Edit or the encode call set it.
	''' </summary>
	Private Function EditContactless(ByRef Request As GDevice.GRequest) As GDevice.GDeclaration.ERequestStatus

		Dim bll As BLLDevice = Nothing
		If Not OpenPortUpdateRequest(bll, Request) Then Return Request.Status

		Using bll
			Dim respEnc = GKDEncode.ACEncodeKeycard(bll, Request, False, bDeleteExpiredlevels, IsExternal(Request.PaperSource), bBatchPrint)
			If respEnc.Value Then
				Request.NumberOfPrinted += 1
                Request.Status = ERequestStatus.eRSContactlessOK
            End If
        End Using

		Request.UpdateInProcess()
		Return Request.Status

	End Function

#End Region

#Region "Read Serial Number"
    ''' <summary>
    ''' Reads the card directory on the monetic reading unit and stores its descriptor as the serial
    ''' number. Returns True only when that string is not empty. Read exceptions go into the request
    ''' and return False.
    ''' </summary>
    Public Function GetSerialNumber(Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.GetSerialNumber

        Dim bll As BLLDevice = Nothing
        If Not OpenPortUpdateRequest(bll, Request) Then Return False

        Using bll
            Try
                Dim direc = bll.ReadDirectory(ReadingUnit.eCadenceMonetique, GSDControl.GAccessControl.GetBllReadFlags())
                Request.SerialNumber.Value = direc.Descriptor.ToString()
            Catch exc As Exception
                DevStatusAndInfo.UpdateRequestWithException(Request, exc)
                Return False
            End Try
        End Using

		Request.Status = ERequestStatus.ERSSuccess
		Request.UpdateInProcess()
		Return (Request.SerialNumber.Value <> "")

	End Function

#End Region

	''' <summary>
	''' Source0 to Source3 and Contactless count as key-card sources. FeederA and FeederB do not, so
	''' those requests print without encoding.
	''' </summary>
	Private Function IsSourceKeyCard(P As GDevice.GDeclaration.EPaperSource) As Boolean
        Return (P = EPaperSource.ePSSource0 Or P = EPaperSource.ePSSource1 Or P = EPaperSource.ePSSource2 _
            Or P = EPaperSource.ePSSource3 Or P = GDevice.GDeclaration.EPaperSource.ePSContactless)
    End Function

#Region "Internal Procedure for Edit"

    '=========================================
    'Get Ticket at given position
    '
    'Input Variables:
    'Ticket : (type) CodingPosition
    '
    'Output Variables:
    'None
    '=========================================
    Private Function GetTicket(ByRef Request As GDevice.GRequest, bCodingPosition As Boolean) As Boolean

		' With bCodingPosition the ticket ends under the antenna for encoding. Otherwise it ends
		' under the print head.
		Dim cr As ErrorEvolis
		If bCodingPosition Then
            cr = sbEvCarteSousTete()

            ' warning Representation can be ambiguous, Ticket in coding position
            ' had been rejected we must enter again in the coding position
            If cr <> ErrorEvolis.EEvoOK Then
                cr = sbEvRejecteCarte()
                If cr = ErrorEvolis.EEvoOK Then cr = sbEvCarteSousTete()
            End If

            If cr = ErrorEvolis.EEvoOK Then cr = sbEvCarteSousAntenne()

        Else
            cr = sbEvCarteSousTete()
        End If

        ' Any failure is translated into the request status and published, so callers only return
        ' Request.Status.
        If cr <> ErrorEvolis.EEvoOK Then SelectErrorEvolis(Request, cr)

        Return (cr = ErrorEvolis.EEvoOK)
    End Function

    '=========================================
    'Move ticket to print position
    '
    'Input Variables:
    'none
    '
    'Output Variables:
    '=========================================
    Private Function MoveTicketToPrintPos(ByRef Request As GDevice.GRequest) As Boolean
        Dim cr As ErrorEvolis

        ' Moves the encoded ticket from the antenna to the print head.
        cr = sbEvCarteSousTete()
        If cr <> ErrorEvolis.EEvoOK Then SelectErrorEvolis(Request, cr)

        Return (cr = ErrorEvolis.EEvoOK)

    End Function

    '=========================================
    'Eject ticket back
    '
    'Input Variables:
    'none
    '
    'Output Variables:
    'True = no print errors
    '=========================================
    Private Function EjectTicketBack(ByRef Request As GDevice.GRequest) As Boolean

        Dim cr As ErrorEvolis
        ' Rejects the current ticket. Edit uses this for failed encodes and failed barcode
        ' permissions.
        cr = sbEvRejecteCarte()
        If cr <> ErrorEvolis.EEvoOK Then SelectErrorEvolis(Request, cr)

        Return (cr = ErrorEvolis.EEvoOK)

    End Function

    '=========================================
    'Print current Ticket
    '
    'Input Variables:
    'None
    '
    'Output Variables:
    'True = no print errors
    '=========================================
    Private Function PrintTicket(ByRef Request As GDevice.GRequest) As Boolean

        Dim cr As ErrorEvolis
        ' Prints the page built by the earlier sbEvPage* calls on the ticket under the head.
        cr = sbEvPrintPage(0)
        If cr <> ErrorEvolis.EEvoOK Then SelectErrorEvolis(Request, cr)

        Return (cr = ErrorEvolis.EEvoOK)

    End Function

    ''' <summary>
    ''' Port, write, no-answer, command and parameter errors all become eRSBadPort. Any code not
    ''' listed becomes a device timeout.
    ''' </summary>
    Private Function TranslateErrorEvolis(cr As ErrorEvolis) As GDevice.GDeclaration.ERequestStatus
        Dim result As ERequestStatus
        Select Case cr
            Case ErrorEvolis.EEvoOK : result = ERequestStatus.ERSSuccess
            Case ErrorEvolis.EEvoErrorOpenPort : result = ERequestStatus.eRSBadPort
            Case ErrorEvolis.EEvoWriteError : result = ERequestStatus.eRSBadPort
            Case ErrorEvolis.EEvoNoAnswer : result = ERequestStatus.eRSBadPort
            Case ErrorEvolis.EEvoErrorCommand : result = ERequestStatus.eRSBadPort
            Case ErrorEvolis.EEvoErrorParameter : result = ERequestStatus.eRSBadPort
            Case ErrorEvolis.EEvoErrorTimeOut : result = ERequestStatus.GDevStateDevTimeout
            Case ErrorEvolis.EEvoErrorHead : result = ERequestStatus.eRSBadHeadSpooler
            Case ErrorEvolis.EEvoCoverOpen : result = ERequestStatus.eRSELCOpen
            Case ErrorEvolis.EEvoFeederEmpty : result = ERequestStatus.eRSSupplyEmpty
            Case ErrorEvolis.EEvoErrorRibbon : result = ERequestStatus.eRSRibbonEnd
            Case Else : result = ERequestStatus.GDevStateDevTimeout
        End Select
        Return result
    End Function
    '=========================================
    'Select Error the card
    '
    'Input Variables:
    'cr (type)  ReturnCode Evolis
    '
    'Output Variables:
    'Request.Status(type) New ERequestStat
    '=========================================
    Private Sub SelectErrorEvolis(ByRef Request As GDevice.GRequest, cr As ErrorEvolis)
        ' The status text holds both the driver's text and the numeric code, e.g. "code : <text>
        ' (5)" for code 5.
        Request.Status = TranslateErrorEvolis(cr)
        Request.StatusText = "code : " & GetErrorTextEvolis(cr) & " (" & cr & ")"
        Request.UpdateInProcess()
        Trace(TraceLevel.Error, "SelectErrorEvolis Error Evolis : " & Request.StatusText)
    End Sub

    ''' <summary>
    ''' Only the first background of the request is drawn. The image is the first file in
    ''' UserPicture whose name is the background code with any extension, and nothing is drawn if
    ''' none exists.
    ''' </summary>
    Private Sub EditBackgrounds(ByRef Request As GDevice.GRequest)

        Dim backg As New GRBackground
        If Not Request.FindFirstBackground(backg) Then Exit Sub

        Dim result As Integer
        Dim path = GBasicGBGlobal_definst.GB.GPath & "\UserPicture\"
        Dim file = ""
        ' Errors from Dir are ignored, and file stays empty, so background drawing is skipped.
        On Error Resume Next
        file = Dir(path & backg.BackgroundCode & ".*")
        On Error GoTo 0
        If (file <> "") Then
            file = path & file
            sbEvPageImageInsertMode(SBEV_ImageInsertion.SBEV_ImageTopLeft)
            result = sbEvPageImageDraw(file, 0, 0, 0, 0, 0)
            If result <> 0 Then
                Trace(TraceLevel.Error, "Error sbEvPageImageDraw <" & file & "> cr=" & result)
            End If
        End If
    End Sub

    Private Sub EditFields(Request As GDevice.GRequest)

        Dim field As New GRField

        Dim find = Request.FindFirstField(field)
        While find

            ' Info keeps the value of the card before, so each card after the first adds one step.
            If field.AutoIncr <> 0 And Request.NumberOfPrinted <> 0 Then
                ' Example: Info "7" with AutoIncr 1 gives 8. Str(8) returns " 8" and Trim removes
                ' the leading space.
                Dim new_val As Short = Val(field.Info) + field.AutoIncr
                field.Info = Trim(Str(new_val))
            End If

            Select Case field.FieldType
                Case GDevice.GDeclaration.EFieldType.EFDTXT, EFieldType.eFillInTextBox
                    EditTextField(field)
                Case GDevice.GDeclaration.EFieldType.EFDIMG
                    EditPictureField(field)
                Case GDevice.GDeclaration.EFieldType.BarCode
                    EditBarCodeField(field, field.Info, False)
                Case EFieldType.eAccessControlBarcode
                    ' The field's own data is replaced by the barcode saved for this card, with
                    ' the matching human-readable text.
                    field.Info = _saveAccessControlBarcodeData
                    EditBarCodeField(field, _saveAccessControlHumanReadableBC, False)
                Case GDevice.GDeclaration.EFieldType.EFDDTE
                    ' Info holds the date format pattern and is replaced by the current time
                    ' formatted with it.
                    field.Info = VBa.Format(Now, field.Info)
                    EditTextField(field)
                Case GDevice.GDeclaration.EFieldType.eUserPicture
                    ' An empty photo name skips the field.
                    If field.Info = "" Then GoTo NextField
                    find = EditPictureField(field)

                Case EFieldType.eSerialNumberFull, GDevice.GDeclaration.EFieldType.eSerialNumber, EFieldType.eSerialNumberWithLuhnKey, _
                        EFieldType.eSpecimenDate, EFieldType.eSpecimenNumber
                    If (Request.SerialNumber.Value = "") Then
                        GoTo NextField
                    End If
                    ' When the formatted serial has three dash-separated parts "A-B-C", the
                    ' specimen number prints A, the Luhn key B, the specimen date C and the serial
                    ' "A-B". Other shapes print the full formatted value.
                    field.Info = FormatSerialNumberWithLuhnKey(Request.SerialNumber.Value, False)
                    Dim sserr = field.Info.Split("-"c)
                    If (field.FieldType = EFieldType.eSpecimenNumber) Then
                        If (sserr.Length = 3) Then
                            field.Info = sserr(0)
                        End If
                    ElseIf (field.FieldType = EFieldType.eSpecimenDate) Then
                        If (sserr.Length = 3) Then
                            field.Info = sserr(2)
                        End If
                    ElseIf (field.FieldType = EFieldType.eSerialNumberWithLuhnKey) Then
                        If (sserr.Length = 3) Then
                            field.Info = sserr(1)
                        End If
                    ElseIf (field.FieldType = EFieldType.eSerialNumber) Then
                        If (sserr.Length = 3) Then
                            field.Info = sserr(0) & "-" & sserr(1)
                        End If
                    End If
                    EditTextField(field)
                Case EFieldType.eTicketCode
                    ' Only the first ticket code is printed, and only when it has a permission
                    ' serial number.
                    If (Request.RTicketsCodes IsNot Nothing) AndAlso (Request.RTicketsCodes.Count > 0) AndAlso (Request.RTicketsCodes(1).PermissionSerialNumber <> "") Then
                        field.Info = Request.RTicketsCodes(1).PermissionSerialNumber
                        EditTextField(field)
                    End If
            End Select

NextField:
            find = Request.FindNextField(field)
        End While
    End Sub

    Private Function EditAccessControlBarcode(request As GDevice.GRequest) As Boolean
        _saveAccessControlBarcodeData = String.Empty
        _saveAccessControlHumanReadableBC = String.Empty
        ' Saved barcode values are cleared for every card, so a card with no barcode never reuses
        ' the previous card's data. Permissions are created only for non-key-card sources and only
        ' when control barcodes are allowed. A missing access control or NOT_PERFORMED counts as
        ' success, and only FAILED returns False.
        If Not IsSourceKeyCard(request.PaperSource) And Not bNoControlBarCode Then
            Dim barCodePermRes As CreateBarcodePermissionsView
            If GAccessControl.CurrentAccessControl Is Nothing Then Return True 'OK
            barCodePermRes = GAccessControl.CurrentAccessControl.CreateBarcodePermissions(request)
            Select Case barCodePermRes.Status
                Case CreateBarcodePermissionsStatusEnum.FAILED : Return False 'ERROR
                Case CreateBarcodePermissionsStatusEnum.NOT_PERFORMED : Return True 'OK
                Case Else
                    _saveAccessControlBarcodeData = barCodePermRes.Field.Info
                    _saveAccessControlHumanReadableBC = barCodePermRes.BarcodeData
                    ' The barcode is drawn at once with its human-readable text forced on.
                    EditBarCodeField(barCodePermRes.Field, barCodePermRes.BarcodeData, True)
            End Select
        End If
        Return True 'OK
    End Function


    ''' <summary>
    ''' Size comes from the field's XDim and YDim, or from the printer's picture size divided by 12
    ''' when either is 0. The rotation is derived from WritingDirection and the rotate-print flag.
    ''' Position and size are sent in tenths of millimetres, so w and h are multiplied by 10.
    ''' </summary>
    Private Function EditPictureField(Field As GDevice.GRField) As Boolean
        ' Picture field => size in pixel => convert into tenth of millimeter and add biggest side

        sbEvPageImageInsertMode(SBEV_ImageInsertion.SBEV_ImageTopLeft)

        Dim result As Integer
		Dim cr As Integer
		Dim w, h As Integer

        If Field.XDim <> 0 And Field.YDim <> 0 Then
            w = Field.XDim
            h = Field.YDim
        Else
            w = Printer.PrinterType.PictureWidth / 12
            h = Printer.PrinterType.PictureHeight / 12
        End If

        ' Example: WritingDirection 0 gives (360 + 270) Mod 360 = 270, and 90 gives 180. With
        ' bRotatePrint, 270 becomes 90.
        cr = (360 - Field.WritingDirection + 270) Mod 360
        If bRotatePrint Then cr = (cr + 180) Mod 360

        Dim info = Field.Info
        ' A name with no extension is taken as a JPG in the local PRINT\PHOTO folder.
        If InStr(info, ".") = 0 Then info = info & ".JPG"
        info = GBasicGBGlobal_definst.GB.GLocalPath & "\PRINT\PHOTO\" & info

        ' At 90 or 270 degrees the image lies on its side, so width and height are swapped.
        ' Example: 40 x 30 becomes 30 x 40.
        If cr Mod 180 <> 0 Then
            Dim h_ As Integer = h : h = w : w = h_
        End If

        Dim dp As Point = ComputePointInTenthOfMillimeter(Field)
        ' When the card is printed rotated, the mirrored point is the far corner, so the image
        ' size is subtracted to get back to the top-left corner.
        If bRotatePrint Then
			dp.X -= w * 10
			dp.Y -= h * 10
		End If

		result = sbEvPageImageDraw(info, cr, dp.X, dp.Y, w * 10, h * 10)
		If result <> 0 Then
			Trace(TraceLevel.Error, "Error sbEvPageImageDraw <" & Field.Info & "> cr=" & result)
		End If

        Return (result = 0)

    End Function


    ''' <summary>
    ''' The field position plus the printer offsets Printer.dx and Printer.dy, in the same unit as
    ''' the location. CO370 compatibility adds a further 2 and 1. With bRotatePrint the point is
    ''' mirrored against fixed constants so the layout turns 180 degrees.
    ''' </summary>
    Private Function ComputePointF(field As GDevice.GRField) As PointF
        Dim XX As Double = field.Location.X + Printer.dx
		Dim YY As Double = field.Location.Y + Printer.dy
		If GGlobal.bCompatCO370 Then
			XX += 2
			YY += 1
		End If

        If bRotatePrint Then
            XX = 86.02133333333333 - XX
            YY = 54.864 - YY
        End If

        Return New PointF(XX, YY)
    End Function

    Private Function ComputePointInTenthOfMillimeter(field As GDevice.GRField) As Point
        Dim pf = ComputePointF(field)
        ' CInt rounds to even on .5. Example: X = 10.25 gives 102.5, which becomes 102.
        Return New Point(CInt(pf.X * 10), CInt(pf.Y * 10))
    End Function

    ''' <summary>
    ''' Draws with the shared print context on the driver page's device context. A quarter turn is
    ''' added to the field rotation, half a turn more when printing rotated, and the font is scaled
    ''' to 95%.
    ''' </summary>
    Private Sub EditTextFieldNew(Field As GDevice.GRField)
        Dim param As SelraLia.PrintTextParam = Field.MakePrintTextParam()
        param.Rotation = (param.Rotation + 90) Mod 360
        If bRotatePrint Then param.Rotation = (param.Rotation + 180) Mod 360
        param.FontHeight *= 0.95!
        param.FontWidth *= 0.95!
        If Field.Info = "#" Then Field.Info = " "
        ' sbEvPageGetSreenDC : Retrieves a device-context handle that can be used to draw using Windows functions.
        _printContext.PrintTextDirect(New IntPtr(sbEvPageGetSreenDC), Field.Info, ComputePointF(Field), param, False)
    End Sub

    'Edit text field
    Private Sub EditTextField(Field As GDevice.GRField)
        If Field.Info = "#" Then Field.Info = " " ' Security if ## not replace by hole line

        ' When the new font coding unit is enabled, the device-context path replaces the driver
        ' text calls below.
        If GDataGDGlobal_definst.GD.GDConfig.NewFontsCodingUnit.Value Then
            EditTextFieldNew(Field)
            Return
        End If

        ' Does not print an empty Field
        If String.IsNullOrEmpty(Field.Info) Then Return
        Dim writingDirection As Integer
        ' Example: BottomToTop gives 90, and with bRotatePrint it becomes 270. Unknown directions
        ' print left to right.
        Select Case Field.WritingDirection
            Case GDevice.GDeclaration.EFieldWritingDirection.EFWDLeftToRight : writingDirection = 0
            Case GDevice.GDeclaration.EFieldWritingDirection.EFWDBottomToTop : writingDirection = 90
            Case GDevice.GDeclaration.EFieldWritingDirection.EFWDRightToLeft : writingDirection = 180
            Case GDevice.GDeclaration.EFieldWritingDirection.EFWDTopToBottom : writingDirection = 270
            Case Else : writingDirection = 0
        End Select
        If bRotatePrint Then writingDirection = (writingDirection + 180) Mod 360
        ' Reverse style swaps text and back colours. Otherwise the first back-colour argument is
        ' whether the back colour equals white (&HFFFFFF).
        If Field.Style = EFieldStyle.eReverse Then
            sbEvPageSetTextColor(Field.BackColor)
            sbEvPageSetBkColor(0, Field.TextColor)
        Else
            sbEvPageSetTextColor(Field.TextColor)
			sbEvPageSetBkColor(Field.BackColor = &HFFFFFF, Field.BackColor)     'removal 11/03/2002 for Blue box printing
		End If

        Dim p = Field.Font
        If String.IsNullOrEmpty(p) Then p = "Arial"
        sbEvPageSetFontName(p)

        sbEvPageSetFontOrientation(writingDirection)
        ' In CO370 compatibility the height comes from YDim, always bold: a 4 x 4 field gives 27
        ' and YDim 3 gives 39. Otherwise height and width are the field's font sizes times 10,
        ' e.g. 2.5 gives 25.
        If GGlobal.bCompatCO370 Then
            Dim h As Integer
            If Field.XDim = 4 And Field.YDim = 4 Then
                h = 27
            Else
                h = Field.YDim * 13
            End If
            sbEvPageSetFontHeight(h)
            sbEvPageSetFontBold(1)

        Else
            sbEvPageSetFontHeight(Field.FontHeight * 10)
            sbEvPageSetFontBold(Field.Style = EFieldStyle.EFSBold)
            sbEvPageSetFontWidth(Field.FontWidth * 10)

        End If

        sbEvPageSetFontItalic(Field.Style = EFieldStyle.EFSItalic)
        sbEvPageSetFontUnderlined(Field.Style = EFieldStyle.EFSUnderLine)

        Dim dp = ComputePointInTenthOfMillimeter(Field)
        sbEvPageTextDraw(Field.Info, dp.X, dp.Y)

    End Sub

    ''' <summary>
    ''' Nothing is drawn when the field has no data. The reading direction adds a quarter turn to
    ''' TextRotation, e.g. 0 gives 90, and 270 with bRotatePrint.
    ''' </summary>
    Private Sub EditBarCodeField(ByRef Field As GDevice.GRField, humanReadableBC As String, alwaysPrintHumanReadable As Boolean)

        If String.IsNullOrEmpty(Field.Info) Then Return
        Dim readingDirection = (Field.TextRotation + 90) Mod 360
        If bRotatePrint Then readingDirection = (readingDirection + 180) Mod 360

        ' Human-readable text is kept only when bit 0 of Style is set (e.g. Style 3) or the caller
        ' forces it.
        If Not alwaysPrintHumanReadable And ((Field.Style And 1) <> 1) Then
            humanReadableBC = Nothing
        End If
        _printContext.PrintBarcodeDirect(New IntPtr(sbEvPageGetSreenDC), ComputePointF(Field), readingDirection, Field.YDim, 2.75, humanReadableBC, Field.Info)
    End Sub

#End Region

    ''' <summary>
    ''' Writes to the first file found in the SupervisionAutomat folder, and does nothing when that
    ''' folder holds no file. Any error is only traced, so printing goes on whatever happens.
    ''' </summary>
    Private Sub SaveFeederState(Feeder1 As EFeederState, ByRef Feeder2 As EFeederState)
        Dim mGConfig = New GBasic.GConfig()
        Dim file As String
        On Error GoTo ErrorError
        Dim path = GBasicGBGlobal_definst.GB.GPath & "\SupervisionAutomat"
        file = Dir(path & "\*.*")
        If file = "" Then Exit Sub
        mGConfig.Init(path & "\" & file)

        mGConfig.WriteLong("Feeder", "State1", CInt(Feeder1))
        mGConfig.WriteLong("Feeder", "State2", CInt(Feeder2))
        Return
ErrorError:
        Trace(TraceLevel.Error, "SaveFeederState Error: " & Err.Description)
    End Sub
#End Region 

    ''' <summary>
    ''' Needs a key-card source. It reads the permissions through the detector, returning
    ''' contactless as external. Unlike the other request methods it does not call UpdateInProcess.
    ''' </summary>
    Public Function ReadPermission(Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.ReadPermission
        If Not IsSourceKeyCard(Request.PaperSource) Then
			Request.Status = ERequestStatus.eRSNeedKeyCardPrinter
			Return False
		End If
		' ask general monetic function
		' ask period permission
		' ask instructor level .... & periode (only present on woman badge)
		Dim bll As BLLDevice = Nothing
        Dim doa = OpenPort(bll)
        If doa.Code <> ERequestStatus.ERSSuccess Then
            Request.Status = doa.Code
            Request.StatusText = doa.Info
            Return False
        End If

        Using bll
            GKDEncode.ReadPermission(bll, Request, IsExternal(Request.PaperSource))
        End Using

        Request.Status = ERequestStatus.ERSSuccess
        Return True
    End Function

    ''' <summary>
    ''' Does not move any card. It marks the request fully done with success and returns the result
    ''' of publishing it.
    ''' </summary>
    Public Function EjectCard(Request As GDevice.GRequest) As Boolean Implements GDevice.IPrinterReadPermission.EjectCard
        Request.NumberOfPrinted = Request.Quantity
        Request.Status = ERequestStatus.ERSSuccess
        Return Request.UpdateInProcess()
    End Function

    ''' <summary>
    ''' None and CheckPerm succeed without touching the card. Read and Write set success only when
    ''' the monetic call returns True, and otherwise keep the status as set. Unknown functions
    ''' return GDevStateInvalidCommand.
    ''' </summary>
    Public Function TreatMonetic(Request As GDevice.GRequest) As ERequestStatus Implements GDevice.IPrinterMonetic.TreatMonetic
        If Not IsSourceKeyCard(Request.PaperSource) Then
            Request.Status = ERequestStatus.eRSNeedKeyCardPrinter
            Request.UpdateInProcess()
            Return Request.Status
        End If

        Dim bll As BLLDevice = Nothing
        If Not OpenPortUpdateRequest(bll, Request) Then Return Request.Status

        Using bll
            Select Case Request.MoneticFunction
                Case ERTRequestMoneticType.eRTNone, ERTRequestMoneticType.eRTCheckPerm
                    Request.Status = ERequestStatus.ERSSuccess
                Case ERTRequestMoneticType.eRTRead
                    If GKDEncode.ReadMonetic(bll, Request, IsExternal(Request.PaperSource)) Then
                        Request.Status = ERequestStatus.ERSSuccess
                    End If
                Case ERTRequestMoneticType.eRTWrite
                    If GKDEncode.WriteMonetic(bll, Request, IsExternal(Request.PaperSource)) Then
                        Request.Status = ERequestStatus.ERSSuccess
                    End If
                Case Else
                    Request.Status = ERequestStatus.GDevStateInvalidCommand
            End Select
        End Using

        Request.UpdateInProcess()
        Return Request.Status
    End Function

	''' <summary>
	''' Only contactless cards are treated as external by the encode and read calls.
	''' </summary>
	Private Function IsExternal(PaperSource As GDevice.GDeclaration.EPaperSource) As Boolean
        Return (PaperSource = EPaperSource.ePSContactless)
    End Function

    '=========================================

#Region "Terminate (GGEvoSB)"

    ''' <summary>
    ''' Errors while closing are ignored. kd and the shared configured flag are always cleared, so
    ''' the next ConnectAndInitKDGate reconnects and reinitializes.
    ''' </summary>
    Friend Sub DisconnectKD()
        If kd IsNot Nothing Then
            Try
                kd.Disconnect()
                kd.Dispose()
            Catch
            End Try
        End If
        kd = Nothing
        _isConnectedAndConfigured = False
    End Sub

    ''' <summary>
    ''' The key detector is closed first. sbEvDestroy runs only if Init created the driver instance.
    ''' </summary>
    Public Overrides Sub Dispose()
        DisconnectKD()

        If bInitDLLEvolisDone Then sbEvDestroy()
    End Sub

#End Region

End Class
