Namespace GWSDTACommon

    ' The members of the inventory and contact types that the catalogue import (034) reads, in
    ' the form of the generated types they extend. Where the type already carries the value under
    ' another name, the member reads that one and is not serialized a second time.

    Partial Public Class Contractor

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property Id() As String
            Get
                Return Me.ContractorId
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property Name() As LocalizedText()
            Get
                Return Me.ContractorName
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property DefaultLanguageCode() As LanguageCodeEnum
            Get
                Return Me.DefaultLanguage
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property SupportedCurrencies() As Currency()
            Get
                Return Me.SupportedCurrencySet
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property SeasonStartDate() As Date
            Get
                Return Me.Season.ActualSeasonStartDate
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property SeasonStartDateSpecified() As Boolean
            Get
                Return Me.Season IsNot Nothing
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property SeasonEndDate() As Date
            Get
                Return Me.Season.ActualSeasonEndDate
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property SeasonEndDateSpecified() As Boolean
            Get
                Return Me.Season IsNot Nothing
            End Get
        End Property
    End Class

    Partial Public Class PriceList

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property PriceListItems() As PriceListItem()
            Get
                Return Me.PriceListItem
            End Get
        End Property
    End Class

    Partial Public Class Product

        Private activeField As Boolean

        Public Property Active() As Boolean
            Get
                Return Me.activeField
            End Get
            Set(ByVal value As Boolean)
                Me.activeField = value
            End Set
        End Property
    End Class

    Partial Public Class B2BContact

        Private addressIdsField() As String

        <System.Xml.Serialization.XmlArrayItemAttribute("AddressId", IsNullable:=False)> _
        Public Property AddressIds() As String()
            Get
                Return Me.addressIdsField
            End Get
            Set(ByVal value As String())
                Me.addressIdsField = value
            End Set
        End Property
    End Class

    Partial Public Class Address

        Private idField As String

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property
    End Class
    Partial Public Class NotTimePeriodNode

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property TimePeriodId() As String
            Get
                Return Me.OperandID
            End Get
        End Property
    End Class

    Partial Public Class OrTimePeriodNode

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property TimePeriod1Id() As String
            Get
                Return Me.Operand1ID
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property TimePeriod2Id() As String
            Get
                Return Me.Operand2ID
            End Get
        End Property
    End Class

    Partial Public Class AndTimePeriodNode

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property TimePeriod1Id() As String
            Get
                Return Me.Operand1ID
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ReadOnly Property TimePeriod2Id() As String
            Get
                Return Me.Operand2ID
            End Get
        End Property
    End Class
End Namespace
