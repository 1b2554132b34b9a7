' Describes one text field of a ticket layout and turns it into a PrintTextParam for drawing.
' Position is stored in the serialized Location point and size in FontWidth and FontHeight.
' XPos/YPos and XDim/YDim are XML-ignored Short views over that same storage, so setting either
' form changes one value. MakePrintTextParam combines the raw fields with FontStyle, derived from
' the Style bits, and TextRotation, derived from WritingDirection.
Imports SelraLia
Imports GDeclaration
Imports System.Drawing
Imports System.Xml.Serialization
Public Class GRField
    Public FieldType As EFieldType
    Public Info As String
    Public Style As Integer
    Public WritingDirection As Short
    Public Format As Integer
    Public Font As String
    Public BackColor As Integer
    Public TextColor As Integer
    Public AutoIncr As Short

    ''' <summary>
    ''' Short view of Location.X, left out of XML because Location is already serialized. The CType
    ''' conversion rounds half to even, so 12.5 reads back as 12 and 13.5 as 14.
    ''' </summary>
    <XmlIgnore>
    Public Property XPos As Short
        Get
            Return CType(Location.X, Short)
        End Get
        Set(ByVal Value As Short)
            Location.X = Value
        End Set
    End Property

    <XmlIgnore>
    Public Property YPos As Short
        Get
            Return CType(Location.Y, Short)
        End Get
        Set(ByVal Value As Short)
            Location.Y = Value
        End Set
    End Property

    Public Location As PointF

    ''' <summary>
    ''' Short view of FontWidth, rounded in the same way.
    ''' </summary>
    <XmlIgnore>
    Public Property XDim As Short
        Get
            Return CType(FontWidth, Short)
        End Get
        Set(ByVal Value As Short)
            FontWidth = Value
        End Set
    End Property

    <XmlIgnore>
    Public Property YDim As Short
        Get
            Return CType(FontHeight, Short)
        End Get
        Set(ByVal Value As Short)
            FontHeight = Value
        End Set
    End Property

    Public Frame As SizeF
    Public FontHeight As Single
    Public FontWidth As Single

    Public ReadOnly Property FontStyle As FontStyle
        Get
            Return ConvertFontStyle(CType(Style, EFieldStyle))
        End Get
    End Property

    ''' <summary>
    ''' Tests each of the three flags on its own, so any combination yields the matching combined
    ''' FontStyle. Other bits in st have no effect.
    ''' </summary>
    Public Shared Function ConvertFontStyle(st As EFieldStyle) As FontStyle
        Dim fst As FontStyle = FontStyle.Regular
        'Style may contain other parameters
        If (st And EFieldStyle.EFSBold) <> 0 Then
            fst = fst Or FontStyle.Bold
        End If
        If (st And EFieldStyle.EFSItalic) <> 0 Then
            fst = fst Or FontStyle.Italic
        End If
        If (st And EFieldStyle.EFSUnderLine) <> 0 Then
            fst = fst Or FontStyle.Underline
        End If
        Return fst
    End Function

    ''' <summary>
    ''' Only 0, 90, 180 or 270 can come out, so PrintTextParam.Rotation always gets a quarter turn.
    ''' </summary>
    Public ReadOnly Property TextRotation As Integer
        Get
            Select Case CType(WritingDirection, EFieldWritingDirection)
                Case EFieldWritingDirection.EFWDTopToBottom
                    Return 90
                Case EFieldWritingDirection.EFWDRightToLeft
                    Return 180
                Case EFieldWritingDirection.EFWDBottomToTop
                    Return 270
                Case Else
                    Return 0 ' EFieldWritingDirection.EFWDLeftToRight and any other input
            End Select
        End Get
    End Property

    Public Alignment As Drawing.StringAlignment

    Public LineAlignment As Drawing.StringAlignment

    ''' <summary>
    ''' Style is read twice here: once through FontStyle for the font flags, and once directly for
    ''' bit 0 as the white-on-black flag.
    ''' </summary>
    Public Function MakePrintTextParam() As PrintTextParam
        Dim p = New PrintTextParam()

        p.Alignment = Alignment
        p.LineAlignment = LineAlignment
        p.FontHeight = FontHeight
        p.FontWidth = FontWidth
        p.FontName = Font
        p.Frame = Frame
        p.Rotation = TextRotation
        p.Style = FontStyle
        ' RPT Bit 0 - 1:White on Black else Black on White
        p.WhiteOnBlack = (Style And &H1) <> 0
        p.TextColor = TextColor
        p.BackColor = BackColor
        Return p
    End Function
End Class
