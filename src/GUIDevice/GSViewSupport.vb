' Pairs each support with the reader and printer paper source used to read it, and gives a view
' the choices it can offer. GetViewSupports builds one pairing per support in the company's item
' list and restores any saved GDSupportView. SaveSupports deletes every stored printer-type
' reader, then stores one reader per printer and writes all pairings through
' GDSupportView.SaveAll. The constructor that takes only a reader picks a source by itself.
' GetReaderList and GetReaderSources filter devices against the support's media kind.
Imports GBasic
Imports GDevice
Imports GData

Friend Class GSViewSupport
  Private _Support As GSupport
  Private _Reader As GReader
  Private _ReaderSource As PrinterSource

  Public Sub New(ByVal support As GSupport, ByVal printer As GReader, ByVal printerSource As PrinterSource)
    _Support = support
    _Reader = printer
    _ReaderSource = printerSource
  End Sub

  Public Sub New(ByVal support As GSupport)
    _Support = support
    _Reader = Nothing
    _ReaderSource = Nothing
  End Sub

  ''' <summary>
  ''' If the reader is a printer with no source for the support's media kind, both reader and source
  ''' are cleared, so the support ends up unassigned. A non-printer reader gets PrinterSource.None
  ''' instead of Nothing, which separates "no source needed" from "no reader".
  ''' </summary>
  Public Sub New(ByVal support As GSupport, ByVal reader As GReader)
    _Support = support
    _Reader = reader

    If reader IsNot Nothing Then
      If reader.ReaderType.Code = GDevice.GDeclaration.EReaderType.ERDPrinter Then
        ' si en lector hay una impresora, se busca una fuente válida para el soporte
        Dim sources() As PrinterSource
        sources = reader.Printer.PrinterType.GetAllPrinterSourcesForMediaKind(_Support.MediaKind)
        If sources.Length = 0 Then
          _Reader = Nothing
          _ReaderSource = Nothing
        Else
          _ReaderSource = FindBestReaderSource(sources)
        End If

      Else
        ' en caso contrario, se pone fuente = Nada
        _ReaderSource = PrinterSource.None
      End If

    Else
      _ReaderSource = Nothing
    End If
  End Sub

  ' Busca la mejor fuente para leer el soporte
  Private Function FindBestReaderSource(ByVal sources() As PrinterSource) As PrinterSource
    If sources Is Nothing OrElse sources.Length = 0 Then
      Return Nothing
    End If

    ' busco primero la fuente de retiro (disminuyendo la posibilidad de colisiones)
    For Each source As PrinterSource In sources
      ' Sources are preferred in this order: withdrawal, then manual, then the first entry. For
      ' example, {Manual, Tray, WithDrawal} gives WithDrawal, {Tray, Manual} gives Manual, and
      ' {Tray} gives Tray.
      If source.Value = GDevice.GDeclaration.EPaperSource.WithDrawal Then
        Return source
      End If
    Next

    ' luego busco la manual
    For Each source As PrinterSource In sources
      If source.Value = GDevice.GDeclaration.EPaperSource.Manual Then
        Return source
      End If
    Next

    ' en caso de no haber encontrado manual ni retiro, retorno la primera que encuentre
    Return sources(0)
  End Function

  Public ReadOnly Property Support() As GSupport
    Get
      Return _Support
    End Get
  End Property

  Public ReadOnly Property Reader() As GReader
    Get
      Return _Reader
    End Get
  End Property

  Public ReadOnly Property ReaderSource() As PrinterSource
    Get
      Return _ReaderSource
    End Get
  End Property

  Public Function GetReaderList() As GReader()
    Dim readers As New List(Of GReader)
    For Each reader As GReader In GReader.GetAllReaders
      Select Case reader.ReaderType.Code
        Case GDevice.GDeclaration.EReaderType.SmartCard ' lector de tarjeta inteligente (V1.0)
          ' Smart card readers are kept unless the support has a media kind other than smart card,
          ' so a Nothing media kind keeps them. Barcode readers are kept only when the media kind
          ' is Nothing. Other stored reader types are never listed.
          If _Support.MediaKind IsNot Nothing AndAlso _Support.MediaKind.Value <> GDevice.GDeclaration.MediaKindEnum.SmartCard Then
            ' el soporte no lleva tarjeta inteligentes
            Continue For
          End If
          readers.Add(reader)
        Case GDevice.GDeclaration.EReaderType.ERDBarCode
          If _Support.MediaKind Is Nothing Then ' No lleva ni banda magnetica ni chip
            readers.Add(reader)
          End If
      End Select
    Next

    ' Printers are not taken from stored readers. Each qualifying printer is wrapped in a new,
    ' unsaved GReader, and SaveSupports later stores it or swaps it for an existing one.
    For Each printer As GPrinter In GPrinter.GetAllPrinters
      If printer.PrinterType.CanReadPermission And printer.PrinterType.IsMediaKindSupported(_Support.MediaKind) Then
        Dim reader As New GReader
        reader.SetReaderPrinter(printer)
        reader.TimeOut = reader.ReaderType.TimeOut
        readers.Add(reader)
      End If
    Next
    Return readers.ToArray
  End Function

  ''' <summary>
  ''' Returns Nothing when there is no reader and for barcode or smart card readers. For a printer,
  ''' it returns the sources matching the support's media kind, the same list the constructor
  ''' chooses from.
  ''' </summary>
  Public Function GetReaderSources() As PrinterSource()
    If _Reader Is Nothing Then
      Return Nothing
    End If

    Select Case Reader.ReaderType.Code
      Case GDevice.GDeclaration.EReaderType.ERDBarCode, GDevice.GDeclaration.EReaderType.SmartCard
        Return Nothing
      Case GDevice.GDeclaration.EReaderType.ERDPrinter
        Return _Reader.Printer.PrinterType.GetAllPrinterSourcesForMediaKind(_Support.MediaKind)
    End Select
    Return Nothing
  End Function

  Public Overrides Function ToString() As String
    Return Me._Support.Label.Value
  End Function

  Public Shared Function GetViewSupports(ByVal company As GCompany) As List(Of GSViewSupport)
    Dim supports As New List(Of GSViewSupport)
    For Each item As GItem In GSupport.MakeItemList(company, True)
      Dim support As GSupport = GDataProxy.GetSupport(New GCodeAndCompany(item.Code, item.Suffix))
      If support Is Nothing Then Continue For
      Dim supportView As GDSupportView = GDSupportView.Find(support.CompanyCode.Value, support.Code.Value)
      If supportView IsNot Nothing Then
        ' A saved view restores its reader and source as stored, without the source selection done
        ' by the reader-only constructor.
        supports.Add(New GSViewSupport(support, supportView.Reader, supportView.ReaderSource))
      Else
        supports.Add(New GSViewSupport(support))
      End If
    Next
    Return supports
  End Function

  Public Shared Function SaveSupports(ByVal supports As List(Of GSViewSupport)) As Boolean
    Dim views As New List(Of GDSupportView)

    ' Elimina todas las asociaciones a impresoras
    For Each reader As GReader In GReader.GetAllReaders
      If reader.ReaderType.Code = GDevice.GDeclaration.EReaderType.ERDPrinter Then
        reader.Delete()
      End If
    Next

    For Each support As GSViewSupport In supports
      If support.Reader Is Nothing Then
        ' nada para guardar
        Continue For
      End If
      Dim reader As GReader = support.Reader
      If reader.ReaderType.Code = GDevice.GDeclaration.EReaderType.ERDPrinter Then
        ' Looking the printer up before adding means supports that share one printer also share
        ' one stored reader, instead of adding a new one each time.
        Dim oldReader As GReader = GReader.GetFirstReaderWithPrinter(reader.Printer)
        If oldReader Is Nothing Then
          reader.AddNew()
        Else
          reader = oldReader
        End If
      End If

      views.Add(New GDSupportView(support.Support.CompanyCode.Value, support.Support.Code.Value, reader, support.ReaderSource))
    Next
    GDSupportView.SaveAll(views.ToArray)
    ' Returns True on every path that completes.
    Return True
  End Function

End Class
