' Sets up a chip-reader display program and turns permissions read from data carriers into text
' for it. Main first stops if another process of the same name is running, then initialises the
' shared libraries and databases in a fixed order and reads settings from GUIKDReader.ini. It then
' connects the first local reader it finds and runs frmShow. PermissionData turns one permission,
' or one reservation, into a ticket label, a validity line, a last-usage line, label/value rows
' and linked ticket labels. The module's public fields hold the settings, brushes and reader
' connection that Main loads once for the rest of the process.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports GBasic
Imports SelraLia
Imports GData
Imports GDevice
Imports GKDLibCS
Imports GSale

''' <summary>
''' Holds the display text for one permission or reservation, built only through PrepareData or
''' PrepareResa. IsValid stays False unless one of those sets it, and LinkTickets stays Nothing
''' unless linked tickets were looked up.
''' </summary>
Class PermissionData
    Public strSkipass As String
    Public LinkTickets As String()
    Public IsValid As Boolean
    Public strValidity As String
    Public strLastUsage As String
    ''' <summary>
    ''' Label/value rows; it starts as an empty list, so callers can enumerate it even when no rows
    ''' were added.
    ''' </summary>
    Public Conso As List(Of GSDControl.PermissionView.DisplayProperty)

    ''' <summary>
    ''' Puts the main label first, followed by any linked labels; for example, two linked tickets
    ''' give a three-element array. When LinkTickets is Nothing or empty, the result holds only the
    ''' main label.
    ''' </summary>
    Public ReadOnly Property MainAndLinkTickets() As String()
        Get
            If LinkTickets Is Nothing OrElse LinkTickets.Length = 0 Then
                Return New String() {strSkipass}
            End If
            ' VB array bounds are inclusive, so this gives Length + 1 slots: slot 0 for the main
            ' label and the linked labels from slot 1 on.
            Dim st(LinkTickets.Length) As String
            st(0) = strSkipass
            LinkTickets.CopyTo(st, 1)
            Return st
        End Get
    End Property

    Private Sub AddConso(ByVal name As String, ByVal value As String)
        Conso.Add(New GSDControl.PermissionView.DisplayProperty(name, value))
    End Sub

    Public Sub New()
        strSkipass = ""
        strValidity = ""
        strLastUsage = ""
        Conso = New List(Of GSDControl.PermissionView.DisplayProperty)
    End Sub

    ''' <summary>
    ''' Builds the display text for one permission read from a carrier. A status of invalid skipass
    ''' returns the level's label and status message only. Any other non-valid status returns the
    ''' ticket label and status message. Only a valid status goes on to date text, type-specific
    ''' rows and linked tickets.
    ''' </summary>
    Public Shared Function PrepareData(ByVal dc As RFDataCarrier, ByVal level As GSDControl.PermissionView) As PermissionData
        Dim strSkipass As String
        Dim msgValidity As GGlobal.EMsgValid
        Dim strDayValid As String
        Dim strUsed As String
        Dim dtIssue As Date
        Dim dtExpire As Date
        Dim moreInfo As GMoreInfo
        Dim am As PermissionData

        ' This check comes before the ticket lookup, so an invalid skipass never touches the
        ' ticket data.
        If level.StatusCode = GSDControl.PermissionView.StatusCodeEnum.CodeInvalidSkipass Then
            am = New PermissionData
            am.strSkipass = level.Label
            am.strValidity = level.StatusMsg
            Return am
        End If

        strSkipass = ""
        ' A ticket is looked up only when both the ticket code and the company code are present.
        ' If the lookup finds no ticket, or a code is missing, the level's own label is used.
        If Not String.IsNullOrEmpty(level.TicketCode) AndAlso _
            Not String.IsNullOrEmpty(level.TicketCompanyCode) Then
            Dim ticket As GTicket = GData.GDataProxy.GetTicket(New GTicketCodeUsage(level.TicketCompanyCode, level.TicketCode, level.TicketUsage))
            If ticket IsNot Nothing Then
                strSkipass = GetLocLabel(ticket)
            Else
                strSkipass = level.Label
            End If

            If GGlobal._DisplayTicketCode Then
                ' The code and the usage are joined with no separator; for example, code "ABC"
                ' with usage "1" appends " (ABC1)".
                strSkipass &= " (" & level.TicketCode & level.TicketUsage & ")"
            End If
        Else
            strSkipass = level.Label
        End If

        ' Permissions that are not valid leave IsValid False and Conso empty.
        If level.StatusCode <> GSDControl.PermissionView.StatusCodeEnum.CodeValid Then
            Dim am2 As New PermissionData
            am2.strSkipass = strSkipass
            am2.strValidity = level.StatusMsg
            Return am2
        End If

        Dim pd As New PermissionData
        pd.strSkipass = strSkipass
        strDayValid = ""

        strUsed = ""

        ' Chip id 26 with a permission not valid now shows only the economy-used message and skips
        ' the end date. The plain And evaluates both sides.
        If dc.Descriptor.ChipId = 26 And Not level.IsValid(Now) Then
            strDayValid = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EChipEconomyUsed)
        Else
            ' A start date still in the future is checked before IsValid, so a not-yet-started
            ' permission shows NotValidYet. IsValid is True for NotValidYet and Valid and False
            ' only for Expired.
            If level.IsKnownStartValididityDate AndAlso level.StartValididityDate > Now Then
                msgValidity = EMsgValid.NotValidYet
                pd.IsValid = True
            ElseIf level.IsValid(Now) Then
                msgValidity = EMsgValid.Valid
                pd.IsValid = True
            Else
                msgValidity = EMsgValid.Expired
            End If
            strDayValid = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomValid, msgValidity)
            ' The end date is always appended in day/month/year form, whatever message was chosen.
            strDayValid = strDayValid & " " & level.EndValidityDate.ToString("dd/MM/yyyy")
        End If

        ' The last-usage line appears only when the permission can record a last use and has one.
        If level.IsCapableLastUse AndAlso level.IsAlreadyUsed Then
            strUsed = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.ELastUsage) & " : " & level.LastUseDate.ToString("dd/MM/yyyy")
        End If

        ' Select Case True runs only the first branch whose TypeOf test matches, so branch order
        ' decides which handling a type gets. The type branches add rows to the empty Conso. Case
        ' Else replaces it with the permission's own display properties.
        Select Case True
            Case TypeOf level Is GACSki370.GPermissionSkiTime
                Dim pedt As GACSki370.GPermissionSkiTime = level
                ' The time-based texts replace the date line only while the permission is valid
                ' now. TimeType values other than 2, and TimeType 3 with a TimeValue other than 1,
                ' keep the date text built above.
                If pedt.IsValid(Now) Then
                    If pedt.TimeType = 3 And pedt.TimeValue = 1 Then
                        strDayValid = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EValidToday)
                    ElseIf pedt.TimeType = 2 Then
                        dtIssue = TimeSerial(pedt.IssueTimeHour, pedt.IssueTimeMinute, 0)
                        ' The end is the issue time plus TimeValue hours; for example, issue 09:30
                        ' with TimeValue 4 shows 09:30 to 13:30. Only hours and minutes are
                        ' formatted, so a window crossing midnight shows the next day's clock
                        ' time.
                        dtExpire = DateAdd(DateInterval.Hour, pedt.TimeValue, dtIssue)
                        strDayValid = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EValidTodayFromHour) & " " & _
                            dtIssue.ToString("HH:mm") & " " & _
                            GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EValidTodayToHour) & " " & _
                            dtExpire.ToString("HH:mm")
                    End If
                End If
            Case TypeOf level Is GACSki370.GPermissionSkiLimited
                Dim pd3 As GACSki370.GPermissionSkiLimited = level
                pd.AddConso(GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.ERemainingDays), pd3.RemainingDays.ToString())
                If pd3.SDHourByDay > 0 Then
                    If pd3.IsUsedThisDay(DateTime.Today) Then
                        ' FirstEntry is multiplied by 10 to get minutes past midnight, and
                        ' TimeSerial carries extra minutes into hours. For example, FirstEntry 57
                        ' gives 570 minutes, which is 09:30; with SDHourByDay 3 the window shows
                        ' 09:30 to 12:30.
                        dtIssue = TimeSerial(0, pd3.FirstEntry * 10, 0)
                        dtExpire = DateAdd(DateInterval.Hour, pd3.SDHourByDay, dtIssue)
                        strUsed = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EUsedTodayValidFromHour) & " " & _
                            dtIssue.ToString("HH:mm") & " " & _
                            GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EUsedTodayValidToHour) & " " & _
                            dtExpire.ToString("HH:mm")
                    End If
                Else
                    If pd3.IsUsedThisDay(DateTime.Today) Then
                        strUsed = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EUsedToday)
                    End If
                End If
            Case TypeOf level Is GACSki370.GPermissionSkiSections
                Dim pds As GACSki370.GPermissionSkiSections = level
                ' Adds one row per named section, showing its counter and the passages word;
                ' sections with an empty name are skipped.
                For Each sect As GACSki370.GPermissionSkiSections.DataSection In pds.Sections
                    If Not String.IsNullOrEmpty(sect.SectionName) Then
                        pd.AddConso(sect.SectionName, sect.Counter & " " & GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EPassages))
                    End If
                Next

            Case TypeOf level Is GACSki370.GPermissionSkiAreaLimited
                Dim pda As GACSki370.GPermissionSkiAreaLimited = level
                If pda.IsUsedThisDay(DateTime.Today) Then
                    strUsed = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EUsedToday)
                End If
                ' Adds one row per named pool, showing its day count; the used-today line is set
                ' independently of the pool list.
                For Each area As GACSki370.GPermissionSkiAreaLimited.DataSkiAreaLimited In pda.Areas
                    If Not String.IsNullOrEmpty(area.PoolName) Then
                        pd.AddConso(area.PoolName, area.Days & " " & GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.EDays))
                    End If
                Next
            Case Else
                Dim displayProps = level.GetDisplayProperties()
                If displayProps IsNot Nothing Then
                    ' The returned properties are copied into a new list; when the call returns
                    ' Nothing, Conso stays the empty list from the constructor.
                    pd.Conso = New List(Of GSDControl.PermissionView.DisplayProperty)(displayProps)
                End If
        End Select

        pd.strLastUsage = strUsed
        pd.strValidity = strDayValid

        moreInfo = New GMoreInfo
        ' Linked tickets are looked up only when the UPID more-info entry exists for the current
        ' company. Otherwise LinkTickets stays Nothing and MainAndLinkTickets returns just the
        ' main label.
        If moreInfo.Find(GD.CompanyCode, New GBString("UPID")) Then
            Dim collCtlSO = New GCollectionGSOperation()
            GSL.FindSOperationsLinkTicketFromMoreInfo(moreInfo, New GBString(level.Id), collCtlSO)
            Dim ticketLabels = New List(Of String)
            For Each sop As GSOperation In collCtlSO
                ' Tickets that access control already checks itself are skipped, so only the
                ' remaining linked tickets are listed.
                If GSDControl.GAccessControl.IsTicketControlled(New GTicketCodeUsage(sop.CompanyCode.Value, sop.TicketCode.Value, sop.Usage)) Then
                    Continue For
                End If
                Dim tkt = GDataProxy.GetTicket(sop.CompanyCode, sop.TicketCode, sop.Usage)
                If tkt IsNot Nothing Then
                    ticketLabels.Add(GetLocLabel(tkt))
                End If
            Next
            ' This is set even when no label was collected; the empty array is handled the same as
            ' Nothing by MainAndLinkTickets.
            pd.LinkTickets = ticketLabels.ToArray()
        End If

        Return pd
    End Function

    ''' <summary>
    ''' Builds the display for a reservation, which is always marked valid. The main label comes
    ''' from the reservation's ticket. Every reservation found for the carrier number with its Luhn
    ''' digit and the same order item becomes a linked label.
    ''' </summary>
    Public Shared Function PrepareResa(ByVal dc As RFDataCarrier, ByVal resa As Reservation) As PermissionData
        Dim pd As New PermissionData
        pd.IsValid = True
        pd.strSkipass = GetLocLabel(resa.Ticket)
        Dim resaList = Read.GetReservations(dc.Descriptor.ToStringWithLuhnNumber(), resa.OrderItemID)
        If resaList IsNot Nothing AndAlso resaList.Length > 0 Then
            Dim ticketLabels As New List(Of String)
            For Each resa2 In resaList
                ticketLabels.Add(GetLocLabel(resa2.Ticket))
            Next
            pd.LinkTickets = ticketLabels.ToArray()
        End If
        ' A depot ticket shows the pending message. Any other reservation shows the valid-from
        ' message with its start date in day/month/year form.
        If resa.IsDepotTicket Then
            pd.strValidity = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.msgReservationPending)
        Else
            pd.strValidity = GGlobal.MMessage.FindMessage(GGlobal.EUIDomain.EDomMain, EMsgMain.msgReservationValidFrom) & " " & resa.ValidityStartDate.ToString("dd/MM/yyyy")
        End If
        Return pd
    End Function

    ''' <summary>
    ''' Takes the best localized label and turns each '|' into a space; for example, "Day|Pass"
    ''' becomes "Day Pass".
    ''' </summary>
    Private Shared Function GetLocLabel(ByVal ticket As GTicket) As String
        Dim v As GLabelView = GTicket.FindBestLabel(ticket, GData.GDeclaration.EListLanguage.Localized)
        Return v.Label.Replace("|", " ")
    End Function
End Class

''' <summary>
''' Shared process-wide state: the message store, the settings and brushes loaded by Main, the
''' layout values, the reader connection and the trace. Every member is module-level, so one copy
''' serves the whole program.
''' </summary>
Module GGlobal
    Private Enum EMsgInit
        EKDNotFound
        EOpenPort
        EKDNotConnected
    End Enum

    ''' <summary>
    ''' Members take implicit values from 0 in declaration order, and those numbers are what
    ''' FindMessage receives. Inserting or reordering members changes which message is fetched
    ''' within the main domain.
    ''' </summary>
    Public Enum EMsgMain
        EBonjour
        ENoSkiPass
        EShowKC
        ERemainingPoints
        ERemainingDays
        ERemainingHours
        ECreditSki
        ECreditInsurance
        EWithoutInsurance
        ELastUsage
        EOtherValidUntil
        EDays
        EPassages
        EValidToday
        EValidTodayFromHour
        EValidTodayToHour
        EUsedToday
        EUsedTodayValidFromHour
        EUsedTodayValidToHour
        EChipEconomyUsed
        msgReceiveData
        msgRemoveUsbKey
        msgPermission
        msgReservationPending
        msgReservationValidFrom
    End Enum

    ''' <summary>
    ''' Looked up in the EDomValid domain; PrepareData chooses one from the permission's start date
    ''' and validity.
    ''' </summary>
    Public Enum EMsgValid
        Valid
        Expired
        NotValidYet
    End Enum

    Public Enum EUIDomain
        EDomMain
        EDomValid
        EDomInit
    End Enum

    ''' <summary>
    ''' FindMessage works only after Main has called Init with the message database path. Main must
    ''' do that before it reads the Welcome1 default, which comes from this store.
    ''' </summary>
    Public MMessage As New GMMessage

    Public _DisplayTicketCode As Boolean
    Public _FullScreen As Boolean
    ''' <summary>
    ''' Replaced by InitWelcomePictureList each time it runs; _WelcomeMessages is filled once by
    ''' Main with the non-blank trimmed Welcome1 to Welcome5 values.
    ''' </summary>
    Public _WelcomePictures As List(Of String) = New List(Of String)
    Public _WelcomeMessages As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Read from the Param section; a value of zero or less is reset to 5 in Main.
    ''' </summary>
    Public _PermissionDelay As Short
    Public _PicturePath As String
    Public _PictureTime As Short
    Public _WelcomeMessageTime As Short
    Public _BackgroundPicture As System.Drawing.Image
    Public _FontFace As String
    Public _BackgroundColor As System.Drawing.Color
    Public _brushDateTime As System.Drawing.Brush
    Public _backColorDateTime As System.Drawing.Color
    Public _brushMessage As System.Drawing.Brush
    Public _brushWelcomeMessage As System.Drawing.Brush
    Public _backColorWelcomeMessage As System.Drawing.Color
    Public _brushPermission As System.Drawing.Brush
    Public _brushValidityOk As System.Drawing.Brush
    Public _brushValidityBad As System.Drawing.Brush

    ''' <summary>
    ''' Layout values read from the Param section in Main; missing keys take the defaults given
    ''' there, for example YValidity 220 and YConso 290.
    ''' </summary>
    Public YTicket as Integer
    Public YValidity as Integer
    Public YLastUsage as Integer
    Public YConso as Integer
    Public YAnnounceOther as Integer
	Public YDateTime as Integer
    Public YMaxValue as Integer
    Public YMessage as Integer
    Public HMessage as Integer

    ''' <summary>
    ''' Holds either a BLLSIO or a BLLKDLib connection, chosen in Main from the reader type; chips
    ''' are enabled and authorizations sent on it before the form opens.
    ''' </summary>
    Public bllkd As BLLDevice
    Private Config As GBasic.GConfig
    ''' <summary>
    ''' Starts True, so errors raised before the ini setting is read always show a message box.
    ''' </summary>
    Private _ShowErrors As Boolean = True

    ''' <summary>
    ''' True only when both the internet sales database and the access control database connect in
    ''' ConnectGDtaAnd370.
    ''' </summary>
    Public IsDtaConnected As Boolean
    ''' <summary>
    ''' Nothing until Main creates it; until then WriteTrace drops every message.
    ''' </summary>
    Public _trace As GTrace

    <DllImport("user32", SetLastError:=True)> _
