' Describes a contractor as an XML document, together with the Currency type it refers to. The
' contractor carries identity and localized texts, language, currency and chip-type sets,
' supported manufacturers, a calculation rule, the season and access locations. serialize and
' deserialize hand the whole object graph to an XmlManager built for the Contractor type. clean
' walks an object by reflection, replacing empty generic collections with Nothing. It recurses
' into collection elements and into properties whose type lies in the namespace of
' GDTACommon.Contractor.
Imports System.Reflection
Imports System.Collections

Namespace GWSDTACommon


    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")>
    Partial Public Class Contractor


        ''' <remarks/>
        Public Property ContractorId() As String

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common",
                                               IsNullable:=False)>
        Public Property ContractorName() As LocalizedText()


        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common",
                                               IsNullable:=False)>
        Public Property ContractorDescription() As LocalizedText()


        ''' <remarks/>
        Public Property DefaultLanguage() As LanguageCodeEnum

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem("LanguageSet", IsNullable:=False)>
        Public Property SupportedLanguageSet() As LanguageCodeEnum()
        ''' <remarks/>
        Public Property DefaultCurrency() As Currency

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem("CurrencySet", IsNullable:=False)>
        Public Property SupportedCurrencySet() As Currency()

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem(IsNullable:=False)>
        Public Property SupportedChipTypeSet() As ContractorSystemChipType()

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem("FlexSpaceManufacturer",
        [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common",
        IsNullable:=False)>
        Public Property SupportedManufacturers() As String()

        ''' <remarks/>
        Public Property DefaultCalculationRule() As CalculationCodeEnum

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property DefaultCalculationRuleSpecified() As Boolean

        ''' <remarks/>
        Public Property Season() As Season

        ''' <remarks/>
        <System.Xml.Serialization.XmlArrayItem(IsNullable:=False)>
        Public Property AccessLocations() As LocationDescriptor()

#Region "Methods"


        ''' <summary>
        ''' Converts obj into XML text returned through the ByRef xml argument; the Boolean result
        ''' is whatever XmlManager.serialize reports.
        ''' </summary>
        Public Shared Function serialize(ByVal obj As Contractor,
                                         ByRef xml As String) As Boolean

            Dim manager As New XmlManager(GetType(Contractor))

            Return manager.serialize(obj,
                                     xml)

        End Function

        ''' <summary>
        ''' Reverse of serialize: parses xml and places the resulting Contractor in the ByRef obj
        ''' argument, again passing on the XmlManager result.
        ''' </summary>
        Public Shared Function deserialize(ByVal xml As String,
                                           ByRef obj As Contractor) As Boolean

            Dim manager As New XmlManager(GetType(Contractor))

            Return manager.deserialize(xml,
                                       obj)

        End Function

        ' Sets all generic collections with 0 elements to Nothing and walks
        ' into all properties whose type is defined in the common dta namespace.

        Public Shared Sub clean(ByVal o As Object)

            Dim type As Type,
                propertyInfoArray() As PropertyInfo

            ' o must not be Nothing, because GetType is called on it before any check.
            type = o.GetType()
            ' GetProperties returns only public properties, so anything held only in private
            ' fields is neither inspected nor changed.
            propertyInfoArray = type.GetProperties()

            For Each propertyInfo As PropertyInfo In propertyInfoArray

                ' Account for collections
                If propertyInfo.PropertyType.Namespace.StartsWith("System.Collections.Generic") Then

                    ' The namespace test alone would also match generic types that cannot be
                    ' enumerated; this check limits the work to IEnumerable values. Example: a
                    ' List(Of String) property passes both tests, while a Boolean property
                    ' (namespace System) matches neither branch and is left alone.
                    If (GetType(IEnumerable).IsAssignableFrom(propertyInfo.PropertyType)) Then

                        Dim propertyValue As IEnumerable
                        Dim enumerator As IEnumerator

                        ' TryCast yields Nothing when the property holds no collection, and that
                        ' case is skipped.
                        propertyValue = TryCast(propertyInfo.GetValue(o, Nothing), IEnumerable)

                        If Not propertyValue Is Nothing Then

                            enumerator = propertyValue.GetEnumerator()
                            ' Reset positions the enumerator before the first element, so the
                            ' MoveNext test below asks whether the collection has any element at
                            ' all.
                            enumerator.Reset()

                            ' Set this field to Nothing if 
                            ' it is from type IEnumerable and
                            ' there are no elements in it
                            If Not enumerator.MoveNext() Then

                                ' An empty collection becomes Nothing so the serializer omits the
                                ' element rather than writing an empty wrapper for it.
                                propertyInfo.SetValue(o,
                                                      Nothing,
                                                      Nothing)
                            Else

                                ' The MoveNext test above already consumed the first element;
                                ' resetting again lets the loop visit it too.
                                enumerator.Reset()

                                ' Account for collections of collections
                                While enumerator.MoveNext()
                                    ' Each element is cleaned in turn, so empty lists nested
                                    ' inside list items are also replaced with Nothing.
                                    clean(enumerator.Current)
                                End While

                            End If

                        End If

                    End If

                ElseIf propertyInfo.PropertyType.Namespace.StartsWith(GetType(GDTACommon.Contractor).Namespace) Then

                    ' Account for children which would not be serialized when in same namespace as the parent (o)
                    Dim propertyValue = propertyInfo.GetValue(o, Nothing)

                    ' Unset child objects are skipped.
                    If (Not propertyValue Is Nothing) Then

                        ' Recursion repeats the same pass on the child, so empty collections at
                        ' any depth below a common-namespace type are cleared.
                        clean(propertyValue)

                    End If


                End If


            Next propertyInfo

        End Sub


#End Region


    End Class   ' Contractor

    ''' <remarks/>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.1"),
     System.Xml.Serialization.XmlType([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")>
    Public Class Currency

        ''' <remarks/>
        Public Property CurrencyCode() As CurrencyCodeEnum

        ''' <remarks/>
        Public Property RoundingRule() As RoundingRuleCodeEnum

        ''' <remarks/>
        Public Property RoundingPrecision() As Decimal

        ''' <remarks/>
        <System.Xml.Serialization.XmlElement("Currency")>
        Public Property Currency1() As String

        ''' <remarks/>
        Public Property FractionalCurrency() As String

        ''' <remarks/>
        Public Property DigitsAfterDecimalPoint() As Integer

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property DigitsAfterDecimalPointSpecified() As Boolean

        ''' <remarks/>
        Public Property FractionalUnit() As Integer

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property FractionalUnitSpecified() As Boolean

        ''' <remarks/>
        Public Property ForeignCurrencyIndex() As ULong

        ''' <remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ForeignCurrencyIndexSpecified() As Boolean

        ''' <remarks/>
        Public Sub New()
            ' DigitsAfterDecimalPoint, FractionalUnit and ForeignCurrencyIndex are written only
            ' when their flags are True, and a fresh instance leaves those flags False. The code
            ' and rounding settings have no such flags. The Currency1 property appears in the XML
            ' under the element name Currency.
            MyBase.New()
        End Sub
    End Class   ' Currency

End Namespace
