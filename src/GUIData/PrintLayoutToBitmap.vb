' Renders a layout's text, barcode and picture fields into an off-screen bitmap and shows it in a
' PictureBox. The constructor fixes the page size in millimetres and a pixels-per-millimetre
' density, then allocates the bitmap once; each Refresh clears it and redraws it from the field
' arrays it was given. Positions pass through MakePointInMillimeters and are then multiplied by
' the density. The finished page is resampled to screen size and swapped into the box.
Option Explicit On
Option Strict On

Imports GData
Imports System.Drawing
Imports GDevice
Imports System.Drawing.Printing
Imports SelraLia
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.Compatibility

Public Class PrintLayoutToBitmap
	Private _pic As PictureBox
    Private _width As Integer
    Private _height As Integer
    Private _textFields() As GData.GTextField
	Private _pictureFields() As GData.GPictureField
    Private _barcodeFields() As GData.GBarCodeField
    Private _isWindowsPrinter As Boolean

    ''' <summary>
    ''' Every millimetre coordinate and size is multiplied by this value when it is drawn.
    ''' </summary>
    Private bitmapPPM As Double 'pixel per mm
    Private bmp As Bitmap

    Public Sub New(ByVal pic As PictureBox, ByVal printerType As GDevice.GDeclaration.EPrinterType, ByVal size As Size, ByVal textFields() As GData.GTextField, ByVal pictureFields() As GData.GPictureField, ByVal barcodeFields() As GData.GBarCodeField)
        _pic = pic
        _width = size.Width
        _height = size.Height
        _textFields = textFields
        _pictureFields = pictureFields
        _barcodeFields = barcodeFields

        ' The listed card printers always get 54 × 86 mm, whatever size was passed. For the other
        ' printers, a non-positive width or height falls back to a default. Only the receipt
        ' printer is marked as a Windows printer, which keeps coordinates unrotated.
        Select Case printerType
            Case GDevice.GDeclaration.EPrinterType.EPRTPrintPlus2M, GDevice.GDeclaration.EPrinterType.EPRTPrintPlus2MFF, GDevice.GDeclaration.EPrinterType.EPRTPrintPlus2MS, GDevice.GDeclaration.EPrinterType.EPRTTPF85, GDevice.GDeclaration.EPrinterType.EPRTTPF70, GDevice.GDeclaration.EPrinterType.EPRTCognitiveFKP3Support, GDevice.GDeclaration.EPrinterType.EPRTCognitiveFKP5Support
                _width = 54
                _height = 86
            Case GDevice.GDeclaration.EPrinterType.EPRTReceiptPrinter
                _isWindowsPrinter = True
                If _width <= 0 Then _width = 80
                If _height <= 0 Then _height = 120
            Case Else
                If _width <= 0 Then _width = 54
                If _height <= 0 Then _height = 86
        End Select

        Dim knownPrinterType As GPrinterType = GPrinterType.GetKnownPrinterType(printerType)
        ' Uses the printer's own density when it is known and positive, and 8 otherwise. For
        ' example, 54 × 86 mm at 8 gives a 432 × 688 pixel page.
        If knownPrinterType IsNot Nothing AndAlso knownPrinterType.ppm > 0 Then
            bitmapPPM = knownPrinterType.ppm
        Else
            bitmapPPM = 8
        End If

        bmp = New Bitmap(CInt(_width * bitmapPPM), CInt(_height * bitmapPPM))
    End Sub

    Public Sub Refresh()
		' Text and barcodes are drawn through the raw device context, which must be released
		' before pictures and frames are drawn with the Graphics, because a Graphics cannot draw
		' while its handle is out. Frames come last so they sit on top.
		Dim g As Graphics = Graphics.FromImage(bmp)

		g.Clear(Color.White)

		Dim pc As New PrintContext(0, 0, CSng(bitmapPPM))
		Dim hDC As IntPtr = g.GetHdc()

		For Each f As GTextField In _textFields

			EditTextField(f, pc, hDC)

		Next

		For Each f As GBarCodeField In _barcodeFields

			EditBarcodeField(f, pc, hDC)

		Next

		g.ReleaseHdc()

		For Each f As GPictureField In _pictureFields

			EditPictureField(f, g)

		Next

		For Each f As GTextField In _textFields

			DrawTextFrame(f, g)

		Next

		g.Dispose()

		' 3.7795275590551185 is 96 / 25.4, the pixels per millimetre at 96 DPI, so a 54 mm width
		' shows as 204 pixels.
		Dim bmp2 As Bitmap = New Bitmap(CInt(_width * 3.7795275590551185), CInt(_height * 3.7795275590551185))
		Dim g2 As Graphics = Graphics.FromImage(bmp2)
		g2.InterpolationMode = InterpolationMode.HighQualityBicubic
		g2.DrawImage(bmp, 0, 0, bmp2.Width, bmp2.Height)
		g2.Dispose()

		' The previous image is disposed only after the box holds the new one, so the control
		' never paints a disposed bitmap.
		Dim oldBmp As Image = _pic.Image
		_pic.Image = bmp2
		_pic.Refresh()
		If oldBmp IsNot Nothing Then oldBmp.Dispose()

	End Sub

	Private Sub EditTextField(ByVal f As GData.GTextField, ByVal pc As PrintContext, ByVal hDC As IntPtr)

		Dim st As String = f.Info.Value

		' An empty value draws nothing, and a lone # prints as a single space.
		If st = "" Then Exit Sub


		If st = "#" Then
			st = " "
		End If


		If f.InfoCode <> GData.GDeclaration.EInfoCode.EICNone Then

			' A FirstChar of 0 is set to 1 on the field itself, because Mid counts from 1. For
			' example, "ABCDEFG" with FirstChar 3 and NumberOfChar 2 gives "CD", and NumberOfChar
			' 0 keeps the rest of the string.
			If f.FirstChar = 0 Then
				f.FirstChar = 1
			End If

			If f.NumberOfChar <> 0 Then
				st = Mid(st, CInt(f.FirstChar), CInt(f.NumberOfChar))
			Else
				st = Mid(st, CInt(f.FirstChar), Len(st))
			End If
		End If

		Select Case f.ULCase
			Case GData.GDeclaration.EFieldULCase.EFULCUpper
				st = UCase(st)
			Case GData.GDeclaration.EFieldULCase.EFULCLower
				st = LCase(st)
			Case GData.GDeclaration.EFieldULCase.EFULFirstUpper
				' Lowercases the text and then capitalises its first letter, so "pARIS" becomes
				' "Paris"; a single character is only uppercased.
				If Len(st) > 1 Then
					st = VB6.Format(st, "<")
					st = UCase(Left(st, 1)) & Mid(st, 2)
				Else
					st = VB6.Format(st, ">")
				End If
			Case GData.GDeclaration.EFieldULCase.EFULCNone
		End Select

		Dim param As New PrintTextParam()
		param.Alignment = f.Alignment
		param.LineAlignment = f.LineAlignment
		param.FontHeight = CSng(f.YDim)
		param.FontWidth = CSng(f.XDim)
		param.FontName = f.Font.Value
		param.Frame = New SizeF(CSng(f.FrameWidth), CSng(f.FrameHeight))
		param.Rotation = ConvertRotation(f.WritingDirection)
		param.Style = GDevice.GRField.ConvertFontStyle(CType(f.Style, GDevice.GDeclaration.EFieldStyle))
		' Bit 1 of Style selects white on black, and the same value also gives the converted font
		' style.
		param.WhiteOnBlack = ((f.Style And 1) <> 0)
		param.TextColor = f.TextColor
		param.BackColor = f.BackColor

		pc.PrintTextDirect(hDC, st, MakePointInMillimeters(f.XPos, f.YPos), param, _isWindowsPrinter)

	End Sub

	Private Sub EditBarcodeField(ByVal f As GBarCodeField, ByVal pc As PrintContext, ByVal hDC As IntPtr)

		Dim st As String = f.Info.Value

		If st = "" Then Exit Sub

		' Only the None and Custom formats are drawn. Style bit 1 passes the value as readable
		' text; otherwise Nothing is passed.
		If f.Format = GDevice.GDeclaration.EBarCodeFormat.EBCNone Or f.Format = GDevice.GDeclaration.EBarCodeFormat.EBCCustom Then
			Dim text As String = Nothing

			If (CInt(f.Style) And 1) = 1 Then
				text = st
			End If

			pc.PrintBarcodeDirect(hDC, MakePointInMillimeters(f.XPos, f.YPos), ConvertRotation(f.WritingDirection), CSng(f.YDim), 2.0F, text, st)
		End If

	End Sub

    Private Function MakePointInMillimeters(ByVal xpos As Double, ByVal ypos As Double) As PointF
        ' Windows printers use layout millimetres as they are; other printers turn the layout a
        ' quarter turn, so with a height of 86 a field at (10, 5) lands at (5, 76).
        If _isWindowsPrinter Then
            Return New PointF(CSng(xpos), CSng(ypos))
        Else
            Return New PointF(CSng(ypos), CSng(_height - xpos))
        End If
    End Function

	Private Function ConvertRotation(ByVal WritingDirection As GDevice.GDeclaration.EFieldWritingDirection) As Integer

		Select Case WritingDirection
			Case GDevice.GDeclaration.EFieldWritingDirection.EFWDBottomToTop
				Return 90
			Case GDevice.GDeclaration.EFieldWritingDirection.EFWDRightToLeft
				Return 180
			Case GDevice.GDeclaration.EFieldWritingDirection.EFWDTopToBottom
				Return 270
			Case Else
				Return 0
		End Select

	End Function

	Private Sub DrawTextFrame(ByVal field As GData.GTextField, ByVal gr As Graphics)

		If field.FrameHeight = 0 Or field.FrameWidth = 0 Then Exit Sub

		Dim p1 As PointF = MakePointInMillimeters(field.XPos, field.YPos)

		Dim w As Single = CSng(field.FrameWidth)
		Dim h As Single = CSng(field.FrameHeight)
		Dim rot As Integer

		Select Case field.WritingDirection
			Case GDevice.GDeclaration.EFieldWritingDirection.EFWDBottomToTop
				rot = 90
			Case GDevice.GDeclaration.EFieldWritingDirection.EFWDRightToLeft
				rot = 180
			Case GDevice.GDeclaration.EFieldWritingDirection.EFWDTopToBottom
				rot = 270
			Case Else
				rot = 0
		End Select

		' A quarter turn swaps the frame's sides. The mapped point is the frame's lower-left
		' corner, so it is moved up by h before scaling.
		If rot = 90 OrElse rot = 270 Then
			Dim w2 As Single = w
			w = h
			h = w2
		End If

		p1.Y = p1.Y - h

		gr.DrawRectangle(Pens.Red, CSng(p1.X * bitmapPPM), CSng(p1.Y * bitmapPPM), CSng(w * bitmapPPM), CSng(h * bitmapPPM))

	End Sub

	Private Sub EditPictureField(ByVal field As GData.GPictureField, ByVal gr As Graphics)

		Dim st As String = field.Path.Value

		' A name without a dot gets ".JPG" appended. The file is looked up in the PRINT\PHOTO
		' folder under the local path, and a missing file draws nothing.
		If st.IndexOf(".") < 0 Then st = st & ".JPG"
		st = IO.Path.Combine(GBasicGBGlobal_definst.GB.GLocalPath, "PRINT", "PHOTO", st)

		If IO.File.Exists(st) = False Then Exit Sub

		Dim w, h As Integer
		' If either zoom value is 0, the size falls back to 26 × 31 mm.
		If field.ZoomX <> 0 AndAlso field.ZoomY <> 0 Then
			w = field.ZoomX
			h = field.ZoomY
		Else
			w = 26
			h = 31
		End If

		' This local bmp hides the page bitmap field of the same name, so disposing it below
		' releases only the loaded photo. A rotation other than 90, 180 or 270 leaves the photo
		' unturned.
		Dim bmp As New Bitmap(st)
		Select Case field.Rotation
			Case 90
				bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
			Case 180
				bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
			Case 270
				bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
		End Select

		If field.Rotation = 90 OrElse field.Rotation = 270 Then
			Dim i As Integer = w
			w = h
			h = i
		End If

		Dim p As PointF = MakePointInMillimeters(field.XPos, field.YPos)
		p.Y = p.Y - h

		gr.DrawImage(bmp, CSng(p.X * bitmapPPM), CSng(p.Y * bitmapPPM), CSng(w * bitmapPPM), CSng(h * bitmapPPM))
		bmp.Dispose()

	End Sub

End Class
