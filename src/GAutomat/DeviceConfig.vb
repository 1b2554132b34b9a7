''' <summary>
''' Holds an immutable set of printer and key-detector settings that is filled only through its
''' constructors and exposed through read-only properties. The three constructors take more values
''' in turn. The shorter ones set both media stacks to Contactless and the model to KDDuo, or keep
''' the given stacks and still default the model. ToExtendedString writes all seven values onto one
''' line, so it is suited to logging the whole configuration at once.
''' </summary>
Public Class DeviceConfig

#Region "Properties"
    Private _printerType As GDeclaration.EAutPrinterType
    ''' <summary>
    ''' This holds the serialPortKD constructor argument and is exposed as SerialPortKeyDetector,
    ''' whose name differs from the argument's.
    ''' </summary>
    Private _serialPortKeyDetector As Integer
    Private _rotatePrint As Boolean
    Private _mediaStack1 As MediaType
    Private _mediaStack2 As MediaType
    Private _evoKDModel As EvoKDModel
    ''' <summary>
    ''' Only the seven-argument constructor sets this field. Every other constructor leaves it at
    ''' the Integer default of 0, so 0 here can mean the value was never given.
    ''' </summary>
    Private _serialPortKDGateExt As Integer
#End Region

#Region "Constructor"
    Public Sub New( _
                    ByVal printerType As GDeclaration.EAutPrinterType, _
                    ByVal serialPortKD As Integer, _
                    ByVal rotatePrint As Boolean)
        _printerType = printerType
        _serialPortKeyDetector = serialPortKD
        _rotatePrint = rotatePrint
        ' With the three-argument constructor both stacks always start as Contactless, whatever
        ' the printer type is.
        _mediaStack1 = MediaType.Contactless
        _mediaStack2 = MediaType.Contactless
        _evoKDModel = EvoKDModel.KDDuo
    End Sub

    Public Sub New( _
                    ByVal printerType As GDeclaration.EAutPrinterType, _
                    ByVal serialPortKD As Integer, _
                    ByVal rotatePrint As Boolean, _
                    ByVal mediaStack1 As MediaType, _
                    ByVal mediaStack2 As MediaType)
        _printerType = printerType
        _serialPortKeyDetector = serialPortKD
        _rotatePrint = rotatePrint
        _mediaStack1 = mediaStack1
        _mediaStack2 = mediaStack2
        ' This constructor takes the media stacks but not the model, so the model falls back to
        ' KDDuo just as in the shortest constructor.
        _evoKDModel = EvoKDModel.KDDuo
    End Sub

    Public Sub New( _
                    ByVal printerType As GDeclaration.EAutPrinterType, _
                    ByVal serialPortKD As Integer, _
                    ByVal rotatePrint As Boolean, _
                    ByVal mediaStack1 As MediaType, _
                    ByVal mediaStack2 As MediaType, _
                    ByVal evoKDModel As EvoKDModel, _
                    ByVal serialPortKDGateExt As Integer)
        _printerType = printerType
        _serialPortKeyDetector = serialPortKD
        _rotatePrint = rotatePrint
        _mediaStack1 = mediaStack1
        _mediaStack2 = mediaStack2
        _evoKDModel = evoKDModel
        _serialPortKDGateExt = serialPortKDGateExt
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property PrinterType() As GDeclaration.EAutPrinterType
        Get
            Return _printerType
        End Get
    End Property

    Public ReadOnly Property SerialPortKeyDetector() As Integer
        Get
            Return _serialPortKeyDetector
        End Get
    End Property

    Public ReadOnly Property RotatePrint() As Boolean
        Get
            Return _rotatePrint
        End Get
    End Property

    Public ReadOnly Property MediaStack1() As MediaType
        Get
            Return _mediaStack1
        End Get
    End Property

    Public ReadOnly Property MediaStack2() As MediaType
        Get
            Return _mediaStack2
        End Get
    End Property

    ''' <summary>
    ''' The property name is EvolisKDModel while the field is _evoKDModel, so a search for one name
    ''' will not find the other.
    ''' </summary>
    Public ReadOnly Property EvolisKDModel() As EvoKDModel
        Get
            Return _evoKDModel
        End Get
    End Property

    Public ReadOnly Property SerialPortKDGateExt() As Integer
        Get
            Return _serialPortKDGateExt
        End Get
    End Property
#End Region

#Region "Public Methods"
    Public Function ToExtendedString() As String
        ' The labels do not match the property names: KDModel comes from EvolisKDModel, SerialPort
        ' from SerialPortKeyDetector, and SerialPortKDExt from SerialPortKDGateExt. The enum
        ' values print under their member names where one is defined. For example, a config built
        ' with the three-argument constructor ends with "MediaStack1:Contactless
        ' MediaStack2:Contactless RotatePrint:... KDModel:KDDuo SerialPort:... SerialPortKDExt:0".
        Return String.Format("PrinterType:{0} " & _
                                "MediaStack1:{1} " & _
                                "MediaStack2:{2} " & _
                                "RotatePrint:{3} " & _
                                "KDModel:{4} " & _
                                "SerialPort:{5} " & _
                                "SerialPortKDExt:{6}", _
                                PrinterType, _
                                MediaStack1, _
                                MediaStack2, _
                                RotatePrint, _
                                EvolisKDModel, _
                                SerialPortKeyDetector, _
                                SerialPortKDGateExt)
    End Function
#End Region

End Class
