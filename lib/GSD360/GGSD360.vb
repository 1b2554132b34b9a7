Imports System.Globalization

''' <summary>
''' Driver of the SD360 and SD370 coders (EPTSD360, EPTSD360_3, EPTSD370_TX_3), created by GPrinterFactory.CreatePrinterDriver.
''' The SD370 TX is the COx70 coder (017 gives it the COx70 firmware and sets it up as the 360-3), whose
''' commands 058's Cox70Tx sends: a barcode field is its barcode command, ESC "B ..." CR. The COx70 draws
''' 2/5 interleaved codes only, so a field of another format stays a line of digits.
''' </summary>
Public Class GGSD360
    Inherits GPortPrinterDriver

    ' 058's Cox70Tx: 300 dpi, positions mirrored against the ticket's 85.725 mm, heights in 1/12 mm.
    Private Const DotsPerMm As Single = 300.0F / 25.4F

    Public Sub New(ByVal Printer As GDevice.GPrinter)
        MyBase.New(Printer)
    End Sub

    Protected Overrides Function FieldLine(ByVal field As GDevice.GRField) As String
        If field.FieldType <> GDevice.GDeclaration.EFieldType.BarCode OrElse (field.Format <> GDevice.GDeclaration.EBarCodeFormat.Interleaved2Of5Check AndAlso field.Format <> GDevice.GDeclaration.EBarCodeFormat.EBCNone) Then
            Return MyBase.FieldLine(field)
        End If
        ' The field's direction as the COx70's (RightToLeft 0, TopToBottom 1, LeftToRight 2, BottomToTop 3).
        Dim rotation As Integer
        Select Case CType(field.WritingDirection, GDevice.GDeclaration.EFieldWritingDirection)
            Case GDevice.GDeclaration.EFieldWritingDirection.EFWDTopToBottom : rotation = 1
            Case GDevice.GDeclaration.EFieldWritingDirection.EFWDRightToLeft : rotation = 0
            Case GDevice.GDeclaration.EFieldWritingDirection.EFWDBottomToTop : rotation = 3
            Case Else : rotation = 2
        End Select
        ' The printer's row is the mirrored Y (moved by the bars' height when they run along it), its column the X.
        Dim row As Single = (85.725F - field.Location.Y - Printer.dy) * DotsPerMm
        If rotation = 1 Then row -= field.YDim * DotsPerMm
        If rotation = 3 Then row += field.YDim * DotsPerMm
        Dim column As Single = (field.Location.X + Printer.dx) * DotsPerMm
        Return Chr(27) & String.Format(CultureInfo.InvariantCulture, "B {0} {1} {2} 1 0 2 {3} 0 {4}", CInt(Math.Round(row)), CInt(Math.Round(column)), rotation, CInt(Math.Round(field.YDim * 12)), field.Info) & vbCr
    End Function
End Class
