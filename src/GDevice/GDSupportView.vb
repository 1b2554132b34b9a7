''' <summary>
''' Keeps one shared list in which each entry maps a company and support code to a reader and a
''' paper source. LoadViewSupports appends entries from sections ViewCompany1 to ViewCompanyN, with
''' N taken from NumberOfCompany in [Device]. It reads each row value as "reader,source" and skips
''' rows that have no comma or whose reader or source cannot be resolved. It never clears the list,
''' so Reset must come before a reload. AddNew appends the instance itself, SaveAll replaces the
''' list with a copy of the array, and PurgeReader drops the entries that hold that exact reader
''' object. Find returns the first entry that matches both codes, or Nothing.
''' </summary>
Public Class GDSupportView
    Private Shared _viewSupports As New List(Of GDSupportView)

    Public ReadOnly Property CompanyCode() As String
    Public ReadOnly Property SupportCode() As String
    Public ReadOnly Property Reader() As GReader
    Public ReadOnly Property ReaderSource() As PrinterSource
    Public NumberOfViewCompany As Short

    Public ReadOnly Property ReaderCode() As Short
        Get
            Return Reader.ReaderCode
        End Get
    End Property

    Public ReadOnly Property PaperSource() As GDeclaration.EPaperSource
        Get
            If Me.ReaderSource Is Nothing Then Return GDeclaration.EPaperSource.EPSNone
            Return Me.ReaderSource.Value
        End Get
    End Property

    Public Sub New(ByVal companyCode As String, ByVal supportCode As String, ByVal reader As GReader, ByVal readerSource As PrinterSource)
        _CompanyCode = companyCode
        _SupportCode = supportCode
        _Reader = reader
        _ReaderSource = readerSource
    End Sub

    Public Overrides Function ToString() As String
        Return SupportCode
    End Function

    Public Sub AddNew()
        _viewSupports.Add(Me)
    End Sub

    Public Shared Sub SaveAll(ByVal supports As GDSupportView())
        _viewSupports = New List(Of GDSupportView)(supports)
    End Sub

    Public Shared Function GetAll() As GDSupportView()
        Return _viewSupports.ToArray()
    End Function

    Public Shared Sub Reset()
        _viewSupports = New List(Of GDSupportView)
    End Sub

    Public Shared Sub PurgeReader(ByVal reader As GReader)
        For Each item In _viewSupports.ToArray()
            If item.Reader Is reader Then _viewSupports.Remove(item)
        Next
    End Sub

    Public Shared Function Find(ByVal CompanyCode As String, ByVal SupportCode As String) As GDSupportView
        For Each item In _viewSupports
            If item.CompanyCode = CompanyCode And item.SupportCode = SupportCode Then
                Return item
            End If
        Next

        Return Nothing
    End Function

    Friend Shared Sub LoadViewSupports(ByVal config As GBasic.GConfig)
        Dim SupportList() As String = Nothing
        Dim SubList() As String = Nothing
        Dim lNumList As Short
        Dim companyCode As String
        Dim supportCode As String
        Dim idx As Short
        Dim idxDotCode As Short
        Dim codeReader As Integer
        Dim codeSource As Integer
        Dim NumberOfCompany As Short
        Dim SName As String
        Dim ReaderSupport As GDSupportView
        Dim currentReader As GReader
        Dim currentSource As PrinterSource

        'Load [Device]
        config.ReadInteger("Device", "NumberOfCompany", CType(0, Short), NumberOfCompany)

        'Load companies
        For i As Integer = 1 To NumberOfCompany
            'Load [CompanyX]
            SName = "ViewCompany" + i.ToString
            If config.ReadSection(SName, lNumList, SupportList, SubList) Then
                'Load [CompanyX] list
                For idx = 1 To lNumList - 1
                    companyCode = SubList(0)
                    supportCode = SupportList(idx)
                    'Load Reader.Source code
                    idxDotCode = CType(InStr(1, SubList(idx), ",", CompareMethod.Binary), Short)
                    If idxDotCode = 0 Then Continue For
                    codeReader = CType(Mid(SubList(idx), 1, idxDotCode - 1), Integer)
                    codeSource = CType(Mid(SubList(idx), idxDotCode + 1), Integer)
                    currentReader = GReader.GetReader(codeReader)
                    currentSource = PrinterSource.GetKnownPrinterSource(codeSource)

                    If currentReader IsNot Nothing AndAlso currentSource IsNot Nothing Then
                        'Add only if the reader is properly configured
                        ReaderSupport = New GDSupportView(companyCode, supportCode, currentReader, currentSource)
                        _viewSupports.Add(ReaderSupport)
                    End If
                Next
            End If
        Next
    End Sub
End Class
