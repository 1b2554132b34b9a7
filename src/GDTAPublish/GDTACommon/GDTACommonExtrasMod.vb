' Adds hand-written parts to the time-period and age-category types. The Not, Or and And node
' classes hold the IDs of one or two operand periods as plain strings. TimePeriodSeriesBase and
' TimeRange store each DateTime as given but return it converted to UTC. Their setters store a
' value only when its ticks differ from the one held. For ValidFrom and ValidTo, the setter also
' maintains the Specified flag that tells XmlSerializer whether to write the element. AgeCategory
' gains a constructor that sets and marks the overall age bounds.
Imports System
Imports System.ComponentModel
Imports GBasic
Imports SelraLia

Imports GDTAPublish.GDTACommon

Namespace GWSDTACommon

    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class NotTimePeriodNode
        Inherits TimePeriod

        ''' <summary>
        ''' Holds only the operand's ID string; nothing in this class resolves or checks it.
        ''' </summary>
        Private operandIDField As String
        Public Property OperandID() As String
            Get
                Return Me.operandIDField
            End Get
            Set(ByVal value As String)
                Me.operandIDField = value
            End Set
        End Property
    End Class

    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class OrTimePeriodNode
        Inherits TimePeriod

        ''' <summary>
        ''' Both operands are stored as ID strings, serialized as Operand1ID and Operand2ID
        ''' elements.
        ''' </summary>
        Private operand1IDField As String

        Private operand2IDField As String

        Public Property Operand1ID() As String
            Get
                Return Me.operand1IDField
            End Get
            Set(ByVal value As String)
                Me.operand1IDField = value
            End Set
        End Property

        Public Property Operand2ID() As String
            Get
                Return Me.operand2IDField
            End Get
            Set(ByVal value As String)
                Me.operand2IDField = value
            End Set
        End Property
    End Class

    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")>
    Partial Public Class AndTimePeriodNode
        Inherits TimePeriod

        ''' <summary>
        ''' Same shape as OrTimePeriodNode: two operand ID strings and no other state.
        ''' </summary>
        Private operand1IDField As String

        Private operand2IDField As String

        Public Property Operand1ID() As String
            Get
                Return Me.operand1IDField
            End Get
            Set(ByVal value As String)
                Me.operand1IDField = value
            End Set
        End Property

        Public Property Operand2ID() As String
            Get
                Return Me.operand2IDField
            End Get
            Set(ByVal value As String)
                Me.operand2IDField = value
            End Set
        End Property
    End Class

    Partial Public Class TimePeriodSeriesBase
        Inherits TimePeriod

        Private validFromField As DateTime

        ' Make the impact of set(Nothing) and get of ValidFrom-Property
        ' more reliable
        Private validFromFieldSpecified As Boolean

        Private validToField As DateTime

        Private validToFieldSpecified As Boolean

        Private startTimeField As DateTime

        Private endTimeField As DateTime

        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML. The serializer reads it to decide whether
        ''' ValidFrom is written and sets it when ValidFrom is read. Setting it True by hand writes
        ''' the stored value even if that is the default.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ValidFromSpecified() As Boolean
            Get
                Return Me.validFromFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validFromFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ValidToSpecified() As Boolean
            Get
                Return Me.validToFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validToFieldSpecified = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement()>
        Public Property ValidFrom() As DateTime
            Get
                ' ToUniversalTime treats a stored Local or Unspecified value as local time and
                ' returns Utc values unchanged. Example: at an offset of +02:00, a stored local
                ' 10:00 reads back as 08:00 UTC.
                Return Me.validFromField.ToUniversalTime()
            End Get
            Set(ByVal value As DateTime)
                ' DateTime.Compare looks at ticks only, not Kind. Setting the value already
                ' stored, including the default on a new instance, leaves the Specified flag False
                ' and the element unwritten. A differing value sets the flag, except Nothing,
                ' which clears it. Reading a local value and writing it back stores the converted
                ' UTC ticks when the local offset is non-zero.
                If (DateTime.Compare(Me.validFromField, value) <> 0) Then
                    validFromField = value
                    ' In Visual Basic, Nothing for a DateTime is DateTime.MinValue, so assigning
                    ' that value after any other clears the flag and leaves the element unwritten.
                    Me.validFromFieldSpecified = (value <> Nothing)
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlElement()>
        Public Property ValidTo() As DateTime
            Get
                Return Me.validToField.ToUniversalTime()
            End Get
            Set(ByVal value As DateTime)
                ' Same rules as ValidFrom: only a change in ticks is stored, a stored change sets
                ' ValidToSpecified, and assigning Nothing clears it.
                If (DateTime.Compare(Me.validToField, value) <> 0) Then
                    validToField = value
                    Me.validToFieldSpecified = (value <> Nothing)
                End If
            End Set
        End Property

        ''' <summary>
        ''' DataType time makes the serializer write only the time of day. With no Specified flag,
        ''' StartTime is written even while it still holds the default.
        ''' </summary>
        <System.Xml.Serialization.XmlElement(DataType:="time", ElementName:="StartTime")>
        Public Property StartTime() As DateTime
            Get
                Return Me.startTimeField.ToUniversalTime()
            End Get
            Set(ByVal value As DateTime)
                ' Because Compare looks only at ticks, a value with equal ticks but another Kind
                ' is not stored. Example: a stored Unspecified 10:00 stays Unspecified after
                ' assigning a Utc 10:00, so the getter still converts it as local time.
                If (DateTime.Compare(Me.startTimeField, value) <> 0) Then
                    Me.startTimeField = value
                End If
            End Set
        End Property

        <System.Xml.Serialization.XmlElement(DataType:="time", ElementName:="EndTime")>
        Public Property EndTime() As DateTime
            Get
                ' Read and write behave as for StartTime.
                Return Me.endTimeField.ToUniversalTime()
            End Get
            Set(ByVal value As DateTime)
                If (DateTime.Compare(Me.endTimeField, value) <> 0) Then
                    Me.endTimeField = value
                End If
            End Set
        End Property
    End Class

    Partial Public Class DailyTimePeriodSeries
        Inherits TimePeriodSeriesBase

    End Class

    Partial Public Class TimeRange
        Inherits TimePeriod

        ''' <summary>
        ''' TimeRange keeps its own start and end fields with the same store-on-change and
        ''' read-as-UTC rules as the series base. It has no Specified flags, so nothing suppresses
        ''' either element.
        ''' </summary>
        Private startField As DateTime

        Private endField As DateTime
        ''' <remarks/>
        <System.Xml.Serialization.XmlElement>
        Public Property Start() As DateTime
            Get
                Return Me.startField.ToUniversalTime()
            End Get
            Set(ByVal value As DateTime)
                If (DateTime.Compare(Me.startField, value) <> 0) Then
                    startField = value
                End If
            End Set
        End Property

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement()>
        Public Property [End]() As DateTime
            Get
                Return Me.endField.ToUniversalTime()
            End Get
            Set(ByVal value As DateTime)
                If (DateTime.Compare(Me.endField, value) <> 0) Then
                    endField = value
                End If
            End Set
        End Property
    End Class

    Partial Public Class AgeCategory

        ''' <remarks/>
        Public Sub New(ByVal Id As String, ByVal minAgeIncluded As Int64, ByVal maxAgeIncluded As Int64)
            ' The base constructors leave every bound at 0 and unflagged. This one stores both
            ' overall bounds as given and marks them, so New("A", 6, 15) writes MinAgeIncluded 6
            ' and MaxAgeIncluded 15, while the male and female bounds stay unwritten.
            MyBase.New()

            Me.MinAgeIncluded = minAgeIncluded
            Me.MaxAgeIncluded = maxAgeIncluded
            Me.Id = Id
            Me.MinAgeIncludedSpecified = True
            Me.MaxAgeIncludedSpecified = True

        End Sub
    End Class

End Namespace
