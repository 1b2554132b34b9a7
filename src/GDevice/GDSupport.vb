' Keeps two shared lists, one of print supports and one of cancel supports, and each entry ties a
' company and support code to a printer and a paper source. LoadSupports appends entries read from
' config sections named CompanyN or CancelCompanyN. GetAll, Find and GetCompanies read the lists,
' while SaveAll, PurgePrinter and Reset replace or shrink them. Loading never clears a list, so
' Reset must run before a reload or the entries are duplicated.
Imports System.Collections.Specialized

Public Class GDSupport
    Private Shared _printSupports As New List(Of GDSupport)
    Private Shared _cancelSupports As New List(Of GDSupport)
    ''' <summary>
    ''' LoadSupports raises this flag when a CancelCompanyN section is missing. Nothing in the class
    ''' clears it except the property setter, so it also survives Reset.
    ''' </summary>
    Private Shared _cancelSupportsNeedToBeUpdated As Boolean

    Public Sub New(ByVal companyCode As String, ByVal supportCode As String, ByVal printer As GPrinter, ByVal printerSource As PrinterSource)
        _CompanyCode = companyCode
        _SupportCode = supportCode
        _Printer = printer
        _PrinterSource = printerSource
    End Sub

    Public Overrides Function ToString() As String
        Return SupportCode
    End Function

    ''' <summary>
    ''' Scans a snapshot of the chosen list and returns the first entry whose company and support
    ''' codes both match exactly, or Nothing.
    ''' </summary>
    Public Shared Function Find(ByVal CompanyCode As String, ByVal SupportCode As String, ByVal type As GDeclaration.SupportTypeEnum) As GDSupport
        For Each item In GetAll(type)
            If item.CompanyCode = CompanyCode And item.SupportCode = SupportCode Then Return item
        Next

        Return Nothing
    End Function

    Public Shared Property CancelSupportsNeedToBeUpdated As Boolean
        Set(value As Boolean)
            _cancelSupportsNeedToBeUpdated = value
        End Set
        Get
            Return _cancelSupportsNeedToBeUpdated
        End Get
    End Property

    Public Shared Sub Reset()
        _printSupports = New List(Of GDSupport)
        _cancelSupports = New List(Of GDSupport)
    End Sub

    ''' <summary>
    ''' Matches entries by LocalPrinterCode, not by object identity, so an entry that holds a
    ''' different GPrinter instance with the same code is removed too.
    ''' </summary>
    Public Shared Sub PurgePrinter(ByVal printer As GPrinter)
        Dim localPrntCode As Integer = printer.LocalPrinterCode

        ' Looping over a ToArray copy lets Remove run inside the loop without breaking the
        ' enumeration.
        For Each item In _printSupports.ToArray
            If item.Printer.LocalPrinterCode = localPrntCode Then _printSupports.Remove(item)
        Next

        For Each item In _cancelSupports.ToArray
            If item.Printer.LocalPrinterCode = localPrntCode Then _cancelSupports.Remove(item)
        Next
    End Sub

    Public Shared Sub SaveAll(ByVal supports As GDSupport(), ByVal type As GDeclaration.SupportTypeEnum)
        If type = GDeclaration.SupportTypeEnum.Cancel Then
            ' The new list copies the array's elements, so later changes to the caller's array do
            ' not affect the stored supports.
            _cancelSupports = New List(Of GDSupport)(supports)
        Else
            _printSupports = New List(Of GDSupport)(supports)
        End If
    End Sub

    Public Shared Function GetAll(ByVal type As GDeclaration.SupportTypeEnum) As GDSupport()
        If type = GDeclaration.SupportTypeEnum.Cancel Then
            Return _cancelSupports.ToArray
        Else
            Return _printSupports.ToArray
        End If
    End Function

    ''' <summary>
    ''' Returns each distinct company code once: the print-list codes first, in list order, and then
    ''' the codes found only in the cancel list. Contains is a case-sensitive exact match.
    ''' </summary>
    Friend Shared Function GetCompanies() As StringCollection
        Dim companies As New StringCollection

        For Each printerSupport In _printSupports
            If Not companies.Contains(printerSupport.CompanyCode) Then companies.Add(printerSupport.CompanyCode)
        Next

        For Each cancelSupport In _cancelSupports
            If Not companies.Contains(cancelSupport.CompanyCode) Then companies.Add(cancelSupport.CompanyCode)
        Next

        Return companies
    End Function

    ''' <summary>
    ''' Reads NumberOfCompany from [Device], where a default of 0 loads nothing. For each i from 1
    ''' to that number it reads section CompanyI, or CancelCompanyI when the type is Cancel.
    ''' </summary>
    Friend Shared Sub LoadSupports(ByVal config As GBasic.GConfig, type As GDeclaration.SupportTypeEnum)
        Dim SupportList() As String = Nothing
        Dim SubList() As String = Nothing
        Dim lNumList As Short
        Dim companyCode As String
        Dim supportCode As String
        Dim idx As Short
        Dim idxDotCode As Short
        Dim codePrinter As Integer
        Dim codeSource As Integer
        Dim NumberOfCompany As Short
        Dim SName As String
        Dim printerSupport As GDSupport
        Dim currentPrinter As GPrinter
        Dim currentSource As PrinterSource
        Dim sessionExisting As Boolean

        'Load [Device]
        config.ReadInteger("Device", "NumberOfCompany", CType(0, Short), NumberOfCompany)

        'Load companies
        For i As Integer = 1 To NumberOfCompany
            'Load [CompanyX]
            SName = CType(IIf(type = GDeclaration.SupportTypeEnum.Cancel, "CancelCompany", "Company"), String) + i.ToString
            sessionExisting = config.ReadSection(SName, lNumList, SupportList, SubList)

            If Not sessionExisting And type = GDeclaration.SupportTypeEnum.Cancel Then CancelSupportsNeedToBeUpdated = True

            If sessionExisting Then
                'Load [CompanyX] list
                For idx = 1 To lNumList - 1
                    ' Entry 0 of the section is not a support; its value is the company code for
                    ' every row, which is why the loop starts at 1.
                    companyCode = SubList(0)
                    supportCode = SupportList(idx)
                    'Load Printer.Source code
                    idxDotCode = CType(InStr(1, SubList(idx), ",", CompareMethod.Binary), Short)
                    If idxDotCode = 0 Then Continue For
                    codePrinter = CType(Mid(SubList(idx), 1, idxDotCode - 1), Integer)
                    codeSource = CType(Mid(SubList(idx), idxDotCode + 1), Integer)
                    currentPrinter = GPrinter.GetPrinter(codePrinter)
                    currentSource = PrinterSource.GetKnownPrinterSource(codeSource)

                    If currentPrinter IsNot Nothing AndAlso currentSource IsNot Nothing Then
                        'Add only if the printer is properly configured
                        printerSupport = New GDSupport(companyCode, supportCode, currentPrinter, currentSource)
                        If type = GDeclaration.SupportTypeEnum.Cancel Then
                            _cancelSupports.Add(printerSupport)
                        Else
                            _printSupports.Add(printerSupport)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Public ReadOnly Property CompanyCode As String
    Public ReadOnly Property SupportCode As String
    Public ReadOnly Property Printer() As GPrinter
    Public ReadOnly Property PrinterSource() As PrinterSource

    Public ReadOnly Property PrinterCode As Short
        Get
            Return Me.Printer.LocalPrinterCode
        End Get
    End Property

    Public ReadOnly Property PaperSource() As GDeclaration.EPaperSource
        Get
            ' A support with no source reports EPSNone instead of throwing.
            If Me.PrinterSource Is Nothing Then Return GDeclaration.EPaperSource.EPSNone
            Return Me.PrinterSource.Value
        End Get
    End Property

End Class
