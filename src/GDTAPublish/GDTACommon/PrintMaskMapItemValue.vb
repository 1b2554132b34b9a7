' Result side of a print mask map entry, paired with a PrintMaskMapItemKey in PrintMaskMapItem and
' holding a print mask id and a ticket media id.
Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class PrintMaskMapItemValue

    ''' <summary>
    ''' Both ids are plain strings with no format check, and a Nothing id is omitted from the XML.
    ''' </summary>
    Private printMaskIdField As String

    Private ticketMediaIdField As String

    Public Property PrintMaskId() As String
        Get
            Return Me.printMaskIdField
        End Get
        Set
            Me.printMaskIdField = value
        End Set
    End Property

    Public Property TicketMediaId() As String
        Get
            Return Me.ticketMediaIdField
        End Get
        Set
            Me.ticketMediaIdField = value
        End Set
    End Property
End Class
End Namespace
