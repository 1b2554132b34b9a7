' Pairs a language code with a text string; arrays of these carry the names and descriptions of
' attributes and products.
Imports System.Xml.Serialization

Namespace GWSDTACommon

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Partial Public Class LocalizedText

    Private languageCodeField As LanguageCodeEnum

    Private textField As String

    ''' <summary>
    ''' An enum with no Specified companion, so it is always written; an instance whose code was
    ''' never set writes the enum's zero value.
    ''' </summary>
    Public Property LanguageCode() As LanguageCodeEnum
        Get
            Return Me.languageCodeField
        End Get
        Set(ByVal value As LanguageCodeEnum)
            Me.languageCodeField = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return Me.textField
        End Get
        Set(ByVal value As String)
            Me.textField = value
        End Set
    End Property

    ''' <summary>
    ''' Convenience constructor that stores both values unchecked; the empty one below stays for the
    ''' serializer.
    ''' </summary>
    Public Sub New(ByVal languageCode As LanguageCodeEnum, ByVal text As String)
        Me.languageCodeField = languageCode
        Me.textField = text
    End Sub

    Public Sub New()

    End Sub
End Class
End Namespace
