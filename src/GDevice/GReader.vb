Imports GBasic

''' <summary>
''' Reader attached to the sales point. All loaded readers live in one shared list, and a
''' reader's code is its position in that list. One of the Set methods must be called before
''' ReaderName, Param or CanReadPermission is read, because each of them uses ReaderType.
''' </summary>
Public Class GReader

#Region "Members"

    ''' <summary>
    ''' Reader type (GReaderType object) : see GReaderType()
    ''' </summary>
    ''' <remarks></remarks>
    Private _readerType As GReaderType

    ''' <summary>
    ''' Local printer for Local printer value (GPrinter object)
    ''' </summary>
    ''' <remarks></remarks>
    Private _printer As GPrinter

    ''' <summary>
    ''' Parameters for reader type : TC42 reader
    ''' </summary>
    ''' <remarks></remarks>
    Private _paramTC42 As String

    ''' <summary>
    ''' TimeOut value
    ''' Possible values [0-255]
    ''' </summary>
    ''' <remarks>TimeOut value</remarks>
    Public TimeOut As Short

    ''' <summary>
    ''' Swalling option
    ''' True for yes
    '''False for no
    ''' </summary>
    ''' <remarks></remarks>
    Public Swalling As Boolean

    ''' <summary>
    ''' Collection of GReader
    ''' Contains all the GReader created
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _readers As New List(Of GReader)

    ''' <summary>
    ''' The driver is created and assigned outside this class. DisposeDriver releases it.
    ''' </summary>
    Public ReaderDriver As GReaderDriver

#End Region

#Region "Properties"

    Public ReadOnly Property ReaderName() As String
        Get
            ' A printer-type reader shows the printer's own name, so two printer readers can
            ' be told apart. Every other type shows the label of its type.
            If ReaderType.Code = GDeclaration.EReaderType.ERDPrinter Then
                Return Printer.PrinterName
            Else
                Return ReaderType.Label
            End If
        End Get
    End Property

    ''' <summary>
    ''' Code of a reader (1-255)
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ReaderCode() As Short
        Get
            ' The code is not stored. It is the 1-based position in the shared list. Removing
            ' a reader shifts the codes of all readers after it. A reader that is not in the
            ' list gets 0, because IndexOf returns -1.
            Return _readers.IndexOf(Me) + 1
        End Get
    End Property

    ''' <summary>
    ''' Type of the reader (GReaderType object)
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ReaderType() As GReaderType
        Get
            Return _readerType
        End Get
    End Property

    Public ReadOnly Property CanReadPermission() As Boolean
        Get
            Select Case ReaderType.Code
                ' Only bar code and printer readers report that they can read a permission.
                Case GDeclaration.EReaderType.ERDBarCode, GDeclaration.EReaderType.ERDPrinter
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Parameters for reader type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property Param() As String
        Get
            Select Case ReaderType.Code
                Case GDeclaration.EReaderType.ERDBarCode
                    Return "KB"
                Case GDeclaration.EReaderType.ERDPrinter
                    ' The format must match what LoadReader parses. For example, local printer
                    ' code 3 gives "Printer,3", and LoadReader reads back the 3 after the
                    ' comma.
                    Return "Printer," & Printer.LocalPrinterCode
                Case GDeclaration.EReaderType.ERDTC42
                    Return ParamTC42
                Case Else
                    Return ""
            End Select
        End Get
    End Property

#End Region

#Region "Setter"

    Public Sub SetReaderBarCode()
        _readerType = GReaderType.GetKnownReaderType(GDeclaration.EReaderType.ERDBarCode)
    End Sub

    Public Sub SetReaderTC42(ByVal param As String)
        _readerType = GReaderType.GetKnownReaderType(GDeclaration.EReaderType.ERDTC42)
        _paramTC42 = param
    End Sub

    Public Sub SetReaderPrinter(ByVal printer As GPrinter)
        _readerType = GReaderType.GetKnownReaderType(GDeclaration.EReaderType.ERDPrinter)
        _printer = printer
    End Sub

#End Region

#Region "Getter"

    Public ReadOnly Property ParamTC42() As String
        Get
            Return _paramTC42
        End Get
    End Property

    Public ReadOnly Property Printer() As GPrinter
        Get
            Return _printer
        End Get
    End Property

#End Region

#Region "Management of the reader"

    Public Sub AddNew()
        _readers.Add(Me)
    End Sub

    Public Sub Delete()
        ' The support view is purged first, while the reader is still in the list and its
        ' ReaderCode still gives its position.
        GDSupportView.PurgeReader(Me)
        _readers.Remove(Me)
    End Sub

    ''' <summary>
    ''' The driver and the list position are not copied, so the reader keeps its code. The
    ''' result is always True.
    ''' </summary>
    Public Function Update(ByVal newParams As GReader) As Boolean
        With newParams
            _readerType = ._readerType
            _paramTC42 = ._paramTC42
            _printer = ._printer
            TimeOut = .TimeOut
            Swalling = .Swalling
        End With
        Return True
    End Function

#End Region

#Region "GDriver"

    Public Sub DisposeDriver()
        If ReaderDriver IsNot Nothing Then
            ReaderDriver.Dispose()
            ' The reference is cleared, so a second call does nothing.
            ReaderDriver = Nothing
        End If
    End Sub

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        Return ReaderName
    End Function

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If (TypeOf obj Is GReader) Then
            Return Equals(DirectCast(obj, GReader))
        Else
            Return False
        End If

    End Function

    Public Overloads Function Equals(ByVal value As GReader) As Boolean
        ' Equality is by reference, not by field values.
        Return Me Is value

    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The hash is the list position. It changes when readers before this one are added or
        ' removed, and it is 0 while the reader is outside the list.
        Return ReaderCode
    End Function

