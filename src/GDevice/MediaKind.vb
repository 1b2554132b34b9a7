' Wraps a MediaKindEnum value in an object that offers value equality, conversion to and from a
' SQL integer, display text, and thermo-rewrite and contactless flags. Four shared instances are
' built once and listed in _all. GetKnownMedium and FromSQL return the cached instance for those
' four values and a fresh one for any other. Equals and GetHashCode use only the enum value, so a
' fresh instance still equals a cached one of the same kind.
Option Strict On
Option Explicit On

Public Class MediaKind

#Region "Private variables"
    Private _value As GDeclaration.MediaKindEnum
#End Region

#Region "Constructors"
    Public Sub New(ByVal value As GDeclaration.MediaKindEnum)
        _value = value
    End Sub
#End Region

#Region "properties"
    Public ReadOnly Property Value() As GDeclaration.MediaKindEnum
        Get
            Return _value
        End Get
    End Property

    ''' <summary>
    ''' True only for Keycard; KeyTicket and SwatchGloves are contactless but not thermo-rewrite.
    ''' </summary>
    Public ReadOnly Property IsThermoRewrite() As Boolean
        Get
            Return _value = GDeclaration.MediaKindEnum.Keycard
        End Get
    End Property

    Public ReadOnly Property IsContactless() As Boolean
        Get
            Select Case _value
                Case GDeclaration.MediaKindEnum.KeyTicket _
                , GDeclaration.MediaKindEnum.Keycard _
                , GDeclaration.MediaKindEnum.SwatchGloves
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
#End Region

#Region "Functions"
    Public Overrides Function ToString() As String
        ' Looks up text in the MEDIA_KIND category, using the enum's integer as the message
        ' number.
        Return GGlobal.MMessage.FindMessage(CInt(EMsgCategory.MEDIA_KIND), CInt(_value))
    End Function

    ''' <summary>
    ''' Compares only the enum value, so two separate instances of the same kind are equal;
    ''' GetHashCode returns that same integer to stay consistent.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As MediaKind = TryCast(obj, MediaKind)
        If other Is Nothing Then
            Return False
        End If
        Return other._value = _value
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return CInt(_value)
    End Function

    Public Function ToSQL() As String
        Return CInt(_value).ToString()
    End Function

    ''' <summary>
    ''' Converts the column value with CInt, so a numeric string such as "2" from ToSQL converts
    ''' back, while DBNull raises an InvalidCastException.
    ''' </summary>
    Public Shared Function FromSQL(ByVal SQLValue As Object) As MediaKind
        Return GetKnownMedium(CType(CInt(SQLValue), GDeclaration.MediaKindEnum))
    End Function
#End Region

#Region "Static known medium instances"
    Private Shared _Paper As New MediaKind(GDeclaration.MediaKindEnum.Paper)

    Private Shared _KeyTicket As New MediaKind(GDeclaration.MediaKindEnum.KeyTicket)

    Private Shared _Keycard As New MediaKind(GDeclaration.MediaKindEnum.Keycard)

    Private Shared _SwatchGloves As New MediaKind(GDeclaration.MediaKindEnum.SwatchGloves)

    ''' <summary>
    ''' Shared fields initialise in declaration order, so this array must stay below the four
    ''' instances or it would hold Nothing entries.
    ''' </summary>
    Private Shared _all As MediaKind() = {_Paper, _KeyTicket, _Keycard, _SwatchGloves}

    Public Shared ReadOnly Property Paper() As MediaKind
        Get
            Return _Paper
        End Get
    End Property

    Public Shared ReadOnly Property KeyTicket() As MediaKind
        Get
            Return _KeyTicket
        End Get
    End Property

    Public Shared ReadOnly Property KeyCard() As MediaKind
        Get
            Return _Keycard
        End Get
    End Property

    Public Shared ReadOnly Property SwatchGlove() As MediaKind
        Get
            Return _SwatchGloves
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared array itself, so writing into its elements changes what GetKnownMedium
    ''' searches.
    ''' </summary>
    Public Shared Function GetAllMedia() As MediaKind()
        Return _all
    End Function

    ''' <summary>
    ''' Searches the four cached instances in order; any other value gets a new, uncached instance
    ''' on each call.
    ''' </summary>
    Public Shared Function GetKnownMedium(ByVal value As GDeclaration.MediaKindEnum) As MediaKind
        For Each Medium As MediaKind In _all
            If Medium.Value = value Then
                Return Medium
            End If
        Next
        Return New MediaKind(value)
    End Function
#End Region
End Class
