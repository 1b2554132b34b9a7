' Pairs a support record from GData with an optional printer and printer source for display and
' editing. GetSupports builds one entry for each support of a company, keeping a stored device
' assignment only when its printer source fits the support's media kind. SaveSupports writes back
' only the entries that have a printer. Printer lists and source lists are always filtered by the
' support's media kind.
Imports GDevice

Public Class GSPrintSupport

    Private _Support As GData.GSupport
    Private _Printer As GDevice.GPrinter
    Private _PrinterSource As PrinterSource
    Private _DevPaper As GDevice.GDevPaper

    ''' <summary>
    ''' Leaves the support without a printer, so SaveSupports will skip it.
    ''' </summary>
    Public Sub New(ByVal support As GData.GSupport)
        _Support = support
        _Printer = Nothing
        _PrinterSource = Nothing
    End Sub

    Public Sub New(ByVal support As GData.GSupport, ByVal printer As GDevice.GPrinter)
        _Support = support
        _Printer = printer

        If (Not (printer Is Nothing)) Then
            ' Takes the first source for the media kind; index 0 assumes the printer type offers
            ' at least one such source.
            _PrinterSource = printer.PrinterType.GetAllPrinterSourcesForMediaKind(_Support.MediaKind)(0)
        Else
            _PrinterSource = Nothing
        End If

    End Sub

    Public Sub New(ByVal support As GData.GSupport, ByVal printer As GDevice.GPrinter, ByVal printerSource As PrinterSource)
        _Support = support
        _Printer = printer
        _PrinterSource = printerSource
    End Sub

    Public ReadOnly Property Support() As GData.GSupport
        Get
            Return _Support
        End Get
    End Property

    Public ReadOnly Property Printer() As GDevice.GPrinter
        Get
            Return _Printer
        End Get
    End Property

    Public ReadOnly Property PrinterSource() As PrinterSource
        Get
            Return _PrinterSource
        End Get
    End Property

    ''' <summary>
    ''' Keeps only printers whose type supports this media kind; the result is an empty array if
    ''' none do.
    ''' </summary>
    Public Function GetPrinterList() As GDevice.GPrinter()
        Dim list As New List(Of GPrinter)

        For Each item As GDevice.GPrinter In GDevice.GPrinter.GetAllPrinters()
            If item.PrinterType.IsMediaKindSupported(_Support.MediaKind) Then
                list.Add(item)
            End If
        Next

        Return list.ToArray()
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty array, when no printer is set, so callers must check before
    ''' looping.
    ''' </summary>
    Public Function GetPrinterSources() As PrinterSource()
        If _Printer Is Nothing Then
            Return Nothing
        Else
            Return _Printer.PrinterType.GetAllPrinterSourcesForMediaKind(_Support.MediaKind)
        End If
    End Function

    ''' <summary>
    ''' Shows the support's label, or an empty string when no support is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Not (_Support Is Nothing) Then
            Return _Support.Label.Value
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Each item's Code and Suffix are looked up through the data proxy, and items with no matching
    ''' support are skipped. A stored assignment whose source is not compatible with the support's
    ''' media kind is dropped, and the support appears with no printer instead.
    ''' </summary>
    Public Shared Function GetSupports(ByVal company As GData.GCompany, ByVal type As GDevice.GDeclaration.SupportTypeEnum) As List(Of GSPrintSupport)
        Dim printSupports As New List(Of GSPrintSupport)
        Dim itemList As GBasic.GItemList
        Dim dSupport As GDevice.GDSupport

        itemList = GData.GSupport.MakeItemList(company, True)
        For Each item As GBasic.GItem In itemList

            Dim gSupport As GData.GSupport
            gSupport = GData.GDataProxy.GetSupport(New GBasic.GCodeAndCompany(item.Code, item.Suffix))

            If gSupport Is Nothing Then Continue For

            dSupport = GDevice.GDSupport.Find(gSupport.CompanyCode.Value, gSupport.Code.Value, type)

            If Not (dSupport Is Nothing) AndAlso dSupport.PrinterSource.IsMediaKindCompatible(gSupport.MediaKind) Then
                printSupports.Add(New GSPrintSupport(gSupport, dSupport.Printer, dSupport.PrinterSource))
            Else
                printSupports.Add(New GSPrintSupport(gSupport))
            End If
        Next
        Return printSupports
    End Function

    ''' <summary>
    ''' Supports without a printer are left out of the array passed to SaveAll. The function returns
    ''' True no matter what SaveAll does.
    ''' </summary>
    Public Shared Function SaveSupports(ByVal supports As List(Of GSPrintSupport), ByVal type As GDevice.GDeclaration.SupportTypeEnum) As Boolean
        Dim dSupports As New List(Of GDSupport)

        For Each item As GSPrintSupport In supports
            If Not (item.Printer Is Nothing) Then
                dSupports.Add(New GDSupport(item.Support.CompanyCode.Value, item.Support.Code.Value, item.Printer, item.PrinterSource))
            End If
        Next

        GDevice.GDSupport.SaveAll(dSupports.ToArray(), type)

        Return True
    End Function

End Class