#End Region

#Region "Public methods Shared"

    Friend Shared Sub Reset()
        'Init a new collection to remove all previous Readers
        _readers = New List(Of GReader)

    End Sub

    ''' <summary>
    ''' Load all Readers
    ''' </summary>
    ''' <param name="Config">Pointer to Configuration file</param>
    ''' <remarks></remarks>
    Friend Shared Sub LoadAllReaders(ByVal Config As GConfig)

        ' Reset all readers
        Reset()

        'Read and Load the number of configured Readers
        Dim NumberOfReader As Short
        ' If the key is missing, the count defaults to 0 and no reader is loaded.
        Config.ReadInteger("Device", "NumberOfReader", 0, NumberOfReader)

        'Browse the number of configured readers to load them
        For i As Short = 1 To NumberOfReader
            ' A skipped section does not keep a slot. If Reader2 fails to load, Reader3 gets
            ' code 2.
            Dim r As GReader = LoadReader(Config, i)
            If r IsNot Nothing Then
                _readers.Add(r)
            End If
        Next

    End Sub

    Private Shared Function LoadReader(ByVal Config As GConfig, ByVal ReaderCode As Short) As GReader
        Dim pReader As New GReader
        Dim sReader As String = "Reader" & ReaderCode

        Dim ReaderTypeCode As Short
        Config.ReadInteger(sReader, "Type", 0, ReaderTypeCode)

        ' Get functional description
        Dim ReaderType As GReaderType = GReaderType.GetKnownReaderType(CType(ReaderTypeCode, GDeclaration.EReaderType))

        ' Unknown reader type exit here
        If ReaderType Is Nothing Then
            ' This also happens when GReaderType.Init has not run, because the type list is
            ' then empty and no lookup finds a match.
            Return Nothing
        End If

        '** Parameters STRING *********************************************

        Dim param As String = ""
        Config.ReadString(sReader, "Param", "", param, False)

        ' Init reader according to his type
        Select Case ReaderType.Code

            Case GDeclaration.EReaderType.ERDBarCode
                pReader.SetReaderBarCode()

            Case GDeclaration.EReaderType.ERDTC42
                pReader.SetReaderTC42(param)

            Case GDeclaration.EReaderType.ERDPrinter
                ' Parse the param
                Dim PrinterLocalCode As Integer
                Try

                    ' The value after the first comma must be an integer, for example
                    ' "Printer,2" gives 2. A missing comma or a non-numeric value throws, and
                    ' the reader is skipped.
                    PrinterLocalCode = Integer.Parse(param.Split(CChar(","))(1))
                Catch
                    Return Nothing
                End Try
                'Find Printer object
                Dim printer As GPrinter = GPrinter.GetPrinter(PrinterLocalCode)
                If printer Is Nothing Then
                    ' The printer must already be loaded before readers are loaded, or the
                    ' lookup finds nothing and the reader is skipped.
                    Return Nothing
                End If

                'Set reader with printer device
                pReader.SetReaderPrinter(printer)

        End Select

        ' Get TimeOut for reader
        Config.ReadInteger(sReader, "TimeOut", CType(10, Short), pReader.TimeOut)

        ' Get swalling for reader
        Config.ReadInteger(sReader, "Swalling", 0, ReaderTypeCode)
        ' The type code variable is reused here because the type is already decided. Only the
        ' value 1 turns swallowing on. Any other number, including 2, leaves it off.
        pReader.Swalling = (ReaderTypeCode = 1)

        ' Return OK
        Return pReader
    End Function

    ''' <summary>
    ''' Returns all loaded readers
    ''' </summary>
    ''' <returns>an array of all loaded readers</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllReaders() As GReader()
        ' The array is a copy, so changing it does not change the shared list.
        Return _readers.ToArray
    End Function

    ''' <summary>
    ''' Returns the reader with the associated Code
    ''' </summary>
    ''' <param name="readercode">Code (ReaderCode) of the reader to search for</param>
    ''' <returns>Reader if found, Nothing if not loaded</returns>
    ''' <remarks></remarks>
    Public Shared Function GetReader(ByVal readercode As Integer) As GReader
        ' Codes are 1-based. Code 1 is index 0, and code 0 or a code above the count returns
        ' Nothing.
        readercode -= 1
        If readercode < 0 Or readercode >= _readers.Count Then
            Return Nothing
        Else
            Return _readers(readercode)
        End If
    End Function

    Public Shared Function GetFirstReaderWithPrinter(ByVal printer As GPrinter) As GReader
        For Each reader As GReader In _readers
            ' Printers are matched with GPrinter.Equals here. PurgePrinter only matches the
            ' same printer instance.
            If reader.ReaderType.Code = GDeclaration.EReaderType.ERDPrinter AndAlso reader.Printer.Equals(printer) Then
                Return reader
            End If
        Next

        Return Nothing
    End Function

    Public Shared Sub PurgePrinter(ByVal printer As GPrinter)

        ' A snapshot is iterated because Delete removes the reader from _readers. Looping over
        ' the list itself would throw once it changes.
        For Each reader As GReader In _readers.ToArray
            If reader.ReaderType.Code = GDeclaration.EReaderType.ERDPrinter AndAlso reader.Printer Is printer Then
                reader.Delete()
            End If
        Next
    End Sub

#End Region

End Class
