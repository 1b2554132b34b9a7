''' <summary>
''' Catalogue of the known reader types. Instances can only be built inside this class, and only
''' Init registers them.
''' </summary>
Public Class GReaderType

#Region "Members"

    ''' <summary>
    ''' Code of reader (Reader.ReaderCode)
    ''' Possible values [0-255]
    ''' </summary>
    ''' <remarks></remarks>
    Private _Code As GDeclaration.EReaderType

    ''' <summary>
    ''' Label of the reader type (Reader.ReaderName)
    ''' </summary>
    ''' <remarks></remarks>
    Private _Label As String

    ''' <summary>
    ''' Port speed
    ''' Expressed in bit/second (bps)
    ''' Possible values [2400, 4800, 9600, 19200, 38400]
    ''' </summary>
    ''' <remarks></remarks>
    Private _Speed As Integer

    ''' <summary>
    ''' Port size
    ''' Possible values [8, 16]
    ''' </summary>
    ''' <remarks></remarks>
    Private _LongWord As Short

    ''' <summary>
    ''' Character used for parity
    ''' Possible values ['O', 'E', 'N'] for "odd, even, no" parity
    ''' </summary>
    ''' <remarks></remarks>
    Private _Parity As Char

    ''' <summary>
    ''' Stop bit
    ''' Possible values [1, 2]
    ''' </summary>
    ''' <remarks></remarks>
    Private _StopBit As Short

    ''' <summary>
    ''' Connection type
    ''' Possible values ['Null Modem', 'Straight']
    ''' </summary>
    ''' <remarks></remarks>
    Private _ConnectType As GDeclaration.EConnectType

    ''' <summary>
    ''' Supported valves of type card
    ''' Possible values ['Track 1', 'Track 2', 'Track 3', 'Track 1 & 2', 'Track 2 & 3']
    ''' </summary>
    ''' <remarks></remarks>
    Private _CardSupport As GDeclaration.ECardSupportType

    ''' <summary>
    ''' TimeOut default value
    ''' Possible values [0-255]
    ''' </summary>
    ''' <remarks>TimeOut value</remarks>
    Private _TimeOut As Short

    ''' <summary>
    ''' Swalling option
    ''' True for yes
    '''False for no
    ''' </summary>
    ''' <remarks></remarks>
    Private _Swalling As Boolean

    ''' <summary>
    ''' Available connect types:
    ''' Null Modem (2)
    ''' Straight (16)
    ''' Both (Null Modem + Straight = 2 + 16 = 18)
    ''' Not applicable (Local printer for TC42) (64)
    ''' </summary>
    ''' <remarks></remarks>
    Private _AvailConnectTypes As Short

#End Region

#Region "Private Constructor"

    ''' <summary>
    ''' Shared by all readers. Init appends to this list and never clears it.
    ''' </summary>
    Private Shared _readerTypes As New List(Of GReaderType)

    'No direct use of this class -> Private Cstr
    Private Sub New()
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' GReader.LoadReader converts the configured Type integer to this code to find the type.
    ''' </summary>
    Public ReadOnly Property Code() As GDeclaration.EReaderType 'ReaderTypeCode
        Get
            Return _Code
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            Return _Label
        End Get
    End Property

    Public ReadOnly Property Speed() As Integer
        Get
            Return _Speed
        End Get
    End Property

    Public ReadOnly Property LongWord() As Short
        Get
            Return _LongWord
        End Get
    End Property

    Public ReadOnly Property Parity() As Char
        Get
            Return _Parity
        End Get
    End Property

    Public ReadOnly Property StopBit() As Short
        Get
            Return _StopBit
        End Get
    End Property

    Public ReadOnly Property ConnectType() As GDeclaration.EConnectType
        Get
            Return _ConnectType
        End Get
    End Property

    Public ReadOnly Property CardSupport() As GDeclaration.ECardSupportType
        Get
            Return _CardSupport
        End Get
    End Property

    Public ReadOnly Property TimeOut() As Short
        Get
            Return _TimeOut
        End Get
    End Property

    Public ReadOnly Property Swalling() As Boolean
        Get
            Return _Swalling
        End Get
    End Property

    Public ReadOnly Property AvailConnectTypes() As Short 'AvailableConnectType
        Get
            Return _AvailConnectTypes
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        Return Label
    End Function

    ''' <summary>
    ''' Must run before GReader.LoadAllReaders. Otherwise every type lookup returns Nothing and
    ''' every reader is skipped. Calling it twice registers each type twice, and the lookup then
    ''' returns the first copy.
    ''' </summary>
    Public Shared Sub Init()
        ' The argument order is speed, word size, parity, stop bits, connect type, card
        ' support, swallow, timeout and available connect types. The last argument is an
        ' EConnectType passed into the Short AvailConnectTypes.
        AddNewReaderType(GDeclaration.EReaderType.ERDBarCode, _
                            9600, 8, "N"c, 1, _
                            GDeclaration.EConnectType.ECTNullModem, _
                            GDeclaration.ECardSupportType.ECSNoCard, _
                            False, _
                            10, _
                            GDeclaration.EConnectType.ECTNullModem)

        AddNewReaderType(GDeclaration.EReaderType.ERDTC42, _
                            9600, 8, "N"c, 1, _
                            GDeclaration.EConnectType.ECTStraight, _
                            GDeclaration.ECardSupportType.ECSTrack2, _
                            False, _
                            10, _
                            GDeclaration.EConnectType.ECTStraight)

        ' The printer type uses the printer connect type and no card support. The printer
        ' itself is linked per reader through SetReaderPrinter.
        AddNewReaderType(GDeclaration.EReaderType.ERDPrinter, _
                            9600, 8, "N"c, 1, _
                            GDeclaration.EConnectType.ECTPrinter, _
                            GDeclaration.ECardSupportType.ECSNone, _
                            False, _
                            10, _
                            GDeclaration.EConnectType.ECTPrinter)
    End Sub

    ''' <summary>
    ''' Add a new reader type to the collection of possible readers
    ''' </summary>
    ''' <param name="Code">Reader code</param>
    ''' <param name="Speed">Speed port value</param>
    ''' <param name="LongWord">Longword value</param>
    ''' <param name="Parity">Parity character</param>
    ''' <param name="StopBit">stopbit value</param>
    ''' <param name="ConnectType">Connection type</param>
    ''' <param name="CardSupport">Card supported</param>
    ''' <param name="Swalling">Swalling option</param>
    ''' <param name="TimeOut">TimeOut value</param>
    ''' <param name="AvailConnectTypes">Available connection types</param>
    ''' <remarks></remarks>
    Private Shared Sub AddNewReaderType(ByVal Code As GDeclaration.EReaderType, _
                                        ByVal Speed As Integer, _
                                        ByVal LongWord As Short, _
                                        ByVal Parity As Char, _
                                        ByVal StopBit As Short, _
                                        ByVal ConnectType As GDeclaration.EConnectType, _
                                        ByVal CardSupport As GDeclaration.ECardSupportType, _
                                        ByRef Swalling As Boolean, _
                                        ByVal TimeOut As Short, _
                                        ByVal AvailConnectTypes As Short)

        Dim readerType As New GReaderType

        ' Save local parameters
        readerType._Code = Code
        ' The label is read from message group 6, using the numeric type code as the entry. It
        ' is fixed at the time Init runs, so a message table loaded afterwards does not change
        ' it.
        readerType._Label = GGlobal.MMessage.FindMessage(6, CShort(Code))
        readerType._Speed = Speed
        readerType._LongWord = LongWord
        readerType._Parity = Parity
        readerType._StopBit = StopBit
        readerType._ConnectType = ConnectType
        readerType._CardSupport = CardSupport
        'Add Swalling and TimeOut to GReaderType
        readerType._Swalling = Swalling
        ' GReader.LoadReader does not read this timeout or swallow value. It applies its own
        ' default of 10 and swallow off when the keys are missing.
        readerType._TimeOut = TimeOut
        'Add Avail
        readerType._AvailConnectTypes = AvailConnectTypes

        ' Register object
        _readerTypes.Add(readerType)
    End Sub

#End Region

#Region "Method Shared"

    ''' <summary>
    ''' Search for the right reader type (GReaderType)
    ''' </summary>
    ''' <param name="Value">Reader type code (Reader.Code)</param>
    ''' <returns>Reader type if found, Nothing if not</returns>
    ''' <remarks></remarks>
    Public Shared Function GetKnownReaderType(ByVal value As GDeclaration.EReaderType) As GReaderType
        ' This is a linear search that returns the first match. It returns Nothing before Init
        ' or for an unregistered code.
        For Each readertype As GReaderType In _readerTypes
            If readertype.Code = value Then
                Return readertype
            End If
        Next

        'Not found
        Return Nothing

    End Function

#End Region

End Class
