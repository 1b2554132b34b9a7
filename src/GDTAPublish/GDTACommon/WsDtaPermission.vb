' Holds the XML-serializable types describing access locations and permissions, including each
' permission's validity dates, localized location texts, used state and history of sales and
' access events. Data sits in private fields behind unvalidated get/set properties, and arrays and
' nested objects are stored by reference. Permission.HistoryList is typed as the MustInherit
' HistoryEntry, whose XmlInclude list lets SalesHistoryEntry and AccessHistoryEntry instances be
' written with xsi:type and read back as the matching subclass. Optional counters in
' AccessHistoryEntry are paired with XmlIgnore'd Specified flags that decide whether they are
' sent.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace GWSDTACommon
    ''' <summary>
    ''' Access location by ID with an online flag, declared in the contractor schema namespace.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
    Public Class AccessLocationItem
        Private accessLoccationIdField As String
        Private systemOnlineFlagField As Boolean

        Public Property AccessLoccationId() As String
            Get
                Return Me.accessLoccationIdField
            End Get
            Set(ByVal value As String)
                Me.accessLoccationIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Without a Specified flag, the online flag is written on every serialization and is False
        ''' unless set.
        ''' </summary>
        Public Property SystemOnlineFlag() As Boolean
            Get
                Return Me.systemOnlineFlagField
            End Get
            Set(ByVal value As Boolean)
                Me.systemOnlineFlagField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One permission: serial number, validity window, expiry date, localized location name and
    ''' description, validity category ID, used flag, event history and value information.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
    Public Class Permission

        Private serialNumberField As String

        ''' <summary>
        ''' ValidFrom, ValidTo and ExpiryDate have no Specified flags, so all three are serialized
        ''' and show Date.MinValue when never assigned rather than being left out.
        ''' </summary>
        Private validFromField As Date

        Private validToField As Date

        Private expiryDateField As Date

        ''' <summary>
        ''' Array of LocalizedText entries; Nothing means no element is written, and Nothing entries
        ''' inside the array are dropped.
        ''' </summary>
        Private validInLocationNameField() As LocalizedText

        Private validInLocationDescriptionField() As LocalizedText

        Private validityCategoryIdField As String

        Private isUsedField As Boolean

        Private historyListField() As HistoryEntry
        Private valueInfoListField() As ValueInfo

        Public Property SerialNumber() As String
            Get
                Return Me.serialNumberField
            End Get
            Set(ByVal value As String)
                Me.serialNumberField = value
            End Set
        End Property

        Public Property ValidFrom() As Date
            Get
                Return Me.validFromField
            End Get
            Set(ByVal value As Date)
                Me.validFromField = value
            End Set
        End Property

        Public Property ValidTo() As Date
            Get
                Return Me.validToField
            End Get
            Set(ByVal value As Date)
                Me.validToField = value
            End Set
        End Property

        Public Property ExpiryDate() As Date
            Get
                Return Me.expiryDateField
            End Get
            Set(ByVal value As Date)
                Me.expiryDateField = value
            End Set
        End Property

        ''' <summary>
        ''' Items are qualified with the common namespace rather than this type's permission
        ''' namespace; ValidInLocationDescription below follows the same rule.
        ''' </summary>
        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property ValidInLocationName() As LocalizedText()
            Get
                Return Me.validInLocationNameField
            End Get
            Set(ByVal value As LocalizedText())
                Me.validInLocationNameField = value
            End Set
        End Property

        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property ValidInLocationDescription() As LocalizedText()
            Get
                Return Me.validInLocationDescriptionField
            End Get
            Set(ByVal value As LocalizedText())
                Me.validInLocationDescriptionField = value
            End Set
        End Property

        Public Property ValidityCategoryId() As String
            Get
                Return Me.validityCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.validityCategoryIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized unconditionally and False by default.
        ''' </summary>
        Public Property IsUsed() As Boolean
            Get
                Return Me.isUsedField
            End Get
            Set(ByVal value As Boolean)
                Me.isUsedField = value
            End Set
        End Property

        ''' <summary>
        ''' Declared with the MustInherit element type, so each entry is a SalesHistoryEntry or
        ''' AccessHistoryEntry and is written with an xsi:type naming it. Nothing entries are
        ''' skipped.
        ''' </summary>
        <XmlArrayItem([IsNullable]:=False)> _
        Public Property HistoryList() As HistoryEntry()
            Get
                Return Me.historyListField
            End Get
            Set(ByVal value As HistoryEntry())
                Me.historyListField = value
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes valueInfoListField without the Me prefix, which refers to the same
        ''' field. Items take this type's namespace and Nothing entries are skipped.
        ''' </summary>
        <XmlArrayItem([IsNullable]:=False)> _
        Public Property ValueInfoList() As ValueInfo()
            Get
                Return valueInfoListField
            End Get
            Set(ByVal value As ValueInfo())
                valueInfoListField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Shared fields of a history event: ID, time and usage kind. MustInherit means only the two
    ''' XmlInclude'd subclasses are instantiated, and adding a third kind needs another XmlInclude
    ''' here.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission"), _
     XmlInclude(GetType(SalesHistoryEntry)), _
     XmlInclude(GetType(AccessHistoryEntry))> _
    Public MustInherit Class HistoryEntry

        Private idField As String

        Private usageTimeField As Date

        ''' <summary>
        ''' Enum without a Specified flag, so it is sent on every write and holds its zero value
        ''' when unset.
        ''' </summary>
        Private usageField As UsageEnum

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        Public Property UsageTime() As Date
            Get
                Return Me.usageTimeField
            End Get
            Set(ByVal value As Date)
                Me.usageTimeField = value
            End Set
        End Property

        Public Property Usage() As UsageEnum
            Get
                Return Me.usageField
            End Get
            Set(ByVal value As UsageEnum)
                Me.usageField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds no members. It exists so that xsi:type in the XML marks a sales event, as opposed to an
    ''' access event, and reading recreates the right class.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
    Public Class SalesHistoryEntry
        Inherits HistoryEntry
    End Class

    ''' <summary>
    ''' Access event that adds counters and the localized names and descriptions of the location
    ''' left and the location entered.
    ''' </summary>
    <Serializable(), _
     DebuggerStepThrough(), _
     GeneratedCode("xsd", "4.0.30319.1"), _
     DesignerCategory("code"), _
     XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
    Public Class AccessHistoryEntry
        Inherits HistoryEntry

        ''' <summary>
        ''' ULong counter that is sent only when ReleaseCounterSpecified is True and is 0 by
        ''' default.
        ''' </summary>
        Private releaseCounterField As ULong

        Private releaseCounterFieldSpecified As Boolean

        ''' <summary>
        ''' No Specified flag here, unlike the other two counters, so PassageCounter is always
        ''' written, as 0 when unset.
        ''' </summary>
        Private passageCounterField As ULong

        Private leftLocationNameField() As LocalizedText

        Private leftLocationDescriptionField() As LocalizedText

        Private enteredLocationNameField() As LocalizedText

        Private enteredLocationDescriptionField() As LocalizedText

        ''' <summary>
        ''' Optional like ReleaseCounter: it is gated by ChangedPointsSpecified and cannot go
        ''' negative as a ULong.
        ''' </summary>
        Private changedPointsField As ULong

        Private changedPointsFieldSpecified As Boolean

        Public Property ReleaseCounter() As ULong
            Get
                Return Me.releaseCounterField
            End Get
            Set(ByVal value As ULong)
                Me.releaseCounterField = value
            End Set
        End Property

        ''' <summary>
        ''' When reading, the serializer sets this flag to True only when a ReleaseCounter element
        ''' is present, so a False flag with counter 0 means the value was absent rather than zero.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ReleaseCounterSpecified() As Boolean
            Get
                Return Me.releaseCounterFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.releaseCounterFieldSpecified = value
            End Set
        End Property

        Public Property PassageCounter() As ULong
            Get
                Return Me.passageCounterField
            End Get
            Set(ByVal value As ULong)
                Me.passageCounterField = value
            End Set
        End Property

        ''' <summary>
        ''' Items are in the common namespace, as are those of the other three location text arrays,
        ''' and Nothing entries are skipped.
        ''' </summary>
        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property LeftLocationName() As LocalizedText()
            Get
                Return Me.leftLocationNameField
            End Get
            Set(ByVal value As LocalizedText())
                Me.leftLocationNameField = value
            End Set
        End Property

        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property LeftLocationDescription() As LocalizedText()
            Get
                Return Me.leftLocationDescriptionField
            End Get
            Set(ByVal value As LocalizedText())
                Me.leftLocationDescriptionField = value
            End Set
        End Property

        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property EnteredLocationName() As LocalizedText()
            Get
                Return Me.enteredLocationNameField
            End Get
            Set(ByVal value As LocalizedText())
                Me.enteredLocationNameField = value
            End Set
        End Property

        <XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", [IsNullable]:=False)> _
        Public Property EnteredLocationDescription() As LocalizedText()
            Get
                Return Me.enteredLocationDescriptionField
            End Get
            Set(ByVal value As LocalizedText())
                Me.enteredLocationDescriptionField = value
            End Set
        End Property

        Public Property ChangedPoints() As ULong
            Get
                Return Me.changedPointsField
            End Get
            Set(ByVal value As ULong)
                Me.changedPointsField = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set to True alongside ChangedPoints for the value to appear in the XML; a value
        ''' assigned without the flag is not written.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ChangedPointsSpecified() As Boolean
            Get
                Return Me.changedPointsFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.changedPointsFieldSpecified = value
            End Set
        End Property
    End Class

End Namespace
