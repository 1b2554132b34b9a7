' Program-wide shared state and helpers: global objects and feature flags, logging and tracing
' through MyTrace, enum conversions, business-date calculation, and small sale, ticket and printer
' helpers. The logging routines keep the latest error text in strLastLogErrorMsg, which
' GetLastError reads and ResetLastError clears. All trace output is silently dropped while MyTrace
' is Nothing. Option Strict Off lets the Convert functions assign one enum type to another by
' underlying value. GetCurrentDateHour reads the validity change hour from UI.CashDesk, so that
' object must hold its configured values before the function is used.
Option Strict Off
Option Explicit On
Imports GBasic.GDateTime
Imports GCMQ

Friend Module GGlobal
	''' <summary>
	''' Win32 call giving milliseconds since system start; read as a signed Integer, the value turns
	''' negative after about 24.9 days of uptime.
	''' </summary>
	Declare Function GetTickCount Lib "kernel32.dll" () As Integer

    Public Enum EAutomatDomain
        DomMisc = 2
    End Enum

    Public Enum EDomMisc
        EPayment = 0
    End Enum

    ''' <summary>
    ''' Blocks the calling thread through Thread.Sleep rather than a kernel32 import.
    ''' </summary>
    Sub Sleep(ByVal dwMilliseconds As Integer)
        Threading.Thread.Sleep(dwMilliseconds)
    End Sub
    Private strLastLogErrorMsg As String
    ''' <summary>
    ''' Module fields are shared by every caller; those declared with New exist from the module's
    ''' first use, while the others (MyTrace, ContractCustomer, TCAutomat and so on) stay Nothing
    ''' until assigned.
    ''' </summary>
    Public Cfg As New GConfigAut
    Public MMessage As New GBasic.GMMessage
    Public SaleInfos As New List(Of GSaleInfo)
    Public NumVoucher As New GBasic.GBString
    Public MTicket As New GMTicket
    Public MInit As New GInit
    Public MSale As New GSaleAutomat
    Public MagCard As New GMagCard
    Public MyCompany As New GData.GCompany
    Public MSCashStateControl As New GMSCashStateControl
    Public SCashStateControl As New GSCashStateControl
    Public MSCashDesk As New GMSCashDesk
    Public SCashDesk As New GSCashdesk
    Public MyTrace As SelraLia.GTrace
    Public UI As New GGUIAutomat
	Public CBPaymentType As New GData.GPaymentType
	Public CustomerPaymentType As New GData.GPaymentType
	Public CashPaymentType As New GData.GPaymentType
	Public ExtensionPriceGroup As New GData.GPriceGroup
	Public MagPriceGroup As New GData.GPriceGroup
	Public ListMagTickets As New GBasic.GCollectionString
	Public MDB As New GBasic.GMDBDAO
	Public bUseTPE As Boolean
	Public bUseMonetic As Boolean
	Public bUseReload As Boolean
	Public bUseExtension As Boolean
	Public bUsePayLater As Boolean
    Public bDTAMode As Boolean
    Public ContractCustomer As GData.GContractCustomer
    Public bNoAccount As Boolean
    Public bNoPrint As Boolean 'used in master config, used to test without printing
    Public ForcedCashDeskCode As String
    Public CBPriceCategories As List(Of GPriceCategory)
    Public ReloadPriceCategories As GPriceCategory()
    Public PayLaterFilter As GData.GGroup
    Public ReloadNoCheckCompany As Integer
    Public SimulateDynamicPricing As Boolean

    'eod counter counters
    Public NumControlTicket As Integer

	Public SCSNumLastTicket As Integer

    '''''''''''''''''''''''''''''''''''''''''''''
    '''''''ETAT GENERAL AUTOMAT''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''

    Public TCAutomat As GTransmission.GTransmissionConfig
	Public bKDDuoStandAlone As Boolean

    Public PrintSupportForExternal As GData.GPrintSupport
	Public ViewSupportForExternal As GData.GViewSupport

	Public NumPortKd As Short

    Public SupportedChipTypes() As GDevice.GDeclaration.EChipType

    Public CurrentLanguage As GAutomat.GDeclaration.ELanguageAutomat

    'last inserted operation (used by GSaleAutomat.Init, into main.ValidateCancelAfterOpe)
    Public SOpeTransaction As GSale.GSOperation
    Public SOpeInternalRef As Double 'see main.OnAskValidateSale, main.OnPrintTicket, main.OnQueryTicket

    'to avoid sale without transaction
    Private _oldRemoteDBConnectionStatus As Boolean = True


	Public Const SNCODE As String = "CTNUM"

	Public Const PIDCODE As String = "UPID"
	Public Const PSERNUM As String = "PSRNM"

    Public Const CARD_ISSUER As String = "ICARD"

    ''' <summary>
    ''' Returns the text stored by the latest LogGError or LogError call, or an empty string after
    ''' ResetLastError; warnings never change it.
    ''' </summary>
    Function GetLastError() As String
        GetLastError = strLastLogErrorMsg
    End Function
    Sub ResetLastError()
        strLastLogErrorMsg = ""
    End Sub
    ''' <summary>
    ''' Rebuilds the message from scratch: the optional msg plus a space, then GB.Error's message,
    ''' Info in angle brackets, System, a nonzero ErrNumber in parentheses, and finally Class and
    ''' Method in angle brackets. For example msg "Load" with Info "x" and ErrNumber 5 gives "Load
    ''' &lt;message&gt; &lt;x&gt; (5) &lt;Class&gt; &lt;Method&gt;".
    ''' </summary>
    Sub LogGError(ByVal msg As String)
        strLastLogErrorMsg = ""

        If msg <> "" Then strLastLogErrorMsg = msg & " "

        With GB.Error
            strLastLogErrorMsg = strLastLogErrorMsg & .message.Message
            If .Info <> "" Then strLastLogErrorMsg = strLastLogErrorMsg & " <" & .Info & ">"
            If .System <> "" Then strLastLogErrorMsg = strLastLogErrorMsg & " " & .System
            If .ErrNumber <> 0 Then strLastLogErrorMsg = strLastLogErrorMsg & " (" & .ErrNumber & ")"
            strLastLogErrorMsg = strLastLogErrorMsg & " <" & .Class & "> <" & .Method & ">"
        End With

        If MyTrace IsNot Nothing Then
            MyTrace.Print(SelraLia.TraceLevel.Error, strLastLogErrorMsg)
        End If
    End Sub

    ''' <summary>
    ''' Only the error path overwrites strLastLogErrorMsg, with msg exactly as given; a warning is
    ''' traced but leaves the last error text intact.
    ''' </summary>
    Sub LogWarningOrError(ByVal bError As Boolean, ByVal msg As String)
        Dim level As SelraLia.TraceLevel

        If bError Then
            level = SelraLia.TraceLevel.Error
            strLastLogErrorMsg = msg
        Else
            level = SelraLia.TraceLevel.Warning
        End If

        If MyTrace IsNot Nothing Then
            MyTrace.Print(level, msg)
        End If
    End Sub

    Sub LogError(ByVal msg As String)
        LogWarningOrError(True, msg)
    End Sub


	''' <summary>
	''' Both Trace overloads do nothing while MyTrace is Nothing, so callers need no null check of
	''' their own.
	''' </summary>
	Public Sub Trace( _
	 ByVal level As SelraLia.TraceLevel, _
	 ByVal msg As String)

        If MyTrace IsNot Nothing Then
            MyTrace.Print(level, msg)
		End If

	End Sub


	''' <summary>
	''' Passes the format string and its arguments through unchanged to MyTrace.Print.
	''' </summary>
	Public Sub Trace( _
	 ByVal level As SelraLia.TraceLevel, _
	 ByVal format As String, _
	 ByVal ParamArray params() As Object)

        If MyTrace IsNot Nothing Then
            MyTrace.Print(level, format, params)
		End If

	End Sub


    ''' <summary>
    ''' An empty result for the requested language counts as failure and is retried with English, so
    ''' callers get English text rather than an empty string.
    ''' </summary>
    Public Function GetLanguageString(ByVal Language As GAutomat.GDeclaration.ELanguageAutomat) As String
        GetLanguageString = GD.GetLanguageString(ConvertLanguageToGData(Language))

        If GetLanguageString = "" Then 'in case of error >> switch to up message
            GetLanguageString = GD.GetLanguageString(GData.GDeclaration.EListLanguage.en)
        End If
    End Function
    ''' <summary>
    ''' Relies on Option Strict Off to assign across enum types by underlying value, so both
    ''' language enums must keep matching numbers.
    ''' </summary>
    Public Function ConvertLanguageToGData(ByVal lng As GAutomat.GDeclaration.ELanguageAutomat) As GData.GDeclaration.EListLanguage

        ConvertLanguageToGData = lng

    End Function
    ''' <summary>
    ''' Same value-for-value enum conversion as ConvertLanguageToGData, for printer types.
    ''' </summary>
    Public Function ConvertPrinterTypeFromGDevice(ByVal printerType As GDevice.GDeclaration.EPrinterType) As GAutomat.GDeclaration.EAutPrinterType
        ConvertPrinterTypeFromGDevice = printerType
    End Function

    ''' <summary>
    ''' Same value-for-value enum conversion, for transmission modes.
    ''' </summary>
    Public Function ConvertTransmissionModeFromGTransmission(ByVal mode As GTransmission.GDeclaration.ECurrentTransmission) As GAutomat.GDeclaration.ETransmissionAutomat
        ConvertTransmissionModeFromGTransmission = mode
    End Function

    ''' <summary>
    ''' Computes the business date: with a change hour of 22:30, a call at 23:00 returns tomorrow at
    ''' midnight, while a call at 21:00 returns the current date and time unchanged.
    ''' </summary>
    Public Function GetCurrentDateHour() As Date
        GetCurrentDateHour = Date.Now

        Dim heure As Date = GGlobal.GetTimeOfDay(GGlobal.UI.CashDesk.AutomatChangeValidityHour.Value)

        ' A Date compared with Nothing means Date.MinValue, so a change hour of exactly 00:00:00
        ' disables the switch to the next day.
        If heure <> Nothing And TimeOfDay >= heure Then
            'si l'heure du jour >= heure de changement de validité alors on prend le jour suivant
            GetCurrentDateHour = Today.AddDays(1)
        End If

    End Function

    ''' <summary>
    ''' Keeps only hour, minute and second on the Date.MinValue base, the same base date TimeOfDay
    ''' uses, so the two can be compared directly.
    ''' </summary>
    Private Function GetTimeOfDay(ByVal dt As Date) As Date
        GetTimeOfDay = Date.MinValue.AddHours(dt.Hour).AddMinutes(dt.Minute).AddSeconds(dt.Second)
    End Function
    ''' <summary>
    ''' Does nothing when no contract customer is set; otherwise copies its code and the global
    ''' voucher number into the operation.
    ''' </summary>
    Public Sub SetContractCustomerAndVoucherToSOperation(ByVal SOpe As GSale.GSOperation)

        If ContractCustomer Is Nothing Then Exit Sub

        SOpe.ContractCustomerCode.Value = ContractCustomer.Code.Value
        SOpe.Voucher.Value = GGlobal.NumVoucher.Value

    End Sub
    ''' <summary>
    ''' Returns an empty string when the ticket is Nothing, has no tax code, or its tax cannot be
    ''' resolved.
    ''' </summary>
    Public Function GetTaxFiscalId(ByVal ticket As GData.GTicket) As String
        Dim tax As GData.GTax

        If ticket Is Nothing Then Return ""

        If String.IsNullOrEmpty(ticket.TaxCode.Value) Then Return ""

        tax = GData.GDataProxy.GetTax(ticket.Tax_CompanyCode, ticket.TaxCode)
        If tax Is Nothing Then Return ""

        GetTaxFiscalId = tax.FiscalId.Value

    End Function

    ''' <summary>
    ''' Only ever sets flags to True and never clears them, so callers must initialise them;
    ''' repeated calls accumulate feeders. Printers other than the ATLAS BT1500R leave all three
    ''' unchanged.
    ''' </summary>
    Public Sub SetFeederUsed(ByVal SSupport As GData.GPrintSupport, ByRef bFeeder1 As Boolean, ByRef bFeeder2 As Boolean, ByRef bFeederBoth As Boolean)
        If Not SSupport Is Nothing AndAlso SSupport.Printer.PrinterType.Code = GDevice.GDeclaration.EPrinterType.EPrinterATLASBT1500R Then
            Select Case SSupport.PrinterSource.Value
                Case GDevice.GDeclaration.EPaperSource.EDLabelPrinterFeeder1, GDevice.GDeclaration.EPaperSource.EDLabelPrinterPreFeeder1
                    bFeeder1 = True
                Case GDevice.GDeclaration.EPaperSource.EDLabelPrinterFeeder2, GDevice.GDeclaration.EPaperSource.EDLabelPrinterPreFeeder2
                    bFeeder2 = True
                Case GDevice.GDeclaration.EPaperSource.EDLabelPrinterPreFeeder2Both, GDevice.GDeclaration.EPaperSource.EDLabelPrinterAutoEject
                    bFeederBoth = True
            End Select


        End If
    End Sub

    ''' <summary>
    ''' Exit Function returns the default False when there are no sale infos; only the first entry's
    ''' context decides.
    ''' </summary>
    Public Function IsReservation() As Boolean
        If SaleInfos Is Nothing OrElse SaleInfos.Count = 0 Then Exit Function

        IsReservation = SaleInfos(0).ITick.Context = GDeclaration.EContext.EContextReservation
    End Function

    ''' <summary>
    ''' Logs only on a change of state; because the stored status starts as True, the first call
    ''' logs only if the connection is already down.
    ''' </summary>
    Public Sub TraceRemoteDBConnectionStatus()
        Dim bConnected As Boolean = GSL.IsConnected

        If bConnected <> _oldRemoteDBConnectionStatus Then 'state changed
            If Not bConnected Then 'was OK, is now NOK
                Trace(SelraLia.TraceLevel.Warning, "Shared database (GSale) connection error (see gsale.log/gmdb.log)")
            Else 'was NOK, is now OK
                Trace(SelraLia.TraceLevel.Warning, "Shared database (GSale) connection OK")
            End If
        End If

        _oldRemoteDBConnectionStatus = bConnected
    End Sub

End Module
