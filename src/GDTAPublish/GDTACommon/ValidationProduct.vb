' Ticket product that also carries validation data: a code, an optional type, an optional decimal
' value and a provider. It declares no constructor, so it gets the implicit one. That constructor
' calls TicketProduct's parameterless constructor, which starts Coding and Printing at True.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class ValidationProduct
    Inherits TicketProduct

    Private validationCodeField As String

    ''' <summary>
    ''' ValidationType is written only when ValidationTypeSpecified is True; setting the enum alone
    ''' leaves it out.
    ''' </summary>
    Private validationTypeField As ValidationTypeEnum

    Private validationTypeFieldSpecified As Boolean

    ''' <summary>
    ''' Paired with ValidationValueSpecified, so a value of 0 is sent only when the flag is True.
    ''' </summary>
    Private validationValueField As Decimal

    Private validationValueFieldSpecified As Boolean

    ''' <summary>
    ''' A Nothing provider omits the element from the XML.
    ''' </summary>
    Private validationProviderField As ValidationProvider

    Public Property ValidationCode() As String
        Get
            Return Me.validationCodeField
        End Get
        Set
            Me.validationCodeField = value
        End Set
    End Property

    Public Property ValidationType() As ValidationTypeEnum
        Get
            Return Me.validationTypeField
        End Get
        Set
            Me.validationTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ValidationTypeSpecified() As Boolean
        Get
            Return Me.validationTypeFieldSpecified
        End Get
        Set
            Me.validationTypeFieldSpecified = value
        End Set
    End Property

    Public Property ValidationValue() As Decimal
        Get
            Return Me.validationValueField
        End Get
        Set
            Me.validationValueField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ValidationValueSpecified() As Boolean
        Get
            Return Me.validationValueFieldSpecified
        End Get
        Set
            Me.validationValueFieldSpecified = value
        End Set
    End Property

    Public Property ValidationProvider() As ValidationProvider
        Get
            Return Me.validationProviderField
        End Get
        Set
            Me.validationProviderField = value
        End Set
    End Property
End Class
End Namespace
