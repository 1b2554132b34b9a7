' Carries the ids and credentials sent with a request: contractor id, client id, user name and
' password, each a plain string property. XmlRoot lets XmlSerializer write it as a top-level
' element in its own XML namespace. A property left Nothing is omitted from the XML, and nothing
' here validates or transforms any value.
Imports System.Xml.Serialization

Namespace GWSDTACommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractorheader"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractorheader", IsNullable:=False)> _
Partial Public Class AuthenticationHeader

    Private contractorIdField As String

    Private clientIdField As String

    Private userNameField As String

    Private passwordField As String

    Public Property ContractorId() As String
        Get
            Return Me.contractorIdField
        End Get
        Set(ByVal value As String)
            Me.contractorIdField = value
        End Set
    End Property

    Public Property ClientId() As String
        Get
            Return Me.clientIdField
        End Get
        Set(ByVal value As String)
            Me.clientIdField = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return Me.userNameField
        End Get
        Set(ByVal value As String)
            Me.userNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Stored and serialized exactly as the text given, like the other three fields.
    ''' </summary>
    Public Property Password() As String
        Get
            Return Me.passwordField
        End Get
        Set(ByVal value As String)
            Me.passwordField = value
        End Set
    End Property
End Class
End Namespace
