' Describes a payment terminal plugin by the assembly file and class that implement it, and
' creates that class by reflection on first use. The shared AllPlugins list is built once: the
' built-in Concert entry comes first, followed by each *.plugin XML file in the
' PaymentTerminalPlugins folder under the local path. Only entries whose terminal object can
' actually be created are kept. Loading problems never stop the build; they are written to
' PaymentTerminalPlugins.log and that entry is skipped.
Imports GBasic
Public Class GPaymentTerminal

    Enum CommModeEnum
        Other  '--> COMSERVER
        Serial
        TCPIP
    End Enum

    Public Property Version As String
    Public Property Name As String
    Public Property AssemblyFilename As String
    Public Property FullClassName As String
    Public Property CommunicationChannelMode As CommModeEnum
    Public Property Description As String

    ''' <summary>
    ''' Plugins are identified and compared by class name alone, so two entries naming the same
    ''' class in different assemblies are equal.
    ''' </summary>
    Public ReadOnly Property Id() As String
        Get
            Return FullClassName
        End Get
    End Property

    Private _Terminal As TorvoZo.ElectronicPayment.ITerminal
    <Xml.Serialization.XmlIgnore>
    Public ReadOnly Property Terminal As TorvoZo.ElectronicPayment.ITerminal
        Get
            If _Terminal IsNot Nothing Then
                Return _Terminal
            End If
            ' Loads AssemblyFilename and creates FullClassName with a case-insensitive type
            ' lookup. If no such type exists, CreateInstance returns Nothing; nothing is cached
            ' and the next access tries again.
            Dim assembly = System.Reflection.Assembly.LoadFrom(AssemblyFilename)
            _Terminal = CType(assembly.CreateInstance(FullClassName, True), TorvoZo.ElectronicPayment.ITerminal)
            Return _Terminal
        End Get
    End Property

    <Xml.Serialization.XmlIgnore>
    Public ReadOnly Property PaymentModes As TorvoZo.ElectronicPayment.PaymentSelector()
        Get
            Dim terminal = Me.Terminal
            Dim result As New List(Of TorvoZo.ElectronicPayment.PaymentSelector)
            Dim selectorTerminal = TryCast(terminal, TorvoZo.ElectronicPayment.IPaymentSelector)
            If selectorTerminal IsNot Nothing Then
                For Each mode In selectorTerminal.GetPaymentSelectors()
                    result.Add(mode)
                Next
            End If

            ' A terminal that is missing, lacks IPaymentSelector or offers no selectors still
            ' yields one entry: the localized "undefined" message with an empty second argument.
            If result.Count > 0 Then
                Return result.ToArray
            Else
                Return New TorvoZo.ElectronicPayment.PaymentSelector() {New TorvoZo.ElectronicPayment.PaymentSelector(FindMsg(ELabel.PaymentModeUndefined), "")}
            End If
        End Get
    End Property

    ''' <summary>
    ''' FileMode.Create overwrites any existing file; only public read/write properties are written,
    ''' in the same format Load reads back.
    ''' </summary>
    Public Sub Save(filename As String)
        Dim serializer = New Xml.Serialization.XmlSerializer(GetType(GPaymentTerminal))
        Using fileStream = New IO.FileStream(filename, IO.FileMode.Create)
            serializer.Serialize(fileStream, Me)
            fileStream.Close()
        End Using
    End Sub

    Public Overrides Function ToString() As String
        Return _name
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, GPaymentTerminal)
        If other Is Nothing Then
            Return False
        End If
        Return other.Id = Id
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Id.GetHashCode
    End Function

