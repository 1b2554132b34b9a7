' Holds the current and next season boundaries and a chip type code, both serialized in the
' contractor namespace. The four season dates are written as XML attributes of the Season element,
' with no Specified flags to suppress them.
Namespace GWSDTACommon

    ''' <remarks/>
    <Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")>
    Partial Public Class Season

        ''' <remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ActualSeasonStartDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property ActualSeasonEndDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property NextSeasonStartDate() As Date

        ''' <remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property NextSeasonEndDate() As Date

        ''' <remarks/>
        Public Sub New()
            ' No date is set here, so a fresh Season writes the default DateTime in all four
            ' attributes.
            MyBase.New()

        End Sub

    End Class

    ''' <remarks/>
    <Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")>
    Partial Public Class ContractorSystemChipType

        Private chipTypeCodeField As String

        ''' <remarks/>
        Public Property ChipTypeCode() As String
            Get
                Return Me.chipTypeCodeField
            End Get
            Set(ByVal value As String)
                Me.chipTypeCodeField = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the code directly. The parameterless constructor below is the one XmlSerializer
        ''' uses, and it leaves the code Nothing until read from XML.
        ''' </summary>
        Public Sub New(ByVal _chipTypeCode As String)
            MyBase.New()

            Me.chipTypeCodeField = _chipTypeCode

        End Sub

        ''' <remarks/>
        Public Sub New()
            MyBase.New()
        End Sub
    End Class

End Namespace
