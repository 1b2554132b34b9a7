' Defines XML-serializable data classes for a permission and contractor-message exchange: a value
' summary with localized location names, a request to block a permission, a request to update one,
' suspension details and a version pair. Each class stores its data in private backing fields
' behind plain get/set properties, and XmlSerializer reads and writes those properties by name, in
' the XML namespaces given in the type attributes. Optional value-type elements follow the
' serializer's XxxSpecified convention. A Boolean companion property marked XmlIgnore decides
' whether the element is written at all, and the serializer sets that companion to True when it
' reads the element. The product classes at the end declare no members and so carry no data.
Imports System.Xml.Serialization

Namespace GWSDTACommon
#Region "GdtaCommon class"
''' <summary>
''' ValueInfo groups a localized set of location names with three amounts. The XmlType attribute
''' binds it to the permission namespace, so any document read into it must use that same namespace
''' for the type to match.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
Public Class ValueInfo
    ''' <summary>
    ''' The location names are held as an array. When it is Nothing, no wrapper element is written;
    ''' an empty array writes an empty wrapper element.
    ''' </summary>
    Private locationNameField() As LocalizedText
    ''' <summary>
    ''' DefinedValue, ConsumedValue and RemainingValue are stored independently. No property derives
    ''' one from the others, so code that fills them must keep them consistent itself.
    ''' </summary>
    Private definedValueField As Value
    Private consumedValueField As Value
    Private remainingValueField As Value

    ''' <summary>
    ''' localizedName 
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property LocationName() As LocalizedText()
        Get
            ' Items are written inside a LocationName wrapper element, each in the common
            ' namespace rather than this type's own namespace. Because IsNullable is False, null
            ' entries are not written as nil elements.
            Return Me.locationNameField
        End Get
        Set(ByVal value As LocalizedText())
            Me.locationNameField = value
        End Set
    End Property

    Public Property DefinedValue() As Value
        Get
            Return Me.definedValueField
        End Get
        Set(ByVal value As Value)
            Me.definedValueField = value
        End Set
    End Property
    Public Property ConsumedValue() As Value
        Get
            Return Me.consumedValueField
        End Get
        Set(ByVal value As Value)
            Me.consumedValueField = value
        End Set
    End Property
    Public Property RemainingValue() As Value
        Get
            Return Me.remainingValueField
        End Get
        Set(ByVal value As Value)
            Me.remainingValueField = value
        End Set
    End Property
End Class

#Region "Permission"

