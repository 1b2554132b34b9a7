' Pairs a GSupport record with the printer and printer source configured for it, and keeps two
' lazily built shared caches, one of print supports and one of cancel supports. LoadSupports fills
' each cache from GDevice.GDSupport entries, dropping those whose support record is not found or
' whose media kind the source cannot take. FindValidPrintSupport looks a support up in a cache by
' company code and code and records a small warning in GGlobal.GDI.Error when none matches.
' UpdateCancelSupports rewrites the device's print and cancel lists from supports referenced in
' the database, saves the device configuration and clears the caches so the next read reloads.
Imports GDevice.GDeclaration
Imports GBasic
Imports GSafe

Public Class GPrintSupport

    ''' <summary>
    ''' The support record, printer and printer source are fixed at construction; only DevPaper can
    ''' change afterwards.
    ''' </summary>
    Private _Support As GSupport
    Private _Printer As GDevice.GPrinter
    Private _PrinterSource As GDevice.PrinterSource
    Private _DevPaper As GDevice.GDevPaper

    ''' <summary>
    ''' Shared caches of resolved supports; Nothing means not yet loaded, and ResetCache returns
    ''' both to that state so the next read rebuilds them from device configuration.
    ''' </summary>
    Private Shared _printSupports As List(Of GPrintSupport)
    Private Shared _cancelSupports As List(Of GPrintSupport)


    Private Shared Function FindMsg(ByVal num As ELabel) As String
        Return GGlobal.MMessage.FindMessage(MyDomain, num)
    End Function


    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.GPrintSupport

    ''' <summary>
    ''' Values 0 to 2 in this order are message numbers under MyDomain, so reordering them changes
    ''' the text shown.
    ''' </summary>
    Private Enum ELabel
        errCheckDeviceAdapter
        errInvalidPrintSupport
        errInvalidCancelSupport
    End Enum


    Public Sub New(ByVal support As GSupport, ByVal printer As GDevice.GPrinter,
                   ByVal printerSource As GDevice.PrinterSource)
        _Support = support
        _Printer = printer
        _PrinterSource = printerSource
    End Sub

    Public ReadOnly Property Support As GSupport
        Get
            Return _Support
        End Get
    End Property

    Public ReadOnly Property Printer As GDevice.GPrinter
        Get
            Return _Printer
        End Get
    End Property

    Public ReadOnly Property PrinterSource As GDevice.PrinterSource
        Get
            Return _PrinterSource
        End Get
    End Property

    Public Property DevPaper As GDevice.GDevPaper
        Get
            Return _DevPaper
        End Get
        Set(value As GDevice.GDevPaper)
            _DevPaper = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _Support.Label.Value
    End Function


    Public Shared Sub ResetCache()
        _printSupports = Nothing
        _cancelSupports = Nothing
    End Sub

    ''' <summary>
    ''' Builds one wrapper per device entry of the given type whose support record is found and
    ''' whose printer source accepts its media kind; entries failing either test are skipped
    ''' silently. For example, three device entries, one with no support record and one with an
    ''' incompatible source, give a list of one.
    ''' </summary>
    Private Shared Function LoadSupports(ByVal type As GDevice.GDeclaration.SupportTypeEnum) As List(Of GPrintSupport)
        Dim supports As New List(Of GPrintSupport)

        For Each deviceSupport As GDevice.GDSupport In GDevice.GDSupport.GetAll(type)
            Dim support As GSupport = GDataProxy.GetSupport(New GCodeAndCompany(deviceSupport.SupportCode,
                                                                                deviceSupport.CompanyCode))
            If support IsNot Nothing Then
                If deviceSupport.PrinterSource.IsMediaKindCompatible(support.MediaKind) Then
                    Dim printsupport As New GPrintSupport(support, deviceSupport.Printer, deviceSupport.PrinterSource)
                    'UPGRADE_WARNING: L'objet Printer.Papers peut avoir une valeur Default. En savoir plus : "ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                    If deviceSupport.Printer.Papers IsNot Nothing AndAlso deviceSupport.Printer.Papers.Count > 0 Then
                        ' The paper lookup key is the support's company code joined directly to
                        ' the printer source value, and the lookup runs only when the printer
                        ' lists at least one paper; otherwise DevPaper stays unset.
                        GDeviceGDevGlobal_definst.GDev.FindPapers(support.CompanyCode.Value &
                                                                  deviceSupport.PrinterSource.Value,
                                                                  deviceSupport.Printer.Papers,
                                                                  printsupport.DevPaper)
                    End If
                    supports.Add(printsupport)
                End If
            End If
        Next

        Return supports
    End Function

    ''' <summary>
    ''' Loads on first use and returns a new array on each call, so callers cannot add to or remove
    ''' from the cached list.
    ''' </summary>
    Private Shared ReadOnly Property PrintSupports As GPrintSupport()
        Get
            If _printSupports Is Nothing Then
                _printSupports = LoadSupports(GDevice.GDeclaration.SupportTypeEnum.Print)
            End If
            Return _printSupports.ToArray()
        End Get
    End Property

    Private Shared ReadOnly Property CancelSupports As GPrintSupport()
        Get
            If _cancelSupports Is Nothing Then
                _cancelSupports = LoadSupports(GDevice.GDeclaration.SupportTypeEnum.Cancel)
            End If
            Return _cancelSupports.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Any type other than Print or Cancel gives Nothing, so the lookups below that loop over the
    ''' result need one of those two.
    ''' </summary>
    Public Shared Function GetSupports(ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport()
        Select Case type
            Case GDevice.GDeclaration.SupportTypeEnum.Print
                Return PrintSupports
            Case GDevice.GDeclaration.SupportTypeEnum.Cancel
                Return CancelSupports
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Resolves the code and company through GDataProxy first; when GetSupport returns Nothing it
    ''' records a small warning naming supportcc and returns Nothing without reading the cache.
    ''' </summary>
    Public Shared Function FindValidPrintSupport(ByVal supportcc As GCodeAndCompany,
                                                 ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport
        Dim support As GSupport = GDataProxy.GetSupport(supportcc)

        If support Is Nothing Then
            GGlobal.GDI.Error.InitWithString(BuildErrorMessageSupport(type),
                                             GBasic.GDeclaration.EErrorLevel.EHSmallWarning,
                                             "GPrintSupport",
                                             System.Reflection.MethodBase.GetCurrentMethod.Name,
                                             supportcc.ToString, "", 0, "")
            Return Nothing
        End If

        Return FindValidPrintSupport(support, type)
    End Function

    Public Shared Function FindValidPrintSupport(ByVal companyCode As String,
                                                 ByVal code As String,
                                                 ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport
        ' GCodeAndCompany takes the code before the company code, the reverse of this method's
        ' parameter order.
        Return FindValidPrintSupport(New GBasic.GCodeAndCompany(code, companyCode), type)
    End Function

    ''' <summary>
    ''' Returns the first cached entry whose company code and code both equal the support's; with no
    ''' match it records a small warning showing the label and code, e.g. "Label (C1)", and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function FindValidPrintSupport(ByVal support As GSupport,
                                                 ByVal type As GDevice.GDeclaration.SupportTypeEnum) As GPrintSupport

        For Each printSupport As GPrintSupport In GetSupports(type)
            If printSupport.Support.CompanyCode.Value = support.CompanyCode.Value AndAlso
               printSupport.Support.Code.Value = support.Code.Value Then
                Return printSupport
            End If
        Next

        GGlobal.GDI.Error.InitWithString(BuildErrorMessageSupport(type),
                                         GBasic.GDeclaration.EErrorLevel.EHSmallWarning,
                                         "GPrintSupport",
                                         System.Reflection.MethodBase.GetCurrentMethod.Name,
                                         support.Label.Value & " (" & support.Code.Value & ")", "", 0, "")
        Return Nothing
    End Function


    ''' <summary>
    ''' Print selects the print message and every other type the cancel message; the device-adapter
    ''' hint is appended after a space.
    ''' </summary>
    Private Shared Function BuildErrorMessageSupport(ByVal supporttype As GDevice.GDeclaration.SupportTypeEnum) As String
        Dim msg As ELabel
        If supporttype = GDevice.GDeclaration.SupportTypeEnum.Print Then
            msg = ELabel.errInvalidPrintSupport
        Else
            msg = ELabel.errInvalidCancelSupport
        End If

        Return FindMsg(msg) & " " & FindMsg(ELabel.errCheckDeviceAdapter)
    End Function


    ''' <summary>
    ''' Filters the cached supports of that type by Equals on the printer, keeping cache order; no
    ''' match gives an empty array.
    ''' </summary>
    Public Shared Function FindAllSupportsForPrinter(ByVal printer As GDevice.GPrinter,
                                                     ByVal type As GDevice.GDeclaration.SupportTypeEnum) _
        As GPrintSupport()
        Dim supports As New List(Of GPrintSupport)

        For Each support As GPrintSupport In GetSupports(type)
            If support.Printer.Equals(printer) Then
                supports.Add(support)
            End If
        Next

        Return supports.ToArray()
    End Function

    ''' <summary>
    ''' Rebuilds the device's print and cancel lists from supports in use in the database: a device
    ''' print support found in the cancel set is copied to the cancel list and dropped from the
    ''' print list if it is absent from the print set. E.g. A only in the cancel set moves to
    ''' cancel, B in both sets sits in both lists, C not in the cancel set stays print only. The
    ''' previous cancel list is replaced entirely.
    ''' </summary>
    Public Shared Sub UpdateCancelSupports()
        Dim listSupportsPrint As Dictionary(Of GCodeAndCompany, GCodeAndCompany) _
            = MakeListSupportsInUse("SELECT DISTINCT Support_CompanyCode AS CompanyCode, Support_Code AS Code FROM ParamTicket WHERE Support_Code IS NOT NULL UNION SELECT DISTINCT Support_CompanyCode, Support_Code FROM PriceGroupTicketSupport WHERE Support_Code IS NOT NULL AND TicketSupportType=" & 1)
        Dim listSupportsCancel As Dictionary(Of GCodeAndCompany, GCodeAndCompany) _
            = MakeListSupportsInUse("SELECT DISTINCT CSupport_CompanyCode AS CompanyCode, CSupport_Code AS Code FROM ParamTicket WHERE CSupport_Code IS NOT NULL UNION SELECT DISTINCT Support_CompanyCode, Support_Code FROM PriceGroupTicketSupport WHERE Support_Code IS NOT NULL AND TicketSupportType=" & 2)

        Dim devicesPrintSupports As New List(Of GDevice.GDSupport)(
            GDevice.GDSupport.GetAll(GDevice.GDeclaration.SupportTypeEnum.Print))
        Dim devicesCancelSupports As New List(Of GDevice.GDSupport)

        'Création liste supports annulation pour le device
        For Each deviceSupport As GDevice.GDSupport In devicesPrintSupports.ToArray()
            Dim idSupport As New GCodeAndCompany(deviceSupport.SupportCode, deviceSupport.CompanyCode)
            If listSupportsCancel.ContainsKey(idSupport) Then
                devicesCancelSupports.Add(deviceSupport)
                'Suppression du support d'impression si n'existe que en annulation
                If Not listSupportsPrint.ContainsKey(idSupport) Then
                    devicesPrintSupports.Remove(deviceSupport)
                End If
            End If
        Next

        ' Both lists are saved before GDev.Save, and ResetCache runs last so later reads load the
        ' new lists.
        GDevice.GDSupport.SaveAll(devicesPrintSupports.ToArray(), GDevice.GDeclaration.SupportTypeEnum.Print)
        GDevice.GDSupport.SaveAll(devicesCancelSupports.ToArray(), GDevice.GDeclaration.SupportTypeEnum.Cancel)
        GDeviceGDevGlobal_definst.GDev.Save()

        ResetCache()
    End Sub

    ''' <summary>
    ''' Returns the query's code-and-company pairs as a dictionary used as a set; a failed query
    ''' yields an empty set rather than an error.
    ''' </summary>
    Private Shared Function MakeListSupportsInUse(ByVal query As String) _
        As Dictionary(Of GCodeAndCompany, GCodeAndCompany)
        Dim columns As New Dictionary(Of GCodeAndCompany, GCodeAndCompany)
        Dim rs As System.Data.IDataReader = Nothing

        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, rs) Then
            Return columns
        End If

        ' Finally closes and disposes the reader even if reading a row throws.
        Try
        While rs.Read()

            Dim Code As String = Trim(rs("Code"))
            Dim CompanyCode As String = Trim(rs("CompanyCode"))
            Dim ccId As New GCodeAndCompany(Code, CompanyCode)
            ' Add throws on a repeated key; the UNION in each query removes identical rows.
            columns.Add(ccId, ccId)

        End While

        Finally
        rs.Close()
        rs.Dispose()
        End Try

        Return columns
    End Function
End Class
