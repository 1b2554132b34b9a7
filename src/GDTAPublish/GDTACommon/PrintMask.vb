' Defines an XML-serializable object model for print masks, ticket media, attribute type
' descriptions and time periods, mapped through XmlSerializer attributes. A PrintMask owns an
' array of PrintMaskItems. Each item is either a bitmap item or a text item, placed with
' Coordinates and optionally framed with a Color; text items carry TextPrintItems plus Font and
' alignment settings. The abstract bases PrintMaskItem, BitmapPrintItem, TextPrintItem,
' AttributeType and TimePeriod list their subtypes in XmlInclude, so the serializer can read and
' write the concrete classes through xsi:type. Every property is a plain get/set over a private
' field with no validation, so range and consistency rules are left to the code that fills or
' reads these objects.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace GWSDTACommon

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class PrintMask

        ''' <summary>
        ''' Identifier of the mask. A reference-type element left as Nothing is omitted from the XML
        ''' by XmlSerializer rather than written as an empty element, and this applies to every
        ''' String and object field in this file.
        ''' </summary>
        Private idField As String

        ''' <summary>
        ''' Localized names of the mask, serialized as a Name wrapper element with one LocalizedText
        ''' child per array entry.
        ''' </summary>
        Private nameField() As LocalizedText

        ''' <summary>
        ''' Stored only as a string. Nothing here resolves it to another PrintMask, checks that such
        ''' a mask exists, or checks that it differs from Id.
        ''' </summary>
        Private basePrintMaskField As String

        ''' <summary>
        ''' Localized descriptions, handled exactly like nameField: a Nothing array drops the whole
        ''' Description element.
        ''' </summary>
        Private descriptionField() As LocalizedText

        ''' <summary>
        ''' Width and Height are Decimal value types with no Specified companion, so they are always
        ''' written; a mask whose sizes were never set serializes 0 for both rather than leaving
        ''' them out.
        ''' </summary>
        Private widthField As Decimal

        Private heightField As Decimal

        ''' <summary>
        ''' Free text. No list of accepted printer kinds is checked here.
        ''' </summary>
        Private printerTypeField As String

        ''' <summary>
        ''' The drawn content of the mask. It can only hold BitmapPrintMaskItem or TextPrintMaskItem
        ''' instances, because PrintMaskItem itself is MustInherit.
        ''' </summary>
        Private printMaskItemsField() As PrintMaskItem

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' The item elements are placed in the common namespace, not the catalog namespace of
        ''' PrintMask, so a reader must expect LocalizedText children qualified differently from
        ''' their Name wrapper. IsNullable:=False skips Nothing entries on write instead of emitting
        ''' xsi:nil.
        ''' </summary>
        <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing clears the base reference and removes the BasePrintMask element from
        ''' the output.
        ''' </summary>
        Public Property BasePrintMask() As String
            Get
                Return Me.basePrintMaskField
            End Get
            Set(ByVal value As String)
                Me.basePrintMaskField = value
            End Set
        End Property

        ''' <summary>
        ''' Same serialization rules as Name: common-namespace LocalizedText items, with Nothing
        ''' entries dropped.
        ''' </summary>
        <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Description() As LocalizedText()
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Any Decimal is accepted, including zero or negative values. Width has no relation
        ''' enforced with Height or with the Coordinates of the items.
        ''' </summary>
        Public Property Width() As Decimal
            Get
                Return Me.widthField
            End Get
            Set(ByVal value As Decimal)
                Me.widthField = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of Width. Nothing checks that items fit inside this height.
        ''' </summary>
        Public Property Height() As Decimal
            Get
                Return Me.heightField
            End Get
            Set(ByVal value As Decimal)
                Me.heightField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored and returned unchanged. An empty string is written as an empty element, unlike
        ''' Nothing, which is omitted.
        ''' </summary>
        Public Property PrinterType() As String
            Get
                Return Me.printerTypeField
            End Get
            Set(ByVal value As String)
                Me.printerTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' With no element name given, each array item element is named after the declared type
        ''' PrintMaskItem and carries xsi:type naming the concrete subclass. This works only because
        ''' PrintMaskItem lists both subclasses in XmlInclude.
        ''' </summary>
        <XmlArrayItem(IsNullable:=False)> _
        Public Property PrintMaskItems() As PrintMaskItem()
            Get
                ' Returns the stored array itself, not a copy, so a caller editing its elements
                ' changes this mask directly.
                Return Me.printMaskItemsField
            End Get
            Set(ByVal value() As PrintMaskItem)
                Me.printMaskItemsField = value
            End Set
        End Property
    End Class


    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    XmlInclude(GetType(BitmapPrintMaskItem)), _
    XmlInclude(GetType(TextPrintMaskItem)), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public MustInherit Class PrintMaskItem

        ''' <summary>
        ''' Shared placement data for every item kind. Location and Size both reuse Coordinates and
        ''' are references that may be Nothing, in which case their elements are left out.
        ''' </summary>
        Private locationField As Coordinates

        ''' <summary>
        ''' Size keeps its two extents in the X and Y members of Coordinates. Nothing prevents
        ''' negative or zero extents.
        ''' </summary>
        Private sizeField As Coordinates

        ''' <summary>
        ''' No unit or range is enforced. 0 is both the field default and what an item whose Angle
        ''' was never set serializes as.
        ''' </summary>
        Private angleField As Decimal

        ''' <summary>
        ''' Optional framing. Nothing means no Frame element; a non-Nothing Frame is written even if
        ''' its FrameColor is Nothing.
        ''' </summary>
        Private frameField As Frame

        ''' <summary>
        ''' A non-nullable enum with no Specified companion, so it is always serialized; an item
        ''' whose Usage was never set writes the member whose value is 0.
        ''' </summary>
        Private usageField As PrintMaskUsageEnum

        Public Property Location() As Coordinates
            Get
                Return Me.locationField
            End Get
            Set(ByVal value As Coordinates)
                ' Stores the caller's Coordinates instance without copying, so two items given the
                ' same instance move together when it is changed.
                Me.locationField = value
            End Set
        End Property

        Public Property Size() As Coordinates
            Get
                Return Me.sizeField
            End Get
            Set(ByVal value As Coordinates)
                Me.sizeField = value
            End Set
        End Property

        Public Property Angle() As Decimal
            Get
                Return Me.angleField
            End Get
            Set(ByVal value As Decimal)
                Me.angleField = value
            End Set
        End Property

        Public Property Frame() As Frame
            Get
                Return Me.frameField
            End Get
            Set(ByVal value As Frame)
                Me.frameField = value
            End Set
        End Property

        Public Property Usage() As PrintMaskUsageEnum
            Get
                Return Me.usageField
            End Get
            Set(ByVal value As PrintMaskUsageEnum)
                Me.usageField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class Coordinates


        ''' <summary>
        ''' X and Y are plain Decimals with no unit attached. Both are always serialized, so a new
        ''' Coordinates writes 0 for each.
        ''' </summary>
        Private xField As Decimal

        Private yField As Decimal

        Public Property X() As Decimal
            Get
                Return Me.xField
            End Get
            Set(ByVal value As Decimal)
                Me.xField = value
            End Set
        End Property

        Public Property Y() As Decimal
            Get
                Return Me.yField
            End Get
            Set(ByVal value As Decimal)
                Me.yField = value
            End Set
        End Property
    End Class


    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class Frame


        ''' <summary>
        ''' Frame carries only a color reference. An empty Frame element is still produced when
        ''' FrameColor is Nothing.
        ''' </summary>
        Private frameColorField As Color

        Public Property FrameColor() As Color
            Get
                Return Me.frameColorField
            End Get
            Set(ByVal value As Color)
                ' Keeps the caller's Color instance, so a Color shared with a TextPrintMaskItem
                ' changes for both when edited.
                Me.frameColorField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class Color


        ''' <summary>
        ''' Each of R, G and B is a Byte, so only 0 to 255 fit. For example, CByte(256) raises
        ''' OverflowException before any setter runs, rather than wrapping to 0.
        ''' </summary>
        Private rField As Byte

        Private gField As Byte

        Private bField As Byte

        ''' <summary>
        ''' The three channels are separate elements and are always written, even when 0.
        ''' </summary>
        Public Property R() As Byte
            Get
                Return Me.rField
            End Get
            Set(ByVal value As Byte)
                Me.rField = value
            End Set
        End Property

        Public Property G() As Byte
            Get
                Return Me.gField
            End Get
            Set(ByVal value As Byte)
                Me.gField = value
            End Set
        End Property

        Public Property B() As Byte
            Get
                Return Me.bField
            End Get
            Set(ByVal value As Byte)
                Me.bField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class BitmapPrintMaskItem
        Inherits PrintMaskItem

        ''' <summary>
        ''' Adds the bitmap source to the placement data inherited from PrintMaskItem. The source is
        ''' one of the three BitmapPrintItem subclasses, chosen in the XML by xsi:type, since
        ''' BitmapPrintItem itself cannot be instantiated.
        ''' </summary>
        Private bitmapPrintItemField As BitmapPrintItem

        Public Property BitmapPrintItem() As BitmapPrintItem
            Get
                Return Me.bitmapPrintItemField
            End Get
            Set(ByVal value As BitmapPrintItem)
                Me.bitmapPrintItemField = value
            End Set
        End Property
    End Class


    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    XmlInclude(GetType(BitmapPrintItemAttributeName)), _
    XmlInclude(GetType(BitmapPrintItemFixBitmap)), _
    XmlInclude(GetType(BitmapPrintItemPlaceHolder)), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public MustInherit Class BitmapPrintItem

    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class BitmapPrintItemAttributeName
        Inherits BitmapPrintItem

        ''' <summary>
        ''' A key string only. Nothing here looks it up or checks that it names an existing
        ''' attribute.
        ''' </summary>
        Private attributeKeyField As String

        Public Property AttributeKey() As String
            Get
                Return Me.attributeKeyField
            End Get
            Set(ByVal value As String)
                Me.attributeKeyField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class BitmapPrintItemPlaceHolder
        Inherits BitmapPrintItem

        ''' <summary>
        ''' Chosen from BitmapPlaceHolderEnum. It is always serialized because it has no Specified
        ''' flag.
        ''' </summary>
        Private placeHolderField As BitmapPlaceHolderEnum

        Public Property PlaceHolder() As BitmapPlaceHolderEnum
            Get
                Return Me.placeHolderField
            End Get
            Set(ByVal value As BitmapPlaceHolderEnum)
                Me.placeHolderField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class BitmapPrintItemFixBitmap
        Inherits BitmapPrintItem

        ''' <summary>
        ''' The fixed variant carries its Image object directly, whereas the AttributeName and
        ''' PlaceHolder variants hold only a key or an enum value.
        ''' </summary>
        Private bitmapField As Image

        Public Property Bitmap() As Image
            Get
                Return Me.bitmapField
            End Get
            Set(ByVal value As Image)
                Me.bitmapField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class TextPrintMaskItem
        Inherits PrintMaskItem

        ''' <summary>
        ''' The text pieces of this item, kept in array order, which is also the order of their
        ''' elements in the XML. Each entry is one of the TextPrintItem subclasses.
        ''' </summary>
        Private textPrintItemsField() As TextPrintItem

        ''' <summary>
        ''' Nothing omits the Font element. No default font is supplied here.
        ''' </summary>
        Private fontField As Font

        ''' <summary>
        ''' Uses the same Color class as Frame.FrameColor. These are separate references unless a
        ''' caller assigns one instance to both.
        ''' </summary>
        Private textColorField As Color

        ''' <summary>
        ''' Alignment and LineAlignment share StringAlignmentEnum but are stored and serialized
        ''' independently, both always written.
        ''' </summary>
        Private alignmentField As StringAlignmentEnum

        Private lineAlignmentField As StringAlignmentEnum

        ''' <summary>
        ''' Flags are kept as an array of enum values rather than one combined value. Each becomes
        ''' its own StringFormatFlag element, and duplicates are kept as given.
        ''' </summary>
        Private stringFormatFlagsField() As StringFormatFlagEnum

        ''' <summary>
        ''' This Height belongs to the text item and is distinct from PrintMask.Height and from the
        ''' inherited Size. Nothing here reconciles the three.
        ''' </summary>
        Private heightField As Decimal

        ''' <summary>
        ''' IsNullable:=False drops Nothing entries; each remaining entry is written with xsi:type
        ''' naming its concrete TextPrintItem subclass.
        ''' </summary>
        <XmlArrayItem(IsNullable:=False)> _
        Public Property TextPrintItems() As TextPrintItem()
            Get
                Return Me.textPrintItemsField
            End Get
            Set(ByVal value() As TextPrintItem)
                Me.textPrintItemsField = value
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return Me.fontField
            End Get
            Set(ByVal value As Font)
                Me.fontField = value
            End Set
        End Property

        Public Property TextColor() As Color
            Get
                Return Me.textColorField
            End Get
            Set(ByVal value As Color)
                Me.textColorField = value
            End Set
        End Property

        Public Property Alignment() As StringAlignmentEnum
            Get
                Return Me.alignmentField
            End Get
            Set(ByVal value As StringAlignmentEnum)
                Me.alignmentField = value
            End Set
        End Property

        Public Property LineAlignment() As StringAlignmentEnum
            Get
                Return Me.lineAlignmentField
            End Get
            Set(ByVal value As StringAlignmentEnum)
                Me.lineAlignmentField = value
            End Set
        End Property

        ''' <summary>
        ''' Overrides the item element name to StringFormatFlag, so renaming this argument changes
        ''' the XML and breaks readers that expect the old name.
        ''' </summary>
        <XmlArrayItem("StringFormatFlag", IsNullable:=False)> _
        Public Property StringFormatFlags() As StringFormatFlagEnum()
            Get
                Return Me.stringFormatFlagsField
            End Get
            Set(ByVal value() As StringFormatFlagEnum)
                Me.stringFormatFlagsField = value
            End Set
        End Property

        Public Property Height() As Decimal
            Get
                Return Me.heightField
            End Get
            Set(ByVal value As Decimal)
                Me.heightField = value
            End Set
        End Property
    End Class


    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    XmlInclude(GetType(TextPrintItemPlaceHolder)), _
    XmlInclude(GetType(TextPrintItemFixText)), _
    XmlInclude(GetType(TextPrintItemAttributeName)), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public MustInherit Class TextPrintItem


        ''' <summary>
        ''' Stored as given. Nothing here applies it to the item's value or checks its placeholders.
        ''' </summary>
        Private formatStringField As String

        ''' <summary>
        ''' Optional in the XML: XmlSerializer writes Condition only when ConditionSpecified is
        ''' True, and sets ConditionSpecified to True when it reads a Condition element. For
        ''' example, setting Condition alone leaves it out of the output until ConditionSpecified is
        ''' also set.
        ''' </summary>
        Private conditionField As TextPrintItemConditionEnum

        Private conditionFieldSpecified As Boolean

        Public Property FormatString() As String
            Get
                Return Me.formatStringField
            End Get
            Set(ByVal value As String)
                Me.formatStringField = value
            End Set
        End Property

        Public Property Condition() As TextPrintItemConditionEnum
            Get
                Return Me.conditionField
            End Get
            Set(ByVal value As TextPrintItemConditionEnum)
                Me.conditionField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML itself. The serializer pairs it with Condition
        ''' through the Specified name suffix, so renaming either property breaks that pairing.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ConditionSpecified() As Boolean
            Get
                Return Me.conditionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.conditionFieldSpecified = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class TextPrintItemAttributeName
        Inherits TextPrintItem

        ''' <summary>
        ''' An attribute key string with no lookup here; Nothing omits it.
        ''' </summary>
        Private attributeKeyField As String

        Public Property AttributeKey() As String
            Get
                Return Me.attributeKeyField
            End Get
            Set(ByVal value As String)
                Me.attributeKeyField = value
            End Set
        End Property
    End Class


    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class TextPrintItemPlaceHolder
        Inherits TextPrintItem

        ''' <summary>
        ''' Always serialized, because there is no Specified companion. An unset item writes the
        ''' member whose value is 0.
        ''' </summary>
        Private placeHolderField As TextPlaceHolderEnum

        Public Property PlaceHolder() As TextPlaceHolderEnum
            Get
                Return Me.placeHolderField
            End Get
            Set(ByVal value As TextPlaceHolderEnum)
                Me.placeHolderField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class TextPrintItemFixText
        Inherits TextPrintItem

        ''' <summary>
        ''' Literal text of the fixed variant. The inherited FormatString and Condition sit
        ''' alongside it.
        ''' </summary>
        Private textField As String

        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String)
                Me.textField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class Font

        ''' <summary>
        ''' Font name kept as free text, not checked against any list of fonts.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' Size is a plain Decimal. How it is measured depends on Unit, and no range is enforced.
        ''' </summary>
        Private sizeField As Decimal

        ''' <summary>
        ''' One FontStyle element per array entry. A Nothing array omits the Style element, while an
        ''' empty array writes an empty Style wrapper.
        ''' </summary>
        Private styleField() As FontStyleEnum

        ''' <summary>
        ''' Always serialized. An unset Font writes the GraphicsUnitEnum member whose value is 0.
        ''' </summary>
        Private unitField As GraphicsUnitEnum

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property Size() As Decimal
            Get
                Return Me.sizeField
            End Get
            Set(ByVal value As Decimal)
                Me.sizeField = value
            End Set
        End Property

        <XmlArrayItem("FontStyle", IsNullable:=False)> _
        Public Property Style() As FontStyleEnum()
            Get
                Return Me.styleField
            End Get
            Set(ByVal value() As FontStyleEnum)
                Me.styleField = value
            End Set
        End Property

        Public Property Unit() As GraphicsUnitEnum
            Get
                Return Me.unitField
            End Get
            Set(ByVal value As GraphicsUnitEnum)
                Me.unitField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class TicketMedia

        ''' <summary>
        ''' Describes a ticket medium. It holds no reference to a PrintMask, and no link between the
        ''' two is kept here.
        ''' </summary>
        Private idField As String

        Private nameField() As LocalizedText

        Private descriptionField() As LocalizedText

        ''' <summary>
        ''' Free-text abbreviation, with no length or uniqueness check.
        ''' </summary>
        Private abbreviationField As String

        ''' <summary>
        ''' Always serialized. An unset object writes the TicketMediaTypeEnum member whose value is
        ''' 0.
        ''' </summary>
        Private ticketMediaTypeField As TicketMediaTypeEnum

        ''' <summary>
        ''' No range is enforced; 0 is written when the value was never set.
        ''' </summary>
        Private printIntensityField As Decimal

        ''' <summary>
        ''' Erasable, FanFold and SymmetricBarcode are plain Booleans, always written and False by
        ''' default.
        ''' </summary>
        Private erasableField As Boolean

        Private fanFoldField As Boolean

        Private symmetricBarcodeField As Boolean

        ''' <summary>
        ''' EraseIntensity and EraseMode are stored and serialized whether or not Erasable is True;
        ''' nothing here ties them together.
        ''' </summary>
        Private eraseIntensityField As Decimal

        Private eraseModeField As TicketEraseModeEnum

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' As in PrintMask, the LocalizedText items are written in the common namespace, and
        ''' Nothing entries are skipped.
        ''' </summary>
        <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.nameField = value
            End Set
        End Property

        <XmlArrayItem(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Description() As LocalizedText()
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.descriptionField = value
            End Set
        End Property

        Public Property Abbreviation() As String
            Get
                Return Me.abbreviationField
            End Get
            Set(ByVal value As String)
                Me.abbreviationField = value
            End Set
        End Property

        Public Property TicketMediaType() As TicketMediaTypeEnum
            Get
                Return Me.ticketMediaTypeField
            End Get
            Set(ByVal value As TicketMediaTypeEnum)
                Me.ticketMediaTypeField = value
            End Set
        End Property

        Public Property PrintIntensity() As Decimal
            Get
                Return Me.printIntensityField
            End Get
            Set(ByVal value As Decimal)
                Me.printIntensityField = value
            End Set
        End Property

        Public Property Erasable() As Boolean
            Get
                Return Me.erasableField
            End Get
            Set(ByVal value As Boolean)
                Me.erasableField = value
            End Set
        End Property

        Public Property FanFold() As Boolean
            Get
                Return Me.fanFoldField
            End Get
            Set(ByVal value As Boolean)
                Me.fanFoldField = value
            End Set
        End Property

        Public Property SymmetricBarcode() As Boolean
            Get
                Return Me.symmetricBarcodeField
            End Get
            Set(ByVal value As Boolean)
                Me.symmetricBarcodeField = value
            End Set
        End Property

        Public Property EraseIntensity() As Decimal
            Get
                Return Me.eraseIntensityField
            End Get
            Set(ByVal value As Decimal)
                Me.eraseIntensityField = value
            End Set
        End Property

        Public Property EraseMode() As TicketEraseModeEnum
            Get
                Return Me.eraseModeField
            End Get
            Set(ByVal value As TicketEraseModeEnum)
                Me.eraseModeField = value
            End Set
        End Property
    End Class

    <Serializable(), _
    XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
    XmlInclude(GetType(StringAttributeType)), _
    XmlInclude(GetType(BooleanAttributeType)), _
    XmlInclude(GetType(DateAttributeType)), _
    XmlInclude(GetType(DateTimeAttributeType)), _
    XmlInclude(GetType(BinaryAttributeType)), _
    XmlInclude(GetType(DecimalAttributeType)), _
    XmlInclude(GetType(EnumAttributeType)), _
    XmlInclude(GetType(UnsignedLongAttributeType)), _
    XmlInclude(GetType(IntAttributeType)), _
    XmlInclude(GetType(ImageAttributeType)), _
    XmlInclude(GetType(LongAttributeType)), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code"), _
    DebuggerStepThrough()> _
    Partial Public MustInherit Class AttributeType

        ''' <summary>
        ''' Base of all attribute type descriptions. Its XmlInclude list names eleven subclasses, so
        ''' XmlSerializer accepts any of them wherever AttributeType is declared and writes xsi:type
        ''' to tell them apart.
        ''' </summary>
        Private idField As String

        ''' <summary>
        ''' Tag is an extra free-text label beside Id. Neither is checked for uniqueness here.
        ''' </summary>
        Private tagField As String

        Private nameField() As LocalizedText

        Private descriptionField() As LocalizedText

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        Public Property Tag() As String
            Get
                Return Me.tagField
            End Get
            Set(ByVal value As String)
                Me.tagField = value
            End Set
        End Property

        ''' <summary>
        ''' No Namespace is given, so the LocalizedText items fall in this type's own common
        ''' namespace, the same one the catalog types name explicitly.
        ''' </summary>
        <XmlArrayItem(IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.nameField = value
            End Set
        End Property

        <XmlArrayItem(IsNullable:=False)> _
        Public Property Description() As LocalizedText()
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.descriptionField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    DesignerCategory("code"), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1")> _
    Partial Public Class EnumAttributeType
        Inherits AttributeType

        ''' <summary>
        ''' The allowed values of an enum-like attribute. Duplicates and an empty array are both
        ''' accepted.
        ''' </summary>
        Private enumAttributeItemsField() As EnumAttributeItem

        <XmlArrayItem(IsNullable:=False)> _
        Public Property EnumAttributeItems() As EnumAttributeItem()
            Get
                Return Me.enumAttributeItemsField
            End Get
            Set(ByVal value() As EnumAttributeItem)
                Me.enumAttributeItemsField = value
            End Set
        End Property
    End Class

    <Serializable(), _
    XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code"), _
    DebuggerStepThrough()> _
    Partial Public Class EnumAttributeItem


        ''' <summary>
        ''' Localized display names for one allowed value.
        ''' </summary>
        Private nameField() As LocalizedText

        ''' <summary>
        ''' The stored value paired with those names. Nothing omits the Value element.
        ''' </summary>
        Private valueField As AttributeValue

        <XmlArrayItem(IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.nameField = value
            End Set
        End Property

        Public Property Value() As AttributeValue
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As AttributeValue)
                Me.valueField = value
            End Set
        End Property
    End Class

    <Serializable(), _
    XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code"), _
    DebuggerStepThrough()> _
    Partial Public Class UnsignedLongAttributeType
        Inherits AttributeType

        ''' <summary>
        ''' The bounds are inclusive by name, but no code here compares them or checks Min against
        ''' Max. Each bound appears in the XML only when its Specified flag is True, so a default
        ''' object writes no bounds at all.
        ''' </summary>
        Private minIncludedField As ULong

        Private minIncludedFieldSpecified As Boolean

        Private maxIncludedField As ULong

        Private maxIncludedFieldSpecified As Boolean

        ''' <summary>
        ''' For example, setting MaxIncluded to 100 alone leaves it out of the output until
        ''' MaxIncludedSpecified is also set to True.
        ''' </summary>
        Public Property MinIncluded() As ULong
            Get
                Return Me.minIncludedField
            End Get
            Set(ByVal value As ULong)
                Me.minIncludedField = value
            End Set
        End Property

        ''' <summary>
        ''' Set to True by the serializer when a MinIncluded element is read; it is never written
        ''' itself because of XmlIgnore.
        ''' </summary>
        <XmlIgnore()> _
        Public Property MinIncludedSpecified() As Boolean
            Get
                Return Me.minIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minIncludedFieldSpecified = value
            End Set
        End Property

        Public Property MaxIncluded() As ULong
            Get
                Return Me.maxIncludedField
            End Get
            Set(ByVal value As ULong)
                Me.maxIncludedField = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MaxIncludedSpecified() As Boolean
            Get
                Return Me.maxIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxIncludedFieldSpecified = value
            End Set
        End Property
    End Class

    <Serializable(), _
    XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
    DesignerCategory("code"), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DebuggerStepThrough()> _
    Partial Public Class LongAttributeType
        Inherits AttributeType

        ''' <summary>
        ''' Same optional-bound pattern as UnsignedLongAttributeType but signed, so bounds may be
        ''' negative.
        ''' </summary>
        Private minIncludedField As Long

        Private minIncludedFieldSpecified As Boolean

        Private maxIncludedField As Long

        Private maxIncludedFieldSpecified As Boolean

        Public Property MinIncluded() As Long
            Get
                Return Me.minIncludedField
            End Get
            Set(ByVal value As Long)
                Me.minIncludedField = value
            End Set
        End Property

        ''' <summary>
        ''' Must be True for MinIncluded to be written. A deserialized object has it True only if
        ''' the element was present.
        ''' </summary>
        <XmlIgnore()> _
        Public Property MinIncludedSpecified() As Boolean
            Get
                Return Me.minIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minIncludedFieldSpecified = value
            End Set
        End Property

        Public Property MaxIncluded() As Long
            Get
                Return Me.maxIncludedField
            End Get
            Set(ByVal value As Long)
                Me.maxIncludedField = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MaxIncludedSpecified() As Boolean
            Get
                Return Me.maxIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxIncludedFieldSpecified = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code"), _
    DebuggerStepThrough()> _
    Partial Public Class BinaryAttributeType
        Inherits AttributeType

    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    DesignerCategory("code"), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1")> _
    Partial Public Class DateTimeAttributeType
        Inherits AttributeType


    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code"), _
    DebuggerStepThrough()> _
    Partial Public Class DateAttributeType
        Inherits AttributeType


    End Class


    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code"), _
    DebuggerStepThrough()> _
    Partial Public Class StringAttributeType
        Inherits AttributeType

        ''' <summary>
        ''' Kept only as text. It is neither compiled nor tested against values here, and Nothing
        ''' omits it.
        ''' </summary>
        Private regularExpressionField As String

        Public Property RegularExpression() As String
            Get
                Return Me.regularExpressionField
            End Get
            Set(ByVal value As String)
                Me.regularExpressionField = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1"), _
    DesignerCategory("code")> _
    Partial Public Class ImageAttributeType
        Inherits AttributeType


    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    DesignerCategory("code"), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1")> _
    Partial Public Class BooleanAttributeType
        Inherits AttributeType


    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    DebuggerStepThrough(), _
    DesignerCategory("code"), _
    GeneratedCode("xsd", "4.0.30319.1")> _
    Partial Public Class DecimalAttributeType
        Inherits AttributeType


        ''' <summary>
        ''' Decimal bounds with the same Specified pairing as the integer variants. A bound of 0 is
        ''' written only when its flag is True.
        ''' </summary>
        Private minIncludedField As Decimal

        Private minIncludedFieldSpecified As Boolean

        Private maxIncludedField As Decimal

        Private maxIncludedFieldSpecified As Boolean

        Public Property MinIncluded() As Decimal
            Get
                Return Me.minIncludedField
            End Get
            Set(ByVal value As Decimal)
                Me.minIncludedField = value
            End Set
        End Property

        ''' <summary>
        ''' Pairs with MinIncluded through the Specified suffix and is excluded from the XML by
        ''' XmlIgnore.
        ''' </summary>
        <XmlIgnore()> _
        Public Property MinIncludedSpecified() As Boolean
            Get
                Return Me.minIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minIncludedFieldSpecified = value
            End Set
        End Property

        Public Property MaxIncluded() As Decimal
            Get
                Return Me.maxIncludedField
            End Get
            Set(ByVal value As Decimal)
                Me.maxIncludedField = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MaxIncludedSpecified() As Boolean
            Get
                Return Me.maxIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxIncludedFieldSpecified = value
            End Set
        End Property
    End Class

    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    DesignerCategory("code"), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1")> _
    Partial Public Class IntAttributeType
        Inherits AttributeType


        ''' <summary>
        ''' 32-bit bounds, so values outside the Integer range cannot be held. As with the other
        ''' bound types, nothing checks that Min is not above Max.
        ''' </summary>
        Private minIncludedField As Integer

        Private minIncludedFieldSpecified As Boolean

        Private maxIncludedField As Integer

        Private maxIncludedFieldSpecified As Boolean

        Public Property MinIncluded() As Integer
            Get
                Return Me.minIncludedField
            End Get
            Set(ByVal value As Integer)
                Me.minIncludedField = value
            End Set
        End Property

        ''' <summary>
        ''' Pairs with MinIncluded and controls whether it appears in the XML.
        ''' </summary>
        <XmlIgnore()> _
        Public Property MinIncludedSpecified() As Boolean
            Get
                Return Me.minIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minIncludedFieldSpecified = value
            End Set
        End Property

        Public Property MaxIncluded() As Integer
            Get
                Return Me.maxIncludedField
            End Get
            Set(ByVal value As Integer)
                Me.maxIncludedField = value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property MaxIncludedSpecified() As Boolean
            Get
                Return Me.maxIncludedFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxIncludedFieldSpecified = value
            End Set
        End Property
    End Class


    <XmlType(Namespace:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), Serializable(), _
    XmlInclude(GetType(TimeRange)), _
    XmlInclude(GetType(YearlyTimePeriodSeries)), _
    XmlInclude(GetType(WeekdayTimePeriodSeries)), _
    XmlInclude(GetType(AndTimePeriodNode)), _
    XmlInclude(GetType(NotTimePeriodNode)), _
    XmlInclude(GetType(DailyTimePeriodSeries)), _
    XmlInclude(GetType(TimePeriodSeriesBase)), _
    XmlInclude(GetType(OrTimePeriodNode)), _
    XmlInclude(GetType(MonthlyTimePeriodSeries)), _
    DesignerCategory("code"), _
    DebuggerStepThrough(), _
    GeneratedCode("xsd", "4.0.30319.1")> _
    Partial Public MustInherit Class TimePeriod

        ''' <summary>
        ''' Base of the time period definitions. Its XmlInclude list names nine subtypes, including
        ''' TimePeriodSeriesBase, so the serializer can map each through xsi:type wherever
        ''' TimePeriod is declared.
        ''' </summary>
        Private idField As String

        Private nameField() As LocalizedText

        Private descriptionField() As LocalizedText

        ''' <summary>
        ''' Plain string grouping key. Nothing here resolves it or checks that other periods share
        ''' it.
        ''' </summary>
        Private groupIdField As String

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        <XmlArrayItem(IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.nameField = value
            End Set
        End Property

        <XmlArrayItem(IsNullable:=False)> _
        Public Property Description() As LocalizedText()
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.descriptionField = value
            End Set
        End Property

        Public Property GroupId() As String
            Get
                Return Me.groupIdField
            End Get
            Set(ByVal value As String)
                Me.groupIdField = value
            End Set
        End Property
    End Class

End Namespace