#Region "BlockPermissionCallItem"

    '<xs:complexType name="blockPermissionCallItem">
    '<xs:sequence><!--Soll die nachfolgende Berechtigung gesperrt werden, so dass sie von einem Kontakt nicht genutzt werden kann?-->
    '<xs:element minOccurs="1" maxOccurs="1" name="PermissionSerialNumber" type="xs:string"/><!--Berechtigungsnummer im Kundenmanagement-->
    '<xs:element minOccurs="0" maxOccurs="1" name="ValidityStartDate" type="xs:dateTime"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="ValidityEndDate" type="xs:dateTime"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="Attributes" type="tns:attribute"/><!--Merkmale siehe <Attribute>-->
    '<xs:element minOccurs="0" maxOccurs="1" name="BlockingReason" type="tns:blockingReason"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="BlockingStartDate" type="xs:dateTime"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="PullCardInAtCheckIn" type="xs:boolean"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="PullCardInAtCheckOut" type="xs:boolean"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="CloseBarrierAtCheckIn" type="xs:boolean"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="CloseBarrierAtCheckOut" type="xs:boolean"/>
    '</xs:sequence>
    '</xs:complexType>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission"), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class BlockPermissionCallItem
        ''' <summary>
        ''' The schema marks this element as required. As a String it has no Specified flag, so
        ''' leaving it Nothing makes the serializer drop the element instead of raising an error
        ''' here.
        ''' </summary>
        Private permissionSerialNumberField As String
        ''' <summary>
        ''' Each Date, enum and Boolean field below is paired with a ...Specified flag because value
        ''' types cannot be Nothing. An unset Date still holds Date.MinValue, and it is written only
        ''' when its flag is True.
        ''' </summary>
        Private validityStartDateField As Date
        Private validityStartDateFieldSpecified As Boolean
        Private validityEndDateField As Date
        Private validityEndDateFieldSpecified As Boolean
        ''' <summary>
        ''' Attributes are optional. Nothing omits the whole Attributes element.
        ''' </summary>
        Private attributesField() As Attribute
        ''' <summary>
        ''' When BlockingReasonSpecified is False, no BlockingReason element is written, even though
        ''' the field always holds some value (its zero value if never set).
        ''' </summary>
        Private blockingReasonField As BlockingReasonEnum
        Private blockingReasonFieldSpecified As Boolean
        Private blockingStartDateField As Date
        Private blockingStartDateFieldSpecified As Boolean
        ''' <summary>
        ''' Example: to send an explicit false for PullCardInAtCheckIn, set PullCardInAtCheckIn =
        ''' False and PullCardInAtCheckInSpecified = True. With the flag left False, the element is
        ''' absent and the receiver sees no value at all, not false.
        ''' </summary>
        Private pullCardInAtCheckInField As Boolean
        Private pullCardInAtCheckInFieldSpecified As Boolean
        Private pullCardInAtCheckOutField As Boolean
        Private pullCardInAtCheckOutFieldSpecified As Boolean
        Private closeBarrierAtCheckInField As Boolean
        Private closeBarrierAtCheckInFieldSpecified As Boolean
        Private closeBarrierAtCheckOutField As Boolean
        Private closeBarrierAtCheckOutFieldSpecified As Boolean

        'Berechtigungsnummer im Kundenmanagement
        Public Property PermissionSerialNumber() As String
            Get
                Return Me.permissionSerialNumberField
            End Get
            Set(ByVal value As String)
                Me.permissionSerialNumberField = value
            End Set
        End Property
        Public Property ValidityStartDate() As Date
            Get
                Return Me.validityStartDateField
            End Get
            Set(ByVal value As Date)
                Me.validityStartDateField = value
            End Set
        End Property
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer still finds it by the
        ''' name pattern and uses it to decide whether ValidityStartDate is written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ValidityStartDateSpecified() As Boolean
            Get
                Return Me.validityStartDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validityStartDateFieldSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' ValidityEndDate is not checked against ValidityStartDate, so an end before the start
        ''' passes through unchanged.
        ''' </summary>
        Public Property ValidityEndDate() As Date
            Get
                Return Me.validityEndDateField
            End Get
            Set(ByVal value As Date)
                Me.validityEndDateField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ValidityEndDateSpecified() As Boolean
            Get
                Return Me.validityEndDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validityEndDateFieldSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' Items are serialized inside an Attributes wrapper, each item element in the common
        ''' namespace, and null entries are skipped rather than written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Attributes() As Attribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value As Attribute())
                Me.attributesField = value
            End Set
        End Property
        ''' <summary>
        ''' Setting BlockingReason does not change BlockingReasonSpecified. Both must be set, or the
        ''' value is left out of the output without any error.
        ''' </summary>
        Public Property BlockingReason() As BlockingReasonEnum
            Get
                Return Me.blockingReasonField
            End Get
            Set(ByVal value As BlockingReasonEnum)
                Me.blockingReasonField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property BlockingReasonSpecified() As Boolean
            Get
                Return Me.blockingReasonFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.blockingReasonFieldSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' BlockingStartDate is independent of the validity dates; nothing here requires it to fall
        ''' inside the validity range.
        ''' </summary>
        Public Property BlockingStartDate() As Date
            Get
                Return Me.blockingStartDateField
            End Get
            Set(ByVal value As Date)
                Me.blockingStartDateField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property BlockingStartDateSpecified() As Boolean
            Get
                Return Me.blockingStartDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.blockingStartDateFieldSpecified = value
            End Set
        End Property
        Public Property PullCardInAtCheckIn() As Boolean
            Get
                Return Me.pullCardInAtCheckInField
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckInField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property PullCardInAtCheckInSpecified() As Boolean
            Get
                Return Me.pullCardInAtCheckInFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckInFieldSpecified = value
            End Set
        End Property
        Public Property PullCardInAtCheckOut() As Boolean
            Get
                Return Me.pullCardInAtCheckOutField
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckOutField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property PullCardInAtCheckOutSpecified() As Boolean
            Get
                Return Me.pullCardInAtCheckOutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.pullCardInAtCheckOutFieldSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' The two CloseBarrier flags and the two PullCardIn flags are separate options, each with
        ''' its own Specified flag. Any combination of them may be sent.
        ''' </summary>
        Public Property CloseBarrierAtCheckIn() As Boolean
            Get
                Return Me.closeBarrierAtCheckInField
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckInField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property CloseBarrierAtCheckInSpecified() As Boolean
            Get
                Return Me.closeBarrierAtCheckInFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckInFieldSpecified = value
            End Set
        End Property
        Public Property CloseBarrierAtCheckOut() As Boolean
            Get
                Return Me.closeBarrierAtCheckOutField
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckOutField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property CloseBarrierAtCheckOutSpecified() As Boolean
            Get
                Return Me.closeBarrierAtCheckOutFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.closeBarrierAtCheckOutFieldSpecified = value
            End Set
        End Property
    End Class
#End Region

