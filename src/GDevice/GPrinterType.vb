' Keeps a shared catalogue of printer and reader types and the settings each one needs to connect
' and print. Init fills a private shared list, through AddNewPrinterType, with entries built by
' the private constructor or by MakeNewUSB. GetAllPrinterTypes and GetKnownPrinterType read only
' that list, so Init must run before any lookup. Each entry exposes its serial settings, picture
' size, default and allowed connections, USB IDs and media sources. Keycard ability, firmware
' folder and equality are all decided from the entry's Code alone.
Imports System.Guid
Imports GBasic
Imports GKDLibCS
Imports SelraLia
Imports System.Runtime.InteropServices

''' <summary>
''' Catalogue entry for one printer or reader type, built only inside this class by Init. Two
''' entries are equal when their Code matches, whatever their other settings.
''' </summary>
Public Class GPrinterType
    ''' <summary>
    ''' The identity of the entry: Equals, GetHashCode, CanCodeKeycard and
    ''' GetFirmwareUpdateDirectory all decide from this value only.
    ''' </summary>
    Private _Code As GDeclaration.EPrinterType
    ''' <summary>
    ''' Resolved once when the entry is built and never looked up again, so Label and ToString
    ''' return the same text for the life of the catalogue.
    ''' </summary>
    Private _Label As String
    ''' <summary>
    ''' Serial settings. For entries built by MakeNewUSB, speed, word length and stop bits stay at
    ''' the numeric default of 0 unless Init assigns them afterwards. For example, every CoUnlimited
    ''' entry ends with Speed 0, LongWord 0, StopBit 0 and parity "N".
    ''' </summary>
    Private _Speed As Integer
    Private _LongWord As Short
    Private _Parity As Char
    Private _StopBit As Short

    ''' <summary>
    ''' The default connection. In every registration in Init, this value is also included in the
    ''' allowed set held in _AvailConnectTypes.
    ''' </summary>
    Private _ConnectType As GDeclaration.EConnectType
    ''' <summary>
    ''' Used only by MakeNewUSB, which fills the fields one by one. Because both constructors are
    ''' private, code outside this class cannot create catalogue entries.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' The label comes from message section 3, keyed by the printer code.
    ''' </summary>
    Private Sub New(ByVal Code As GDeclaration.EPrinterType, ByVal Speed As Integer, ByVal LongWord As Short, ByVal Parity As Char, ByVal StopBit As Short, ByVal ConnectType As GDeclaration.EConnectType, ByVal PictureType As GDeclaration.EPictureType, ByVal PictureHeight As Short, ByVal PictureWidth As Short, ByVal AvailConnectTypes As GDeclaration.EConnectType, ByVal ppm As Double, printerSources As PrinterSource())
        _Code = Code
        _Label = MMessage.FindMessage(3, Code)
        _Speed = Speed
        _LongWord = LongWord
        _Parity = Parity
        _StopBit = StopBit
        _ConnectType = ConnectType
        _PictureType = PictureType
        _PictureHeight = PictureHeight
        _PictureWidth = PictureWidth
        _AvailConnectTypes = AvailConnectTypes
        _PrinterSources = printerSources
        _ppm = ppm
    End Sub

    ''' <summary>
    ''' Reading permissions is allowed exactly for the types that can encode keycards.
    ''' </summary>
    Public ReadOnly Property CanReadPermission() As Boolean
        Get
            CanReadPermission = CanCodeKeycard
        End Get
    End Property

    ''' <summary>
    ''' Types that can encode keycards. A type added here may also need a case in
    ''' GetFirmwareUpdateDirectory to get a firmware folder.
    ''' </summary>
    Public ReadOnly Property CanCodeKeycard() As Boolean
        Get
            ' Decides from the code alone. For example, EPTSD360_3 gives True and EPTEvolisSBT
            ' gives False, even though EPTEvolisSB gives True. The three ticket reader codes also
            ' give True, but they have no folder in GetFirmwareUpdateDirectory.
            Select Case _Code
                Case _
                    GDeclaration.EPrinterType.EPTSD360, GDeclaration.EPrinterType.EPTSD360_3, _
                    GDeclaration.EPrinterType.EPTSD370_TX_3, GDeclaration.EPrinterType.EPTEvolisSB, _
                    GDeclaration.EPrinterType.EPTKeyDuo, GDeclaration.EPrinterType.EPTCoUnlimited1S, _
                    GDeclaration.EPrinterType.EPTCoUnlimited3S, GDeclaration.EPrinterType.EPTCoUnlimitedLeporello, _
                    GDeclaration.EPrinterType.EPTCOUnlimitedBasicOPOS, GDeclaration.EPrinterType.EPTKeyDetectorGate, _
                    GDeclaration.EPrinterType.EPTMobileReaderGate, GDeclaration.EPrinterType.EPTSD805, _
                    GDeclaration.EPrinterType.TICKETREADER, GDeclaration.EPrinterType.TICKETREADER_H_0_LC2, GDeclaration.EPrinterType.TICKETREADER_SI0
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Builds a USB entry: USB is both the default and the only allowed connection. Speed, word
    ''' length and stop bits keep their defaults and parity is "N"; callers set them where a type
    ''' needs them.
    ''' </summary>
    Private Shared Function MakeNewUSB(
        ByVal driverGuid As System.Guid, ByVal vendorId As UInt16, ByVal productId As UInt16,
        ByVal Code As GDeclaration.EPrinterType,
        ByVal PictureType As GDeclaration.EPictureType, ByVal PictureHeight As Short, ByVal PictureWidth As Short, ByVal ppm As Double,
        ByVal printerSources As PrinterSource()) _
        As GPrinterType
        ' Fields not assigned below keep their defaults: Speed, LongWord and StopBit are 0, which
        ' Init overrides only for the Intermec USB entries.
        Dim printerType As New GPrinterType
        printerType._DriverGuid = driverGuid
        printerType._VendorId = vendorId
        printerType._ProductId = productId
        printerType._Code = Code
        printerType._Label = MMessage.FindMessage(3, Code)
        ' Default and allowed connection are both set to USB here. Init may widen the allowed set
        ' afterwards, as it does for the Intermec entries, while the default stays USB.
        printerType._ConnectType = GDeclaration.EConnectType.ECUSB
        printerType._PictureType = PictureType
        printerType._PictureHeight = PictureHeight
        printerType._PictureWidth = PictureWidth
        printerType._AvailConnectTypes = GDeclaration.EConnectType.ECUSB
        printerType._PrinterSources = printerSources
        printerType._Parity = "N"c
        printerType._ppm = ppm
        Return printerType
    End Function

    ''' <summary>
    ''' Shares message section 3 with the printer labels, which are keyed by Code, so no printer
    ''' code may take this value.
    ''' </summary>
    Private Const SEL_TEXT As Integer = 255
    ''' <summary>
    ''' Looked up again on every call rather than cached, and it needs no instance, unlike Label.
    ''' </summary>
    Public Shared ReadOnly Property PrinterAllPrintersLabel() As String
        Get
            PrinterAllPrintersLabel = MMessage.FindMessage(3, SEL_TEXT)
        End Get
    End Property
    ''' <summary>
    ''' Read by Equals, GetHashCode and the catalogue lookups instead of the field directly.
    ''' </summary>
    Public ReadOnly Property Code() As GDeclaration.EPrinterType
        Get
            Code = _Code
        End Get
    End Property
    ''' <summary>
    ''' Traduit code printer
    ''' </summary>
    Public ReadOnly Property Label() As String
        Get
            Label = _Label
        End Get
    End Property
    Public ReadOnly Property Speed() As Integer
        Get
            Speed = _Speed
        End Get
    End Property
    Public ReadOnly Property LongWord() As Short
        Get
            LongWord = _LongWord
        End Get
    End Property
    Public ReadOnly Property Parity() As Char
        Get
            Parity = _Parity
        End Get
    End Property
    Public ReadOnly Property StopBit() As Short
        Get
            StopBit = _StopBit
        End Get
    End Property


    Public ReadOnly Property ConnectType() As GDeclaration.EConnectType
        Get
            ConnectType = _ConnectType
        End Get
    End Property


    Private _PictureType As GDeclaration.EPictureType
    Public ReadOnly Property PictureType() As GDeclaration.EPictureType
        Get
            PictureType = _PictureType
        End Get
    End Property
    Private _PictureHeight As Short
    Public ReadOnly Property PictureHeight() As Short
        Get
            PictureHeight = _PictureHeight
        End Get
    End Property
    Private _PictureWidth As Short
    Public ReadOnly Property PictureWidth() As Short
        Get
            PictureWidth = _PictureWidth
        End Get
    End Property
    Private _AvailConnectTypes As GDeclaration.EConnectType
    Public ReadOnly Property AvailConnectTypes() As GDeclaration.EConnectType
        Get
            AvailConnectTypes = _AvailConnectTypes
        End Get
    End Property
    ''' <summary>
    ''' Set only by MakeNewUSB. Entries built with the other constructor keep the default value of
    ''' the field, and so do VendorId and ProductId.
    ''' </summary>
    Public ReadOnly Property DriverGuid() As Guid
        Get
            Return _DriverGuid
        End Get
    End Property

    Public ReadOnly Property VendorId() As UInt16
        Get
            Return _VendorId
        End Get
    End Property
    Public ReadOnly Property ProductId() As UInt16
        Get
            Return _ProductId
        End Get
    End Property
    ''' <summary>
    ''' Passed as the next-to-last constructor argument. It is 0 for the readers and for several of
    ''' the serial printers, 8 for SD360, SD360_3 and the Intermec USB entries, and 12 for
    ''' SD370_TX_3, the Evolis entries and the CoUnlimited entries.
    ''' </summary>
    Private _ppm As Double

    Public ReadOnly Property ppm() As Double
        Get
            Return _ppm
        End Get
    End Property
    Private _DriverGuid As Guid
    Private _VendorId As UInt16
    Private _ProductId As UInt16

    ''' <summary>
    ''' Order here is the order that PaperSources, PrinterSources and
    ''' GetAllPrinterSourcesForMediaKind return.
    ''' </summary>
    Private _PrinterSources() As PrinterSource

    ''' <summary>
    ''' Relies on every entry having a source array; each registration in Init passes one.
    ''' </summary>
    Public ReadOnly Property PaperSources() As GDeclaration.EPaperSource()
        Get
            ' Maps each source to its Value in order, keeping duplicates, so the result has
            ' exactly as many items as the source array.
            Dim paperSourceList As New List(Of GDeclaration.EPaperSource)
            For Each item In _PrinterSources
                paperSourceList.Add(item.Value)
            Next
            Return paperSourceList.ToArray
        End Get
    End Property

    Public ReadOnly Property PrinterSources() As PrinterSource()
        Get
            ' A copy of the array, so callers cannot replace entries in the catalogue. The
            ' PrinterSource items are shared with the catalogue.
            Return _PrinterSources.Clone
        End Get
    End Property

    ''' <summary>
    ''' Builds the full filtered array only to test its length, so the cost grows with the number of
    ''' sources of the type.
    ''' </summary>
    Public Function IsMediaKindSupported(ByVal kind As MediaKind) As Boolean

        ' A kind of Nothing counts as supported whenever the type has at least one source.
        Return GetAllPrinterSourcesForMediaKind(kind).Length > 0

    End Function


    ''' <summary>
    ''' A kind of Nothing matches every source, so the full list is returned.
    ''' </summary>
    Public Function GetAllPrinterSourcesForMediaKind(ByVal kind As MediaKind) As PrinterSource()
        ' A new list on each call; the returned array keeps the catalogue order of the matching
        ' sources.
        Dim printerSources As New List(Of PrinterSource)
        For Each item In _PrinterSources
            ' OrElse short-circuits, so IsMediaKindCompatible is never called when kind is
            ' Nothing.
            If kind Is Nothing OrElse item.IsMediaKindCompatible(kind) = True Then
                printerSources.Add(item)
            End If
        Next

        Return printerSources.ToArray

    End Function

    ''' <summary>
    ''' Returns Nothing for types without a firmware folder, when the folder does not exist, or when
    ''' checking it fails.
    ''' </summary>
    Public Function GetFirmwareUpdateDirectory() As String

        Dim firmwareDirectoryName As String
        ' The four CoUnlimited codes share the CO460 folder. SD360, SD360_3, EvolisSB and the
        ' ticket readers can code keycards, but they fall to Case Else and get Nothing.
        Select Case Me.Code
            Case GDeclaration.EPrinterType.EPTKeyDuo
                firmwareDirectoryName = "KDDuo"
            Case GDeclaration.EPrinterType.EPTCoUnlimited1S, GDeclaration.EPrinterType.EPTCoUnlimited3S, _
                GDeclaration.EPrinterType.EPTCoUnlimitedLeporello, GDeclaration.EPrinterType.EPTCOUnlimitedBasicOPOS
                firmwareDirectoryName = "CO460"
            Case GDeclaration.EPrinterType.EPTSD370_TX_3
                firmwareDirectoryName = "COx70"
            Case GDeclaration.EPrinterType.EPTKeyDetectorGate
                firmwareDirectoryName = "KDGate"
            Case GDeclaration.EPrinterType.EPTMobileReaderGate
                firmwareDirectoryName = "MobileReaderGate"
            Case GDeclaration.EPrinterType.EPTSD805
                firmwareDirectoryName = "SD805"
            Case Else
                Return Nothing
        End Select

        ' For example, KeyDuo gives the folder Firmwares\KDDuo under G7Path.
        Dim directory As String = IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Firmwares\" & firmwareDirectoryName)

        ' The folder is checked on every call, not at Init, so a folder created later is found on
        ' the next call. The path is returned as Path.Combine built it.
        Try
            If IO.Directory.Exists(directory) = False Then
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

        Return directory

    End Function

    ''' <summary>
    ''' Scans with EPTNone skipped, so EPTNone is never returned. Returns Nothing for a code Init
    ''' did not register.
    ''' </summary>
    Public Shared Function GetKnownPrinterType(ByVal value As GDeclaration.EPrinterType) As GPrinterType

        ' Copies the whole catalogue on each call and scans it in registration order, so the cost
        ' is linear in the number of types. For example, asking for EPTNone returns Nothing,
        ' because that entry is skipped.
        Dim printerTypes As GPrinterType() = GetAllPrinterTypes(True)
        For Each item In printerTypes
            If item.Code = value Then
                Return item
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Sizes the result as Count minus one slot when skipping, so the catalogue must hold exactly
    ''' one EPTNone entry. For example, 30 entries give slots 0 to 29, or 0 to 28 when EPTNone is
    ''' skipped.
    ''' </summary>
    Public Shared Function GetAllPrinterTypes(ByVal skipUndefined As Boolean) As GPrinterType()

        Dim arraySize As Integer = _printerTypes.Count - 1
        If skipUndefined Then
            arraySize -= 1
        End If

        ' In Visual Basic the bound given here is the last index, not the length, which is why
        ' arraySize is Count minus one.
        Dim allPrinters(arraySize) As GPrinterType

        Dim index As Integer = 0
        For Each item In _printerTypes
            ' Only the EPTNone entry is dropped. Every other entry keeps its relative order, so
            ' the slots follow registration order.
            If skipUndefined And item.Code = GDeclaration.EPrinterType.EPTNone Then
                Continue For
            End If
            allPrinters(index) = item
            index += 1
        Next

        Return allPrinters

    End Function

    ''' <summary>
    ''' Filled only by Init. Init must run once: a second call appends every type again, so EPTNone
    ''' appears twice and the sizing in GetAllPrinterTypes no longer fits.
    ''' </summary>
    Private Shared _printerTypes As New List(Of GPrinterType)

    ''' <summary>
    ''' Appends with no check for an existing code. Callers of Init must therefore keep codes
    ''' unique, as the Init summary requires.
    ''' </summary>
    Private Shared Sub AddNewPrinterType(ByVal printerType As GPrinterType)
        _printerTypes.Add(printerType)
    End Sub

    ''' <summary>
    ''' Registration order is the order GetAllPrinterTypes returns. Each code must be registered
    ''' once, because GetKnownPrinterType returns the first match and Equals compares codes only.
    ''' </summary>
    Public Shared Sub Init()

        ' -- Initialisation des caracteristiques imprimante

        AddNewPrinterType(New GPrinterType _
        (GDeclaration.EPrinterType.EPTNone, 9600, 8, "N"c, 1, _
         GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 250, 210, GDeclaration.EConnectType.ECSerial, 0, _
           {PrinterSource.Paper}))
        ' Constructor arguments in order: code, speed, word length, parity, stop bits, default
        ' connection, picture type, picture height, picture width, allowed connections, ppm,
        ' sources. The EPTNone entry just above is the single one that GetAllPrinterTypes skips.
        AddNewPrinterType(New GPrinterType _
        (GDeclaration.EPrinterType.EPTIER512, 9600, 8, "N"c, 1, _
         GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, GDeclaration.EConnectType.ECSerial, 0, _
           {PrinterSource.Paper}))
        AddNewPrinterType(New GPrinterType _
        (GDeclaration.EPrinterType.EPTUBI401, 19200, 8, "N"c, 1, _
         GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, GDeclaration.EConnectType.ECSerial, 0, _
           {PrinterSource.Paper}))
        AddNewPrinterType(New GPrinterType _
        (GDeclaration.EPrinterType.EPTINTERMECF4, 38400, 8, "N"c, 1, _
         GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, GDeclaration.EConnectType.ECSerial, 0, _
           {PrinterSource.Paper}))
        ' For example, this entry gives 19200 speed, LongWord 7, parity "E", StopBit 1 and no
        ' picture, so PictureHeight and PictureWidth are 0.
        AddNewPrinterType(New GPrinterType _
        (GDeclaration.EPrinterType.EPTINTERMEC4100, 19200, 7, "E"c, 1, _
         GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial, 0, _
           {PrinterSource.Paper}))
        ' A parallel-only type with five sources. It is listed in CanCodeKeycard, so
        ' CanReadPermission is also True for it.
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTSD360, 9600, 7, "E"c, 1, _
          GDeclaration.EConnectType.ECParallel, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, GDeclaration.EConnectType.ECParallel, 8, {PrinterSource.KeyCardStack, PrinterSource.FrontKeyCard, _
           PrinterSource.OnitContactLess, PrinterSource.FrontPaper, PrinterSource.PaperBack}))
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTIER411, 9600, 7, "E"c, 1, _
          GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 250, 210, GDeclaration.EConnectType.ECSerial, 0, {PrinterSource.Paper}))
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTINTERMEC3400, 19200, 7, "E"c, 1, _
          GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial, 0, _
            {PrinterSource.Paper}))
        ' Lists single stacks, every combination of stacks for keycards and for paper, and the
        ' front and contactless sources. Media checks on this type therefore match against all of
        ' them.
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTSD360_3, 9600, 7, "E"c, 1, _
          GDeclaration.EConnectType.ECParallel, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, GDeclaration.EConnectType.ECParallel, 8, {PrinterSource.KeyCardStack1, PrinterSource.KeyCardStack2, PrinterSource.KeycardStack3, _
          PrinterSource.PaperStack1, PrinterSource.PaperStack2, PrinterSource.PaperStack3, _
            PrinterSource.KeyCardStack1_2, PrinterSource.KeyCardStack1_3, PrinterSource.KeyCardStack2_3, _
            PrinterSource.KeyCardStack1_2_3, _
            PrinterSource.PaperStack1_2, PrinterSource.PaperStack1_3, PrinterSource.PaperStack2_3, _
            PrinterSource.PaperStack1_2_3, PrinterSource.OnitContactLess, PrinterSource.FrontPaper, _
            PrinterSource.FrontKeyCard}))
        '370TX as 360-3
        AddNewPrinterType(New GPrinterType _
            (GDeclaration.EPrinterType.EPTSD370_TX_3, 9600, 7, "E"c, 1, _
             GDeclaration.EConnectType.ECParallel, GDeclaration.EPictureType.EPITBlackWhite, 375, 315, GDeclaration.EConnectType.ECParallel, 12, {PrinterSource.KeyCardStack1, PrinterSource.KeyCardStack2, PrinterSource.KeycardStack3, _
             PrinterSource.PaperStack1, PrinterSource.PaperStack2, PrinterSource.PaperStack3, _
               PrinterSource.KeyCardStack1_2, PrinterSource.KeyCardStack1_3, PrinterSource.KeyCardStack2_3, _
               PrinterSource.KeyCardStack1_2_3, _
               PrinterSource.PaperStack1_2, PrinterSource.PaperStack1_3, PrinterSource.PaperStack2_3, _
               PrinterSource.PaperStack1_2_3, PrinterSource.OnitContactLess, PrinterSource.FrontKeyCard, PrinterSource.FrontPaper, PrinterSource.KeyCardStack, PrinterSource.PaperBack}))
        'define new evolis printer
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTEvolisSB, 9600, 7, "E"c, 1, _
          GDeclaration.EConnectType.ECParallel, GDeclaration.EPictureType.EPITColor, 375, 315, GDeclaration.EConnectType.ECParallel, 12, {PrinterSource.KeyCardStack1, PrinterSource.KeyCardStack2, PrinterSource.KeyCardStack1_2, _
          PrinterSource.PaperStack1, PrinterSource.PaperStack2, PrinterSource.PaperStack1_2, PrinterSource.OnitContactLess}))
        ' Same serial settings, picture and connection as EvolisSB, but with a single Paper
        ' source. It is not in CanCodeKeycard, so it cannot code keycards or read permissions.
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTEvolisSBT, 9600, 7, "E"c, 1, _
          GDeclaration.EConnectType.ECParallel, GDeclaration.EPictureType.EPITColor, 375, 315, GDeclaration.EConnectType.ECParallel, 12, _
          {PrinterSource.Paper}))
        ' AvailConnectTypes is a flag set of allowed connections; ConnectType is the default one.
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTEpsonTM88, 19200, 8, "N"c, 1, _
          GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial Or GDeclaration.EConnectType.ECParallel, 0, _
            {PrinterSource.Paper}))
        ' The default connection is ECWinPrinter, and it is also the only allowed one.
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTWinPrinter, 9600, 8, "N"c, 1, _
          GDeclaration.EConnectType.ECWinPrinter, GDeclaration.EPictureType.EPITColor, 375, 315, GDeclaration.EConnectType.ECWinPrinter, 0, _
          {PrinterSource.Paper}))
        ' The only source is OnitContactLess, so IsMediaKindSupported is True for this type only
        ' when that source is compatible with the kind, or when kind is Nothing.
        AddNewPrinterType(New GPrinterType _
     (GDeclaration.EPrinterType.EPTKeyDuo, 19200, 8, "N"c, 1, _
      GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial, 0, _
            {PrinterSource.OnitContactLess}))
        AddNewPrinterType(New GPrinterType _
        (GDeclaration.EPrinterType.EPTBCScanner, 19200, 8, "N"c, 1, _
         GDeclaration.EConnectType.ECKeyboard, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECKeyboard, 0, _
           {PrinterSource.Paper}))

        ' Disk connection with a single Disk source, and no picture size, so PictureHeight and
        ' PictureWidth are 0.
        AddNewPrinterType(New GPrinterType _
          (GDeclaration.EPrinterType.EPTBGenericXML, 19200, 8, "N"c, 1, _
           GDeclaration.EConnectType.ECDisk, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECDisk, 0, _
         {PrinterSource.Disk}))


        ' Reused for each USB registration. Each MakeNewUSB call returns a new instance, so
        ' entries added earlier are not changed when the variable is reassigned.
        Dim printerType As GPrinterType
        'Type USB Guid imprimante: 28d78fad-5a12-11d1-ae5b-0000f803a8c2
        'define new intermec printer
        'new vendor and product IDs for intermec printers
        printerType = MakeNewUSB(USBDevInfo.GetUSBPrintDriverGuid(), &H67E, &H6, GDeclaration.EPrinterType.EPTINTERMECPF4_USB, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, 8,
                                 {PrinterSource.Paper})
        ' Serial settings are written after MakeNewUSB and before AddNewPrinterType. Because the
        ' list holds the same object, any later write through this variable would also change the
        ' catalogue entry.
        printerType._Speed = 115200
        printerType._LongWord = 8
        printerType._Parity = "N"c
        printerType._StopBit = 1
        ' Adds parallel to the allowed connections. ConnectType stays ECUSB as MakeNewUSB set it.
        printerType._AvailConnectTypes = GDeclaration.EConnectType.ECParallel Or GDeclaration.EConnectType.ECUSB
        AddNewPrinterType(printerType)

        ' Same driver GUID and vendor ID as the entry above, with a different product ID.
        printerType = MakeNewUSB(USBDevInfo.GetUSBPrintDriverGuid(), &H67E, &H38, GDeclaration.EPrinterType.EPTINTERMECPM43C, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, 8,
                                 {PrinterSource.Paper})
        printerType._Speed = 115200
        printerType._LongWord = 8
        printerType._Parity = "N"c
        printerType._StopBit = 1
        printerType._AvailConnectTypes = GDeclaration.EConnectType.ECParallel Or GDeclaration.EConnectType.ECUSB
        AddNewPrinterType(printerType)

        ' Same settings as the other Intermec USB entries, but with its own vendor and product ID
        ' pair.
        printerType = MakeNewUSB(USBDevInfo.GetUSBPrintDriverGuid(), &HC2E, &HFE2D, GDeclaration.EPrinterType.EPTINTERMECPM45C, GDeclaration.EPictureType.EPITBlackWhite, 250, 210, 8,
                                 {PrinterSource.Paper})
        printerType._Speed = 115200
        printerType._LongWord = 8
        printerType._Parity = "N"c
        printerType._StopBit = 1
        printerType._AvailConnectTypes = GDeclaration.EConnectType.ECParallel Or GDeclaration.EConnectType.ECUSB
        AddNewPrinterType(printerType)


        ' The four CoUnlimited types share one vendor and product ID pair, so the USB IDs alone
        ' cannot tell them apart; the chosen code does. Their serial settings are not set here and
        ' keep their defaults.
        printerType = MakeNewUSB(USBDevInfo.GetTorvoZoDriverGuid(), &H1411, &H1, GDeclaration.EPrinterType.EPTCoUnlimited1S, GDeclaration.EPictureType.EPITBlackWhite, 375, 315, 12, _
                                 {PrinterSource.PaperBack,
                                  PrinterSource.KeyCardStack,
                                  PrinterSource.OnitContactLess,
                                  PrinterSource.FrontKeyCard, PrinterSource.FrontPaper})

        ' Added with the serial settings left at the defaults from MakeNewUSB.
        AddNewPrinterType(printerType)

        printerType = MakeNewUSB(USBDevInfo.GetTorvoZoDriverGuid(), &H1411, &H1, GDeclaration.EPrinterType.EPTCoUnlimited3S, GDeclaration.EPictureType.EPITBlackWhite, 375, 315, 12, _
                                 {PrinterSource.KeyCardStack1, PrinterSource.KeyCardStack2, PrinterSource.KeycardStack3, _
                                  PrinterSource.KeyCardStack1_2, _
                                  PrinterSource.KeyCardStack1_2_3, _
                                  PrinterSource.PaperStack1, PrinterSource.PaperStack2, PrinterSource.PaperStack3, _
                                  PrinterSource.PaperStack1_2,
                                  PrinterSource.PaperStack1_2_3, PrinterSource.OnitContactLess, _
                                  PrinterSource.FrontKeyCard, PrinterSource.FrontPaper})
        ' Same IDs and picture size as CoUnlimited1S, but a larger source list built from the
        ' three stacks and their combinations.
        AddNewPrinterType(printerType)

        'Imprimante Virtuelle de pose dans un dossier (Autre imprimante virtuelle=GetKnownPrinterType(GDeclaration.EPrinterType.EPTVirtualPrinter))
        AddNewPrinterType(New GPrinterType _
            (GDeclaration.EPrinterType.EPTVirtualDTA, 9600, 7, "E"c, 1, _
             GDeclaration.EConnectType.ECURL, GDeclaration.EPictureType.EPITColor, 375, 315, GDeclaration.EConnectType.ECURL, 0, _
               {PrinterSource.Disk}))

        ' Uses the same IDs again. Its sources are Paper1, Paper2 and KeyTicketFanfold1 instead of
        ' stacks.
        printerType = MakeNewUSB(USBDevInfo.GetTorvoZoDriverGuid(), &H1411, &H1, GDeclaration.EPrinterType.EPTCoUnlimitedLeporello, GDeclaration.EPictureType.EPITBlackWhite, 375, 315, 12,
                                 {PrinterSource.Paper1, PrinterSource.Paper2, PrinterSource.KeyTicketFanfold1, PrinterSource.OnitContactLess,
                                  PrinterSource.FrontKeyCard, PrinterSource.FrontPaper})
        AddNewPrinterType(printerType)

        ' Only the front and contactless sources, so media checks on this type succeed only for
        ' kinds those three accept.
        printerType = MakeNewUSB(USBDevInfo.GetTorvoZoDriverGuid(), &H1411, &H1, GDeclaration.EPrinterType.EPTCOUnlimitedBasicOPOS, GDeclaration.EPictureType.EPITBlackWhite, 375, 315, 12,
                                 {PrinterSource.OnitContactLess,
                                  PrinterSource.FrontKeyCard, PrinterSource.FrontPaper})
        AddNewPrinterType(printerType)

        'Imprimante Virtuelle de pose dans un dossier (Autre imprimante virtuelle=GetKnownPrinterType(GDeclaration.EPrinterType.EPTVirtualPrinter))
        AddNewPrinterType(New GPrinterType(GDeclaration.EPrinterType.EPTVirtualPrinter, 9600, 7, "E"c, 1, _
                                           GDeclaration.EConnectType.ECNone, GDeclaration.EPictureType.EPITColor, 375, 315, GDeclaration.EConnectType.ECNone, 0, _
                                             {PrinterSource.PaperBack, PrinterSource.KeyCardStack, PrinterSource.Paper}))


        ' The gate and SD805 entries below share the settings 115200, 8, "N", 1 over serial, with
        ' no picture and only the contactless source.
        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTKeyDetectorGate, 115200, 8, "N"c, 1, _
          GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial, 0, {PrinterSource.OnitContactLess}))


        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTMobileReaderGate, 115200, 8, "N"c, 1, _
          GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial, 0, _
            {PrinterSource.OnitContactLess}))

        AddNewPrinterType(New GPrinterType _
         (GDeclaration.EPrinterType.EPTSD805, 115200, 8, "N"c, 1, _
          GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial, 0, _
            {PrinterSource.OnitContactLess}))

        ' The ticket readers, of the key-detector gate, mobile reader gate and SD805 families.
        For Each ticketReader As GDeclaration.EPrinterType In {GDeclaration.EPrinterType.TICKETREADER, GDeclaration.EPrinterType.TICKETREADER_H_0_LC2, GDeclaration.EPrinterType.TICKETREADER_SI0}
            ' Three entries with identical settings. Each one still gets its own label from
            ' FindMessage through its code, and each appears in CanCodeKeycard.
            AddNewPrinterType(New GPrinterType _
             (ticketReader, 115200, 8, "N"c, 1, _
              GDeclaration.EConnectType.ECSerial, GDeclaration.EPictureType.EPITNone, 0, 0, GDeclaration.EConnectType.ECSerial, 0, _
                {PrinterSource.OnitContactLess}))
        Next

    End Sub

    ''' <summary>
    ''' Traduit code printer
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Returns the label cached at construction, the same text as the Label property.
        Return _Label
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' TryCast gives Nothing both for Nothing and for objects of any other type, so both cases
        ' compare unequal.
        Dim x As GPrinterType = TryCast(obj, GPrinterType)

        If x Is Nothing Then
            Return False
        Else
            ' Compares codes only, so two entries with the same code but different settings are
            ' equal.
            Return x.Code = Me.Code
        End If
    End Function

    ''' <summary>
    ''' Matches Equals: types with the same Code give the same hash.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        ' The enum value is converted to Integer, so entries with equal codes always share a hash.
        Return Me.Code
    End Function
End Class