Private Function ShowCursor(ByVal bShow As Integer) As Integer
    End Function

    <STAThread()> _
    Public Sub Main()
        ' Steps run in a fixed order: single-instance check, trace, GB, config flag, GD, GDev,
        ' GGSDC, GSL, database connection, then access control. Each failed Init jumps to fail,
        ' which shows GB.Error. Every early Return still runs the Finally block, which traces the
        ' end and disposes the resource file manager.
        Dim f As frmShow
        Try
            HandleException.ActivateExceptionHandler()
            ' GetProcessesByName includes this process, so an upper bound above 0 means at least
            ' one other process has the same name.
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                ShowError("Program is already running")
                Return
            End If

            _trace = New GTrace(TraceSourceEnum.GuiKDReader)

            WriteTrace(TraceLevel.Info, "GuiKDReader: Start")

            GB.SetNoMsgBoxForError()
            If Not GB.Init(True) Then GoTo fail

            Config = New GBasic.GConfig(GB.GPath & "\Ini\GUIKDReader.ini")
            ' Read before the other initialisations, so ShowError follows the ini setting for
            ' every later failure.
            Config.ReadBoolean("Param", "ShowErrors", True, _ShowErrors)

            If Not GD.Init() Then GoTo fail

            If Not GDev.Init() Then GoTo fail

            If Not GGSDC.Init() Then GoTo fail

            If Not GSL.Init() Then GoTo fail

            GSL.DBPath = GSL.EmptyDBPath
            If Not GSL.ConnectDB() Then GoTo fail
            ' The remembered status starts True, so this first call traces only when the shared
            ' database is not connected.
            TraceRemoteDBConnectionStatus()

            ' Without a current access control the program stops here, before any reader is
            ' opened.
            If GSDControl.GAccessControl.CurrentAccessControl Is Nothing Then
                ShowError("No Access Control defined in Inventory!")
                Return
            End If

            Config = New GBasic.GConfig(GB.GPath & "\Ini\GUIKDReader.ini")

            Config.ReadBoolean("Param", "FullScreen", True, _FullScreen)

            Dim nameMMessage As String = Nothing
            Config.ReadString("Database", "Message", "Message\GMGUIKDReader.mdb", nameMMessage)
            ' The message database path is relative to G7Path, not to GPath where the ini file
            ' lives.
            Dim pathMMessage As String = GB.G7Path & "\" & nameMMessage
            If Not MMessage.Init(pathMMessage) Then
                ShowError("Cannot open message database : " & pathMMessage)
                Return
            End If

            Config.ReadLong("Param", "YTicket", 0, YTicket)
            Config.ReadLong("Param", "YValidity", 220, YValidity)
            Config.ReadLong("Param", "YLastUsage", 260, YLastUsage)
            Config.ReadLong("Param", "YConso", 290, YConso)
            Config.ReadLong("Param", "YAnnounceOther", 520, YAnnounceOther)
            Config.ReadLong("Param", "YDateTime", 575, YDateTime)
            Config.ReadLong("Param", "YMaxValue", 600, YMaxValue)
            Config.ReadLong("Param", "YMessage", 250, YMessage)
            Config.ReadLong("Param", "HMessage", 100, HMessage)

            Dim welcomeMsg1 As String = Nothing
            Dim welcomeMsg2 As String = Nothing
            Dim welcomeMsg3 As String = Nothing
            Dim welcomeMsg4 As String = Nothing
            Dim welcomeMsg5 As String = Nothing
            ' Welcome1 defaults to a text from the message store, while Welcome2 to Welcome5
            ' default to empty. Blank entries are dropped, so the list keeps only configured
            ' messages in key order.
            Config.ReadString("Param", "Welcome1", MMessage.FindMessage(EUIDomain.EDomMain, EMsgMain.EShowKC), welcomeMsg1)
            Config.ReadString("Param", "Welcome2", "", welcomeMsg2)
            Config.ReadString("Param", "Welcome3", "", welcomeMsg3)
            Config.ReadString("Param", "Welcome4", "", welcomeMsg4)
            Config.ReadString("Param", "Welcome5", "", welcomeMsg5)
            For Each welcomeMsg In New String() {welcomeMsg1, welcomeMsg2, welcomeMsg3, welcomeMsg4, welcomeMsg5}
                Dim message = welcomeMsg
                message = message.Trim()
                If Not String.IsNullOrEmpty(message) Then
                    _WelcomeMessages.Add(message)
                End If
            Next
            Config.ReadInteger("Param", "WelcomeMessageTime", 5, _WelcomeMessageTime)

            Config.ReadBoolean("Param", "FullScreen", True, _FullScreen)
            Config.ReadString("Param", "PicturePath", "", _PicturePath)
            ' Surrounding spaces and trailing backslashes are removed, so "C:\Pics\" becomes "C:\Pics".
            _PicturePath = _PicturePath.Trim().TrimEnd("\"c)
            Config.ReadInteger("Param", "PictureTime", 5, _PictureTime)
            Config.ReadInteger("Param", "PermissionDelay", 5, _PermissionDelay)
            ' A delay of zero or less would give no display time, so 5 is used instead.
            If _PermissionDelay <= 0 Then
                _PermissionDelay = 5
            End If
            Config.ReadString("Param", "FontFace", "Arial", _FontFace)
            _FontFace = _FontFace.Trim()
            ' The background color is forced opaque. DateTimeBackColor and WelcomeBackColor pass
            ' alpha True, so they keep the transparency given in the setting.
            _BackgroundColor = ReadColor("BackgroundColor", Color.Black, False)
            _brushDateTime = ReadBrush("DateTimeForeColor", Color.White)
            _backColorDateTime = ReadColor("DateTimeBackColor", Color.Transparent, True)
            _brushWelcomeMessage = ReadBrush("WelcomeForeColor", Color.White)
            _backColorWelcomeMessage = ReadColor("WelcomeBackColor", Color.Transparent, True)
            _brushMessage = ReadBrush("MessageForeColor", Color.White)
            _brushPermission = ReadBrush("PermissionForeColor", Color.White)
            _brushValidityOk = ReadBrush("ValidityOkForeColor", Color.Green)
            _brushValidityBad = ReadBrush("ValidityBadForeColor", Color.Red)

            ' Read after the ticket lookups' setting is needed by PrepareData, which appends the
            ' ticket code when this is True.
            Config.ReadBoolean("Param", "DisplayTicketCode", False, _DisplayTicketCode)
            Dim bkgndPicture As String = Nothing
            Config.ReadString("Param", "BackgroundPicture", "", bkgndPicture)
            bkgndPicture = bkgndPicture.Trim()
            ' A picture that fails to load is only traced; _BackgroundPicture then stays Nothing
            ' and startup continues.
            If Not String.IsNullOrEmpty(bkgndPicture) Then
                Try
                    _BackgroundPicture = Tool.BitmapFromFile(bkgndPicture)
                Catch ex As Exception
                    WriteTrace(TraceLevel.Error, "Error loading Background Picture <{0}> : {1}", bkgndPicture, ex.Message)
                End Try
            End If
            InitWelcomePictureList()

            ' Without a local reader of a known type, the program stops with the not-found
            ' message.
            Dim kd As GPrinter = FindKeyDetector()
            If kd Is Nothing Then
                ShowError(MMessage.FindMessage(CInt(EUIDomain.EDomInit), CInt(EMsgInit.EKDNotFound)))
                Return
            End If
            ' Only the first comma-separated field of the device parameter is used as the port;
            ' for example, "COM3,9600" gives "COM3".
            Dim strComPort As String = kd.Param.Split(","c)(0)

            If kd.PrinterType.Code = GDevice.GDeclaration.EPrinterType.TICKETREADER _
                    Or kd.PrinterType.Code = GDevice.GDeclaration.EPrinterType.TICKETREADER_H_0_LC2 _
                    Or kd.PrinterType.Code = GDevice.GDeclaration.EPrinterType.TICKETREADER_SI0 Then
                ' Each of the three ticket-reader types maps to its own reader family for BLLSIO.
                ' Case Else can only be TICKETREADER_SI0 here because of the enclosing If.
                Dim kdMode As TicketReaderFamilyEnum
                Select Case kd.PrinterType.Code
                    Case GDevice.GDeclaration.EPrinterType.TICKETREADER
                        kdMode = TicketReaderFamilyEnum.KDLibro
                    Case GDevice.GDeclaration.EPrinterType.TICKETREADER_H_0_LC2
                        kdMode = TicketReaderFamilyEnum.MiTW63
                    Case Else
                        kdMode = TicketReaderFamilyEnum.CR95HFSIO
                End Select

                Dim socketKeyDetector = BLLSIO.CreateTicketReaderFamilyDevice(strComPort, kdMode)
                Try
                    socketKeyDetector.Connect()
                Catch ex As Exception
                    ShowError(MMessage.FindMessage(CInt(EUIDomain.EDomInit), CInt(EMsgInit.EOpenPort)) & " - " & strComPort & " : " & ex.ToString())
                    Return
                End Try
                bllkd = New BLLSIO(socketKeyDetector.Communication)
            Else
                ' Only the fourth character is taken as the port number, and the KDLib port value
                ' is one less. For example, "COM3" gives 3 and port value 2, and the connection
                ' opens at 19200 baud.
                Dim numPort As Integer = Mid(strComPort, 4, 1)
                Dim kd2 As New BLLKDLib(CType(0 + numPort - 1, KDLibPort), 19200)
                Try
                    kd2.Connect()
                Catch ex As Exception
                    ShowError(MMessage.FindMessage(CInt(EUIDomain.EDomInit), CInt(EMsgInit.EOpenPort)) & " - COM" & numPort & " : " & ex.ToString())
                    Return
                End Try
                bllkd = kd2
            End If

            Try
                ' These two calls run only after a connection succeeds on either branch. A failure
                ' in either stops startup with the not-connected message.
                bllkd.EnableChips()
                bllkd.SendAllAuthorizations()
            Catch ex As Exception
                ShowError(MMessage.FindMessage(CInt(EUIDomain.EDomInit), CInt(EMsgInit.EKDNotConnected)) & " - " & strComPort & " : " & ex.Message)
                Return
            End Try

            ' Runs after the reader is ready. Its failures are only traced, so the form opens even
            ' when these databases are unavailable.
            ConnectGDtaAnd370()

            f = New frmShow
            ' The form's own settings apply in full-screen mode; otherwise it is switched to a
            ' normal, resizable window.
            If Not _FullScreen Then
                f.WindowState = FormWindowState.Normal
                f.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            End If
            Application.Run(f)
            Return
' Reached only by GoTo from a failed Init or ConnectDB, so GB.Error holds the reason.
fail:
            ShowError(GB.Error.ToString())
        Catch ex As Exception
            ShowError(ex.ToString())
        Finally
            WriteTrace(TraceLevel.Info, "GuiKDReader: End")

            Torvozo.Internationalization.ResourceFileManager.MyInstance.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Connects only when the company's GDTA DSN is of SQL Server type. Offline mode is turned on
    ''' once GDTA is up, and then the SD370 database is initialised. A failure at either step is
    ''' traced and leaves IsDtaConnected False.
    ''' </summary>
    Private Sub ConnectGDtaAnd370()
        Dim dsnGDTA As GDsn = GDta.GGDta.GetDatabaseConfigurator().GetDSN(GD.CompanyCode.Value)
        If dsnGDTA.Type <> GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then Return
        If Not GDta.GGDta.Init() Then
            WriteTrace(TraceLevel.Error, "Internet Sales Database (GDTA) connection error : " & GB.Error.ToString())
            Return
        End If
        GDta.GGDta.SetManageOfflineMode(True)
        WriteTrace(TraceLevel.Info, "Internet Sales Database (GDTA) connected")

        If Not GGSD370.InitSD370(GD.CompanyCode.Value) Then
            WriteTrace(TraceLevel.Error, "Access Control Database (SD350) connection error : " & GB.Error.ToString())
            Return
        End If

        WriteTrace(TraceLevel.Info, "Access Control Database (SD350) connected")
        IsDtaConnected = True
    End Sub

    ''' <summary>
    ''' Always traces the message at error level; the message box depends on _ShowErrors.
    ''' </summary>
    Public Sub ShowError(ByVal msg As String)
        WriteTrace(TraceLevel.Error, msg)
        If _ShowErrors Then
            MsgBox(msg, MsgBoxStyle.Critical)
        End If
    End Sub

    Public Sub WriteTrace(ByVal level As TraceLevel, ByVal msg As String)
        If _trace IsNot Nothing Then
            _trace.Print(level, msg)
        End If
    End Sub

    ''' <summary>
    ''' If the format string does not match the arguments, the raw format is traced with the
    ''' exception message added, so a bad format never throws.
    ''' </summary>
    Public Sub WriteTrace(ByVal level As TraceLevel, ByVal format As String, ByVal ParamArray args() As Object)
        If _trace Is Nothing Then
            Return
        End If
        Dim msg As String
        Try
            msg = String.Format(format, args)
        Catch ex As Exception
            msg = format & " " & ex.Message
        End Try
        WriteTrace(level, msg)
    End Sub

    Private _oldRemoteDBConnectionStatus As Boolean = True
    ''' <summary>
    ''' Traces only when the connection status changes between calls, and the new status is always
    ''' remembered.
    ''' </summary>
    Public Sub TraceRemoteDBConnectionStatus()
        Dim currentRemoteDBConnectionStatus = GSL.IsConnected
        If currentRemoteDBConnectionStatus <> _oldRemoteDBConnectionStatus Then
            If Not currentRemoteDBConnectionStatus Then
                WriteTrace(TraceLevel.Warning, "Shared database (GSale) connection error (see gsale.log/gmdb.log)")
            Else
                WriteTrace(TraceLevel.Warning, "Shared database (GSale) connection OK")
            End If
        End If
        _oldRemoteDBConnectionStatus = currentRemoteDBConnectionStatus
    End Sub

    ''' <summary>
    ''' A path naming a file gives a one-picture list. A directory gives its files of the listed
    ''' extensions, grouped by extension in the order shown and from that directory only. An empty
    ''' or missing path leaves the list empty.
    ''' </summary>
    Public Sub InitWelcomePictureList()
        _WelcomePictures = New List(Of String)
        If String.IsNullOrEmpty(_PicturePath) Then
            Return
        End If
        If System.IO.File.Exists(_PicturePath) Then
            _WelcomePictures.Add(_PicturePath)
            Return
        End If
        If System.IO.Directory.Exists(_PicturePath) Then
            For Each extension In New String() {"jpg", "png", "gif", "bmp", "tif"}
                _WelcomePictures.AddRange(System.IO.Directory.GetFiles(_PicturePath, "*." & extension))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Colors are read opaque. Only Color.Transparent maps to the shared Brushes.Transparent; any
    ''' other color gets a new SolidBrush.
    ''' </summary>
    Private Function ReadBrush(ByVal key As String, ByVal defaultColor As Color) As System.Drawing.Brush
        Dim c = ReadColor(key, defaultColor, False)
        If c = Color.Transparent Then
            Return Brushes.Transparent
        Else
            Return New SolidBrush(c)
        End If
    End Function

    ''' <summary>
    ''' Parses the Param value as hex. When alpha is False, the top byte is forced to FF, so
    ''' "FF0000" becomes opaque red. When alpha is True, the value must carry its own alpha byte,
    ''' for example "80FF0000". An empty or unparsable value returns the default.
    ''' </summary>
    Private Function ReadColor(ByVal key As String, ByVal defaultColor As Color, ByVal alpha As Boolean) As System.Drawing.Color
        Dim s As String = ""
        Config.ReadString("Param", key, "", s)

        Dim u32 As UInt32
        If UInt32.TryParse(s, System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.CurrentCulture, u32) Then
            If Not alpha Then
                u32 = u32 Or &HFF000000UI
            End If
            Dim i32 As Int32
            ' Reinterprets the unsigned bits as a signed Int32 without overflow; for example,
            ' &HFFFF0000 gives UInt32.MaxValue minus it = 65535, then -65535 - 1 = -65536, which
            ' has the same bits.
            If u32 > Int32.MaxValue Then
                i32 = CInt(-CLng(UInt32.MaxValue - u32) - 1)
            Else
                i32 = CInt(u32)
            End If

            Return Color.FromArgb(i32)
        Else
            Return defaultColor
        End If
    End Function

	''' <summary>
	''' Returns the first local device, in GetAllPrinters order, of one of the four reader types, or
	''' Nothing when none matches.
	''' </summary>
	Private Function FindKeyDetector() As GDevice.GPrinter
		For Each printer As GPrinter In GPrinter.GetAllPrinters
            If Not printer.IsLocal Then
                Continue For
            End If
            Select Case printer.PrinterTypeCode
                Case GDevice.GDeclaration.EPrinterType.EPTKeyDetectorGate, _
                    GDevice.GDeclaration.EPrinterType.TICKETREADER, _
                    GDevice.GDeclaration.EPrinterType.TICKETREADER_H_0_LC2, _
                    GDevice.GDeclaration.EPrinterType.TICKETREADER_SI0

                    Return printer
            End Select
		Next
		Return Nothing
	End Function

    Public Sub ShowMousePointer(ByVal bShow As Boolean)
        ' Win32 ShowCursor keeps a display counter and shows the cursor only while it is 0 or
        ' more, so hide and show calls must balance.
        ' Mono has no user32: the pointer is shown and hidden through the Forms cursor.
        If bShow Then Cursor.Show() Else Cursor.Hide()
    End Sub
End Module
