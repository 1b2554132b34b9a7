Imports System.Collections.Generic
Imports System.IO
Imports System.Text

''' <summary>
''' Driver of the Epson TM88 receipt printer (EPTEpsonTM88), created by
''' GPrinterFactory.CreatePrinterDriver. Each ticket is an ESC/POS job: reset, the fields' lines
''' (a barcode field as the printer's barcode in the field's format), a feed and a partial cut.
''' </summary>
Public Class GGDrvTM88
    Inherits GPortPrinterDriver

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub

    Protected Overrides Function Render(ByVal Request As GDevice.GRequest) As Byte()
        Dim text As Encoding = Encoding.GetEncoding(437)
        Using job As New MemoryStream()
            job.Write(New Byte() {27, 64}, 0, 2)
            Dim field As GDevice.GRField = Nothing
            Dim found As Boolean = Request.FindFirstField(field)
            Do While found
                Dim line As Byte() = If(field.FieldType = GDevice.GDeclaration.EFieldType.BarCode, BarCode(field), text.GetBytes(field.Info & vbLf))
                job.Write(line, 0, line.Length)
                found = Request.FindNextField(field)
            Loop
            job.Write(New Byte() {27, 100, 3, 29, 86, 1}, 0, 6)
            Return job.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' GS h (height: the field's YDim in mm at 180 dpi), GS H (the digits below the bars when style
    ''' bit 1 is set), GS k in the symbology of the field's format, then a line feed.
    ''' </summary>
    Private Shared Function BarCode(ByVal field As GDevice.GRField) As Byte()
        Dim symbology As Byte
        Dim data As String = field.Info
        Select Case CType(field.Format, GDevice.GDeclaration.EBarCodeFormat)
            Case GDevice.GDeclaration.EBarCodeFormat.UPCA : symbology = 65
            Case GDevice.GDeclaration.EBarCodeFormat.UPCE : symbology = 66
            Case GDevice.GDeclaration.EBarCodeFormat.EAN13 : symbology = 67
            Case GDevice.GDeclaration.EBarCodeFormat.EAN8 : symbology = 68
            Case GDevice.GDeclaration.EBarCodeFormat.Code39 : symbology = 69
            Case GDevice.GDeclaration.EBarCodeFormat.Code128
                symbology = 73
                data = "{B" & data
            Case GDevice.GDeclaration.EBarCodeFormat.EAN128
                symbology = 73
                data = "{B{1" & data
            Case Else ' the 2 of 5 codes
                symbology = 70
        End Select
        Dim height As Integer = Math.Max(1, Math.Min(255, CInt(field.YDim * 180 / 25.4)))
        Dim bytes As New List(Of Byte) From {29, 104, CByte(height), 29, 72, CByte(If((field.Style And 1) <> 0, 2, 0)), 29, 107, symbology, CByte(data.Length)}
        bytes.AddRange(Encoding.ASCII.GetBytes(data))
        bytes.Add(10)
        Return bytes.ToArray()
    End Function
End Class
