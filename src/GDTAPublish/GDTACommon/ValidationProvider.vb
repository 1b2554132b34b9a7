' Holds the three text details a ValidationProduct carries in its ValidationProvider property.
' They are plain fields behind pass-through properties that neither check nor change the values.
Namespace GWSDTACommon
''' <summary>
''' Provider details for a validation product. All three strings are optional elements and are left
''' out when Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")>  _
Public Class ValidationProvider

    Private idField As String

    Private nameField As String

    Private additionalNameField As String

    ''' <summary>
    ''' The setter stores the string as given, so an empty string is still written as an empty
    ''' element, unlike Nothing.
    ''' </summary>
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    ''' <summary>
    ''' This is independent of Name, and nothing here requires Name to be set alongside it.
    ''' </summary>
    Public Property AdditionalName() As String
        Get
            Return Me.additionalNameField
        End Get
        Set
            Me.additionalNameField = value
        End Set
    End Property
End Class
End Namespace