#Region "UpdatePermissionCallItem"
    '<xs:complexType name="updatePermissionCallItem">
    '<xs:sequence>
    '<xs:element minOccurs="1" maxOccurs="1" name="PermissionSerialNumber" type="xs:string"/>	
    '<xs:element minOccurs="0" maxOccurs="1" name="SuspendInfo" type="tns:suspendInfo"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="SetPermanentNeutral" type="xs:boolean"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="SetNeutralOnce" type="xs:boolean"/><!--ExpiryDate löschen-->	
    '<xs:element minOccurs="0" maxOccurs="1" name="NewExpiryDate" type="xs:dateTime"/>	
    '<xs:element minOccurs="0" maxOccurs="1" name="NewDisplayText" type="xs:string"/>	
    '<xs:element minOccurs="0" maxOccurs="1" name="UpdateIdentifications" type="xs:boolean"/>
    '<xs:element minOccurs="0" maxOccurs="unbounded" name="Identification" type="cmn:identification"/>
    '</xs:sequence>
    '</xs:complexType>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission"), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class UpdatePermissionCallItem
        ''' <summary>
        ''' Identifies the permission to change and is required. Like the other strings here, a
        ''' value of Nothing drops the element from the output.
        ''' </summary>
        Private permissionSerialNumberField As String
        ''' <summary>
        ''' SuspendInfo is a nested object without a Specified flag. Nothing means no suspend or
        ''' reactivate element is sent.
        ''' </summary>
        Private suspendInfoField As SuspendInfo
        ''' <summary>
        ''' SetPermanentNeutral and SetNeutralOnce are independent flags. This class does not stop
        ''' both from being specified in the same request.
        ''' </summary>
        Private setPermanentNeutralField As Boolean
        Private setPermanentNeutralFieldSpecified As Boolean
        Private setNeutralOnceField As Boolean
        Private setNeutralOnceFieldSpecified As Boolean
        ''' <summary>
        ''' NewValidityEndDate and NewExpiryDate each have their own Specified flag, so either one
        ''' can be sent alone.
        ''' </summary>
        Private newValidityEndDateField As Date
        Private newValidityEndDateFieldSpecified As Boolean
        Private newExpiryDateField As Date
        Private newExpiryDateFieldSpecified As Boolean
        ''' <summary>
        ''' A NewDisplayText of Nothing is omitted. An empty string is still written as an empty
        ''' element.
        ''' </summary>
        Private newDisplayTextField As String
        ''' <summary>
        ''' The UpdateIdentifications flag and the Identification array are set independently. The
        ''' class does not make either one depend on the other.
        ''' </summary>
        Private updateIdentificationsField As Boolean
        Private updateIdentificationsFieldSpecified As Boolean
        Private identificationField() As Identification

        'Berechtigungsnummer im Kundenmanagement
        Public Property PermissionSerialNumber() As String
            Get
                Return Me.permissionSerialNumberField
            End Get
            Set(ByVal value As String)
                Me.permissionSerialNumberField = value
            End Set
        End Property
        Public Property SuspendInfo() As SuspendInfo
            Get
                Return Me.suspendInfoField
            End Get
            Set(ByVal value As SuspendInfo)
                Me.suspendInfoField = value
            End Set
        End Property
        Public Property SetPermanentNeutral() As Boolean
            Get
                Return Me.setPermanentNeutralField
            End Get
            Set(ByVal value As Boolean)
                Me.setPermanentNeutralField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SetPermanentNeutralSpecified() As Boolean
            Get
                Return Me.setPermanentNeutralFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.setPermanentNeutralFieldSpecified = value
            End Set
        End Property
        Public Property SetNeutralOnce() As Boolean
            Get
                Return Me.setNeutralOnceField
            End Get
            Set(ByVal value As Boolean)
                Me.setNeutralOnceField = value
            End Set
        End Property

        ''' <summary>
        ''' As with the other flags, XmlIgnore hides this companion from the XML while the
        ''' serializer still uses it for SetNeutralOnce.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SetNeutralOnceSpecified() As Boolean
            Get
                Return Me.setNeutralOnceFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.setNeutralOnceFieldSpecified = value
            End Set
        End Property
        Public Property NewValidityEndDate() As Date
            Get
                Return Me.newValidityEndDateField
            End Get
            Set(ByVal value As Date)
                Me.newValidityEndDateField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property NewValidityEndDateSpecified() As Boolean
            Get
                Return Me.newValidityEndDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.newValidityEndDateFieldSpecified = value
            End Set
        End Property
        Public Property NewExpiryDate() As Date
            Get
                Return Me.newExpiryDateField
            End Get
            Set(ByVal value As Date)
                Me.newExpiryDateField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property NewExpiryDateSpecified() As Boolean
            Get
                Return Me.newExpiryDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.newExpiryDateFieldSpecified = value
            End Set
        End Property
        Public Property NewDisplayText() As String
            Get
                Return Me.newDisplayTextField
            End Get
            Set(ByVal value As String)
                Me.newDisplayTextField = value
            End Set
        End Property
        Public Property UpdateIdentifications() As Boolean
            Get
                Return Me.updateIdentificationsField
            End Get
            Set(ByVal value As Boolean)
                Me.updateIdentificationsField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property UpdateIdentificationsSpecified() As Boolean
            Get
                Return Me.updateIdentificationsFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.updateIdentificationsFieldSpecified = value
            End Set
        End Property
        ''' <summary>
        ''' XmlElement on an array flattens it: each item is written as a sibling Identification
        ''' element with no wrapper, which matches an unbounded repeated element. Nothing or an
        ''' empty array writes no Identification element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Identification")> _
        Public Property Identification() As Identification()
            Get
                Return Me.identificationField
            End Get
            Set(ByVal value As Identification())
                Me.identificationField = value
            End Set
        End Property
    End Class
#End Region

#Region "SuspendInfo"
    '<!--Soll die nachfolgende Berechtigung ausgesetzt oder wieder aktiviert werden?-->
    '<xs:complexType name="suspendInfo">
    '<xs:sequence>
    '<xs:element minOccurs="1" maxOccurs="1" name="Suspend" type="xs:boolean"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="SuspendBegin" type="xs:dateTime"/>
    '<xs:element minOccurs="0" maxOccurs="1" name="SuspendEnd" type="xs:dateTime"/>
    '</xs:sequence>
    '</xs:complexType>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission"), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class SuspendInfo
        ''' <summary>
        ''' Suspend is required and has no Specified flag, so it is always written, as false if it
        ''' was never set.
        ''' </summary>
        Private suspendField As Boolean
        ''' <summary>
        ''' SuspendBegin and SuspendEnd are optional and controlled by their own flags. Nothing
        ''' checks that the begin date comes before the end date.
        ''' </summary>
        Private suspendBeginField As Date
        Private suspendBeginFieldSpecified As Boolean
        Private suspendEndField As Date
        Private suspendEndFieldSpecified As Boolean

        Public Property Suspend() As Boolean
            Get
                Return Me.suspendField
            End Get
            Set(ByVal value As Boolean)
                Me.suspendField = value
            End Set
        End Property
        Public Property SuspendBegin() As Date
            Get
                Return Me.suspendBeginField
            End Get
            Set(ByVal value As Date)
                Me.suspendBeginField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SuspendBeginSpecified() As Boolean
            Get
                Return Me.suspendBeginFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.suspendBeginFieldSpecified = value
            End Set
        End Property
        Public Property SuspendEnd() As Date
            Get
                Return Me.suspendEndField
            End Get
            Set(ByVal value As Date)
                Me.suspendEndField = value
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SuspendEndSpecified() As Boolean
            Get
                Return Me.suspendEndFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.suspendEndFieldSpecified = value
            End Set
        End Property
    End Class
#End Region

#End Region

#Region "ContractorMessages"
''' <summary>
''' Version carries two required strings in the contractor-messages namespace. Both are reference
''' types, so a value left as Nothing is omitted rather than written empty.
''' </summary>
<System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Version
    '<xs:complexType name="version">
    '<xs:sequence>
    '    <xs:element minOccurs="1"  maxOccurs="1" name="ContractorSystemVersion"        type="xs:string"/><!--Version des Partnersystems-->
    '<xs:element minOccurs="1"  maxOccurs="1" name="DTAContractorInterfaceVersion"   type="xs:string"/><!--Dokumentenversion-->
    '</xs:sequence>
    '</xs:complexType> 

    Private contractorSystemVersionField As String
    Private dTAContractorInterfaceVersionField As String

    Public Property ContractorSystemVersion() As String
        Get
            Return Me.contractorSystemVersionField
        End Get
        Set(ByVal value As String)
            Me.contractorSystemVersionField = value
        End Set
    End Property
    Public Property DTAContractorInterfaceVersion() As String
        Get
            Return Me.dTAContractorInterfaceVersionField
        End Get
        Set(ByVal value As String)
            Me.dTAContractorInterfaceVersionField = value
        End Set
    End Property

End Class
#End Region

''' <summary>
''' DepositProduct and each product class after it declare no members, so an instance holds no data
''' and serializes as an empty element.
''' </summary>
Public Class DepositProduct
End Class

Public Class RefundProduct
End Class

Public Class PayLaterProduct
End Class

Public Class ProductVoucherProduct
End Class

Public Class VoucherProductItem
End Class

Public Class ValueVoucherProduct
End Class

Public Class ValuePurseProduct
End Class

Public Class RentalProduct
End Class

#End Region
End Namespace
