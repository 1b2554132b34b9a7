' Merchandise product issued as a ticket. It adds coding, printing, photo, depot and predating
' options, a default ticket media, a validity category and a print mask map. The XmlInclude for
' ValidationProduct lets that subclass be written and read wherever a TicketProduct is declared.
Namespace GWSDTACommon
<System.Xml.Serialization.XmlInclude(GetType(ValidationProduct)), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class TicketProduct
    Inherits MerchandizeProduct

    Private codingField As Boolean

    Private printingField As Boolean

    ''' <summary>
    ''' Enum with no Specified flag, so it is always written.
    ''' </summary>
    Private photoRequiredField As NoOptionalMandatoryEnum

    Private depotPossibleField As Boolean

    Private predatingPossibleField As Boolean

    Private defaultTicketMediaIdField As String

    Private validityCategoryIdField As String

    ''' <summary>
    ''' Same item type as AdditionalProductItem.PrintMaskMap, written as a PrintMaskMap wrapper of
    ''' PrintMaskMapItem elements.
    ''' </summary>
    Private printMaskMapField() As PrintMaskMapItem

    ''' <summary>
    ''' DefaultValue(True) makes XmlSerializer omit Coding when it is True. On reading, a missing
    ''' element leaves the constructor's True in place, so only a False value needs to appear in the
    ''' XML to survive a round trip.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)>  _
    Public Property Coding() As Boolean
        Get
            Return Me.codingField
        End Get
        Set
            Me.codingField = value
        End Set
    End Property

    ''' <summary>
    ''' Printing follows the same rule: only False is written, and True comes back from the
    ''' constructor.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True)>  _
    Public Property Printing() As Boolean
        Get
            Return Me.printingField
        End Get
        Set
            Me.printingField = value
        End Set
    End Property

    Public Property PhotoRequired() As NoOptionalMandatoryEnum
        Get
            Return Me.photoRequiredField
        End Get
        Set
            Me.photoRequiredField = value
        End Set
    End Property

    Public Property DepotPossible() As Boolean
        Get
            Return Me.depotPossibleField
        End Get
        Set
            Me.depotPossibleField = value
        End Set
    End Property

    Public Property PredatingPossible() As Boolean
        Get
            Return Me.predatingPossibleField
        End Get
        Set
            Me.predatingPossibleField = value
        End Set
    End Property

    Public Property DefaultTicketMediaId() As String
        Get
            Return Me.defaultTicketMediaIdField
        End Get
        Set
            Me.defaultTicketMediaIdField = value
        End Set
    End Property

    Public Property ValidityCategoryId() As String
        Get
            Return Me.validityCategoryIdField
        End Get
        Set
            Me.validityCategoryIdField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)>  _
    Public Property PrintMaskMap() As PrintMaskMapItem()
        Get
            Return Me.printMaskMapField
        End Get
        Set
            Me.printMaskMapField = value
        End Set
    End Property

    ''' <summary>
    ''' This constructor sets Coding and Printing True, matching their DefaultValue attributes.
    ''' PhotoRequired stays at the enum's zero value.
    ''' </summary>
    Public Sub New(ByVal Id As String)
        ' Runs MerchandizeProduct(Id) first, which sets Id and clears
        ' ExternalContingentManagement, before the flags here are set.
        MyBase.New(Id)
        Me.codingField = True
        Me.printingField = True
    End Sub

    Public Sub New()
        MyBase.New()
        Me.codingField = True
        Me.printingField = True
        ' Only the parameterless constructor, which XmlSerializer uses when reading, assigns
        ' PhotoRequired and DepotPossible explicitly.
        Me.photoRequiredField = NoOptionalMandatoryEnum.no
        Me.depotPossibleField = False
    End Sub

End Class
End Namespace
