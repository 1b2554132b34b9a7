Imports GBasic

''' <summary>
''' Define a printer (name/type/paper(s)/parameters)
''' </summary>
Public Class GPrinter
    ''' <summary>
    ''' Defines if the printer is local or distant.
    ''' </summary>
    ''' <remarks>
    ''' A local printer is connected to the PC (COM, file, FTP...).
    ''' A distant printer is connected to another device (through RD Server, for example).
    ''' </remarks>
    Public IsLocal As Boolean = True

    ''' <summary>
    ''' Distant printer code. 
    ''' </summary>
    ''' <remarks>
    ''' A distant printer is identified by a "Distant printer code".
    ''' If the printer is local, DistantPrinterCode is the printer number.
    ''' </remarks>
    Public DistantPrinterCode As Short

    ''' <summary>
    ''' Define the connection used by this printer (i.e. COM1, FILE, FTP ...).
    ''' </summary>
    Public Connection As String

    ''' <summary>
    ''' Printer type
    ''' </summary>
    Public Property PrinterType As GDevice.GPrinterType

    Public ReadOnly Property PrinterTypeCode As GDeclaration.EPrinterType
        Get
            Return _PrinterType.Code
        End Get
    End Property

    ''' <summary>
    ''' This is the 1-based position in the shared list, so the third printer gives 3. A printer
    ''' that is not in the list gives 0, and deleting an earlier printer shifts the codes of all
    ''' later ones.
    ''' </summary>
    Public ReadOnly Property LocalPrinterCode As Short
        Get
            Return CShort(_printers.IndexOf(Me) + 1)
        End Get
    End Property

    Public ReadOnly Property TimeOut As Short
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property Retry As Short
        Get
            Return 3
        End Get
    End Property

    ''' <summary>
    ''' Papers of the printer.
    ''' </summary>
    Public Papers As New GDevice.GCollectionGDevPaper()

    ''' <summary>
    ''' Optional parameters.
    ''' </summary>
    Public Param As String = ""

    ''' <summary>
    ''' Human-readable printer name.
    ''' </summary>
    ''' <remarks>
    ''' It helps the user to locate a printer without knowing what all printer codes mean.
    ''' </remarks>
    Public PrinterName As String = ""

    Public dx As Short, dy As Short, cut As Short

    ''' <summary>
    ''' Papers is replaced with a new collection, not cleared. The key is the company code plus the
    ''' trimmed paper source code, the same as in LoadPrinter.
    ''' </summary>
    Public Sub Update(newParams As GPrinter)
        IsLocal = newParams.IsLocal
        DistantPrinterCode = newParams.DistantPrinterCode
        Connection = newParams.Connection
        PrinterType = newParams.PrinterType
        Param = newParams.Param
        PrinterName = newParams.PrinterName
        dx = newParams.dx
        dy = newParams.dy
        cut = newParams.cut

        ' Update the paper source.
        Papers = New GCollectionGDevPaper()
        Dim Cpt = newParams.Papers.Count
        ' The paper collection is indexed from 1 to Count.
        For i = 1 To Cpt
            Papers.Add(newParams.Papers(i), newParams.Papers(i).CompanyCode.Value & Trim(newParams.Papers(i).PaperSourceCode))
        Next
    End Sub

    ''' <summary>
    ''' The purges run while the printer is still in the list, so its LocalPrinterCode is still
    ''' valid during them. Removing it last renumbers the later printers.
    ''' </summary>
    Public Sub Delete()
        GReader.PurgePrinter(Me)
        GDSupport.PurgePrinter(Me)
        _printers.Remove(Me)
    End Sub

    ''' <summary>
    ''' There is no duplicate check, so calling this twice adds the printer twice.
    ''' </summary>
    Public Sub AddNew()
        _printers.Add(Me)
    End Sub

    Public Sub New()
    End Sub

#Region "Static"
    Private Shared _printers As New List(Of GPrinter)

    Public Shared Function GetAllPrinters() As GPrinter()
        Return _printers.ToArray
    End Function

    ''' <summary>
    ''' Return the Printer identified by its printercode (as declared in ini files).
    ''' </summary>
    ''' <param name="printercode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPrinter(printercode As Integer) As GPrinter
        ' Convert an ini printercode into an array index
        printercode -= 1

        ' Printer code 1 maps to index 0. Codes outside 1..Count return Nothing.
        If printercode < 0 Or printercode >= _printers.Count Then
            ' Error
            GetPrinter = Nothing
            Exit Function
        End If
        GetPrinter = _printers(printercode)
    End Function

    ''' <summary>
    ''' Return the printer name.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return PrinterName
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj IsNot GPrinter Then
            Equals = False
            Exit Function
        End If

        Return Equals(CType(obj, GPrinter))
    End Function

    ''' <summary>
    ''' Equality is reference identity, so two printers with identical settings are still different.
    ''' </summary>
    Public Overloads Function Equals(value As GPrinter) As Boolean
        If Me Is value Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The hash follows list position, so it changes when printers are added or deleted. Do not
    ''' keep printers in hashed collections across such changes.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return LocalPrinterCode()
    End Function

    ''' <summary>
    ''' True when at least one printer is configured; printerMode gets "LOCAL" when every printer
    ''' is local and "DISTANT" otherwise (empty when there is none).
    ''' </summary>
    Public Shared Function FindPrinter(ByRef printerMode As String) As Boolean
        printerMode = ""
        If _printers.Count = 0 Then Return False
        printerMode = If(_printers.TrueForAll(Function(p) p.IsLocal), "LOCAL", "DISTANT")
        Return True
    End Function

    Friend Shared Sub Reset()
        _printers = New List(Of GPrinter)
    End Sub

    ''' <summary>
    ''' This replaces the whole list, so printers added with AddNew are dropped.
    ''' </summary>
    Friend Shared Sub LoadPrinters(Config As GConfig)
        ' Load all known printer from the ini file.
        _printers = GetAllPrintersFromConfig(Config)
    End Sub

    Friend Shared Function GetAllPrintersFromConfig(Config As GConfig) As List(Of GPrinter)
        Dim result As New List(Of GPrinter)
        Dim printerCount As Short

        ' A missing entry reads as 0, which gives an empty list. Printers with an unknown type are
        ' skipped. After a skipped section, list positions no longer match section numbers: if
        ' Printer2 is skipped, Printer3 gets LocalPrinterCode 2.
        Config.ReadInteger("Device", "NumberOfPrinter", 0, printerCount)
        For i As Short = 1 To printerCount
            Dim printer = LoadPrinter(Config, i)
            If printer IsNot Nothing Then
                result.Add(printer)
            End If
        Next

        Return result
    End Function

    Private Shared Function LoadPrinter(Config As GConfig, printerNumber As Short) As GPrinter
        Dim iValue As Short
        Dim s As String = ""
        Dim GBString As New GBasic.GBString()
        Dim GBString2 As New GBasic.GBString()

        ' Load the printer definition from the ini file.
        Dim Printer As New GPrinter
        Dim printerSection = "Printer" & printerNumber

        Config.ReadString(printerSection, "Connection", UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, s)
        Printer.Connection = s

        ' A missing Connection entry defaults to the local path, which makes the printer local.
        ' The comparison ignores case.
        Printer.IsLocal = Printer.Connection.Equals(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, StringComparison.OrdinalIgnoreCase)
        If Printer.IsLocal Then
            ' By convention for local printer, only DistantPrinterCode and printerNumber are the same.
            Printer.DistantPrinterCode = printerNumber
        Else
            ' The default is the field's current value, which is 0 for a new printer.
            Config.ReadInteger(printerSection, "Printer", Printer.DistantPrinterCode, iValue)
            Printer.DistantPrinterCode = iValue
        End If

        Config.ReadInteger(printerSection, "Type", 0, iValue)
        Printer.PrinterType = GPrinterType.GetKnownPrinterType(CType(iValue, GDeclaration.EPrinterType))
        If Printer.PrinterType Is Nothing Then
            GGlobal.GDevI.Error.InitWithString("Unknown PrinterType", GBasic.GDeclaration.EErrorLevel.Fatal, "GPrinter", Reflection.MethodBase.GetCurrentMethod.ToString, iValue.ToString)
            Return Nothing
        End If

        Config.ReadString(printerSection, "Name", "", s)
        Printer.PrinterName = s

        Config.ReadString(printerSection, "Param", "", s)
        Printer.Param = s

        Config.ReadInteger(printerSection, "dx", 0, iValue)
        Printer.dx = iValue

        Config.ReadInteger(printerSection, "dy", 0, iValue)
        Printer.dy = iValue

        ' cut defaults to -1 when absent, while dx and dy default to 0.
        Config.ReadInteger(printerSection, "cut", -1, iValue)
        Printer.cut = iValue

        ' Load papers from the ini file.
        For Each paperSource In Printer.PrinterType.PrinterSources
            Dim printerSourceKey = "PaperSource_" & paperSource.ToSQL

            ' Does ini contain this PrinterSource ?
            If Not Config.ReadString(printerSection, printerSourceKey, "", s) Then
                Continue For
            End If

            ' Load all GDevPapers from the current PrinterSource.
            Dim pos As Integer
            Dim printerNumberpos As Integer
            Dim devPaperStr As String
            ' The value is a list of "company-paper" entries separated by commas. For example,
            ' "1-10, 2-20" gives company 1 with paper 10 and company 2 with paper 20. The loop
            ' ends after the last entry, which has no comma.
            Do
                pos = InStr(1, s, ",")

                If pos = 0 Then
                    devPaperStr = s
                Else
                    devPaperStr = Left(s, pos - 1)
                    s = Right(s, Len(s) - pos)
                End If

                ' Each entry must contain a hyphen. The split happens at the first hyphen.
                printerNumberpos = InStr(1, devPaperStr, "-")

                ' Create a GDevPaper
                Dim devPaper = New GDevPaper()
                devPaper.CompanyCode.Value = Trim(Left(devPaperStr, printerNumberpos - 1))
                devPaper.PaperCode.Value = Trim(Right(devPaperStr, Len(devPaperStr) - printerNumberpos))
                devPaper.PaperSourceCode = paperSource.Value

                ' Add the GDevPaper to Printer.
                Printer.Papers.Add(devPaper, devPaper.CompanyCode.Value & Trim(devPaper.PaperSourceCode))

            Loop While pos <> 0
        Next
        Return Printer
    End Function
#End Region

End Class
