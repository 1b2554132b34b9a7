Namespace GDTAPersist

    ' The kinds of attribute values an order may carry; table OrderAttribute keeps their text.

    Public Class ImageAttribute
        Inherits AbstractAttribute

        Public Value As Byte()

        Public Sub New(ByVal Key As String, ByVal Value As Byte())
            Me.Key = Key
            Me.Value = Value
        End Sub

        Protected Overrides ReadOnly Property Text() As String
            Get
                If Value Is Nothing Then Return ""
                Return Convert.ToBase64String(Value)
            End Get
        End Property
    End Class

    Public Class BinaryAttribute
        Inherits AbstractAttribute

        Public Value As Byte()
        Public AttributeTypeId As String = ""
        Public Mimetype As String = ""

        Public Sub New(ByVal Key As String, ByVal Value As Byte(), ByVal AttributeTypeId As String, ByVal Mimetype As String)
            Me.Key = Key
            Me.Value = Value
            Me.AttributeTypeId = AttributeTypeId
            Me.Mimetype = Mimetype
        End Sub

        Protected Overrides ReadOnly Property Text() As String
            Get
                If Value Is Nothing Then Return ""
                Return Convert.ToBase64String(Value)
            End Get
        End Property
    End Class

    ''' <summary>A value stored as its invariant text.</summary>
    Public MustInherit Class ValueAttribute(Of T)
        Inherits AbstractAttribute

        Public Value As T

        Protected Sub New(ByVal Key As String, ByVal Value As T)
            Me.Key = Key
            Me.Value = Value
        End Sub

        Protected Overrides ReadOnly Property Text() As String
            Get
                Return Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property
    End Class

    Public Class IntAttribute
        Inherits ValueAttribute(Of Integer)
        Public Sub New(ByVal Key As String, ByVal Value As Integer)
            MyBase.New(Key, Value)
        End Sub
    End Class

    Public Class LongAttribute
        Inherits ValueAttribute(Of Long)
        Public Sub New(ByVal Key As String, ByVal Value As Long)
            MyBase.New(Key, Value)
        End Sub
    End Class

    Public Class ULongAttribute
        Inherits ValueAttribute(Of ULong)
        Public Sub New(ByVal Key As String, ByVal Value As ULong)
            MyBase.New(Key, Value)
        End Sub
    End Class

    Public Class DecimalAttribute
        Inherits ValueAttribute(Of Decimal)
        Public Sub New(ByVal Key As String, ByVal Value As Decimal)
            MyBase.New(Key, Value)
        End Sub
    End Class

    Public Class BooleanAttribute
        Inherits ValueAttribute(Of Boolean)
        Public Sub New(ByVal Key As String, ByVal Value As Boolean)
            MyBase.New(Key, Value)
        End Sub
    End Class

    Public Class DateAttribute
        Inherits ValueAttribute(Of Date)
        Public Sub New(ByVal Key As String, ByVal Value As Date)
            MyBase.New(Key, Value)
        End Sub

        Protected Overrides ReadOnly Property Text() As String
            Get
                Return Value.ToString("yyyy-MM-dd")
            End Get
        End Property
    End Class

    Public Class DateTimeAttribute
        Inherits ValueAttribute(Of Date)
        Public Sub New(ByVal Key As String, ByVal Value As Date)
            MyBase.New(Key, Value)
        End Sub

        Protected Overrides ReadOnly Property Text() As String
            Get
                Return Value.ToString("yyyy-MM-dd HH:mm:ss")
            End Get
        End Property
    End Class

End Namespace