#Region "Static"
    Private Shared _allPlugins As GPaymentTerminal()

    Private Enum ELabel
        <GMessageDescription("Payment mode verification has not be defined")>
        PaymentModeUndefined = 0
    End Enum

    Private Shared Function FindMsg(num As ELabel) As String
        Return GGlobal.MMessage.FindMessage(20, CInt(num))
    End Function


    ''' <summary>
    ''' Built on first access and then reused for the life of the process, so plugin files added
    ''' later are not seen.
    ''' </summary>
    Public Shared ReadOnly Property AllPlugins() As GPaymentTerminal()
        Get
            If _allPlugins IsNot Nothing Then
                Return _allPlugins
            End If

            _allPlugins = GetAllPlugins()

            Return _allPlugins
        End Get
    End Property

    ''' <summary>
    ''' Each access builds a new instance that expects the assembly next to the executable; the With
    ''' block fills the auto-properties' backing fields.
    ''' </summary>
    Public Shared ReadOnly Property ConcertPaymentTerminal() As GPaymentTerminal
        Get
            Return New GPaymentTerminal() With {
                ._version = "1.0",
                ._name = "Ingenico/CKD (Concert 1.0)",
                ._assemblyFilename = IO.Path.Combine(GGBasic.GetExePath, "Torvozo.ConcertPaymentTerminal.dll"),
                ._fullClassName = "Torvozo.ConcertPaymentTerminal.ConcertTerminal",
                ._communicationChannelMode = CommModeEnum.Serial
            }
        End Get
    End Property

    ''' <summary>
    ''' Linear search by Id, returning Nothing when nothing matches; with duplicate class names the
    ''' first match wins, so the built-in Concert entry takes precedence.
    ''' </summary>
    Public Shared Function GetPlugin(id As String) As GPaymentTerminal
        For Each plugin As GPaymentTerminal In AllPlugins
            If plugin.Id = id Then
                Return plugin
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function GetAllPlugins() As GPaymentTerminal()
        Dim pluginList As New List(Of GPaymentTerminal) From {ConcertPaymentTerminal}

        ' Add all known plugins.
        pluginList.AddRange(LoadAllPlugins())

        ' Check that all plugins can be loaded.
        Dim result As New List(Of GPaymentTerminal)
        ' Reading Terminal forces the assembly load and instantiation now, so a plugin that throws
        ' or yields Nothing is logged and dropped instead of failing later.
        For Each plugin In pluginList.ToArray()
            Try
                If (plugin.Terminal Is Nothing) Then
                    Log("Error instancing terminal <" & plugin.AssemblyFilename & " / " & plugin.FullClassName & ">")
                    Continue For
                End If
            Catch ex As Exception
                Log("Error instancing terminal", plugin.AssemblyFilename & " / " & plugin.FullClassName, ex)
                Continue For
            End Try
            result.Add(plugin)
        Next

        Return result.ToArray()
    End Function

    Private Shared Function LoadAllPlugins() As List(Of GPaymentTerminal)
        Dim pluginFolder = IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "PaymentTerminalPlugins")
        Dim pluginList As New List(Of GPaymentTerminal)

        Dim files As String()
        ' A missing or unreadable folder is logged and gives an empty list rather than an error.
        Try
            files = IO.Directory.GetFiles(pluginFolder, "*.plugin")
        Catch ex As Exception
            Log("No Plugins found", pluginFolder, ex)
            Return pluginList
        End Try

        For Each pluginFile In files
            Dim plugin As GPaymentTerminal
            Try
                ' A file that cannot be opened or deserialized is logged and skipped; the
                ' remaining files are still processed.
                plugin = Load(pluginFile)
            Catch ex As Exception
                Log("Error loading plugin file", pluginFile, ex)
                Continue For
            End Try

            pluginList.Add(plugin)
        Next

        Return pluginList

    End Function

    Private Shared Function Load(filename As String) As GPaymentTerminal
        Using fileStream = New IO.FileStream(filename, IO.FileMode.Open)
            Dim serializer = New Xml.Serialization.XmlSerializer(GetType(GPaymentTerminal))
            Dim result As GPaymentTerminal = CType(serializer.Deserialize(fileStream), GPaymentTerminal)
            fileStream.Close()
            Return result
        End Using
    End Function

    Private Shared Sub Log(format As String, ParamArray params As Object())
        Log(String.Format(format, params))
    End Sub
    ''' <summary>
    ''' Builds "message &lt;info&gt; : error text" and appends " - " plus the inner exception's
    ''' message when present, e.g. "Error loading plugin file &lt;a.plugin&gt; : X - Y".
    ''' </summary>
    Private Shared Sub Log(message As String, info As String, ex As Exception)
        Dim total = message & " <" & info & "> : " & ex.Message
        If ex.InnerException IsNot Nothing Then
            total &= " - " & ex.InnerException.Message
        End If
        Log(total)
    End Sub
    Private Shared _log As GLogFile
    ''' <summary>
    ''' The log object is created, initialized and reset only once, before the first message of the
    ''' process; later messages reuse it.
    ''' </summary>
    Private Shared Sub Log(message As String)
        If _log Is Nothing Then
            _log = New GLogFile()
            _log.Init("PaymentTerminalPlugins.log")
            _log.Reset()
        End If
        _log.Log(message, True, True)
    End Sub
#End Region
End Class
