' Holds one exchange-rate record: two currencies, each identified by a currency code plus a
' company code, and a rate value between them. Every field starts as a new GBasic object, and each
' property setter replaces that field with the object it is given.
Option Strict Off
Option Explicit On
Friend Class GRate
    Private mvarCurrencyCode1 As New GBasic.GBString 'local copy
    Private mvarCurrencyCode2 As New GBasic.GBString 'local copy
    Private mvarCurrencyCompanyCode1 As New GBasic.GBString 'local copy
    Private mvarCurrencyCompanyCode2 As New GBasic.GBString 'local copy
    Private mvarRate As New GBasic.GBDouble 'local copy

    Public Property CurrencyCode1() As GBasic.GBString
        Get
Return mvarCurrencyCode1
        End Get
        Set(ByVal newVal As GBasic.GBString)
            mvarCurrencyCode1 = newVal
        End Set
    End Property

    Public Property CurrencyCode2() As GBasic.GBString
        Get
Return mvarCurrencyCode2
        End Get
        Set(ByVal newVal As GBasic.GBString)
            mvarCurrencyCode2 = newVal
        End Set
    End Property

    ''' <summary>
    ''' Holds the rate value relating currency 1 and currency 2, using the GBasic double type.
    ''' </summary>
    Public Property Rate_Renamed() As GBasic.GBDouble
        Get
Return mvarRate
        End Get
        Set(ByVal newVal As GBasic.GBDouble)
            mvarRate = newVal
        End Set
    End Property

    Public Property CurrencyCompanyCode1() As GBasic.GBString
        Get
Return mvarCurrencyCompanyCode1
        End Get
        Set(ByVal newVal As GBasic.GBString)
            mvarCurrencyCompanyCode1 = newVal
        End Set
    End Property

    Public Property CurrencyCompanyCode2() As GBasic.GBString
        Get
Return mvarCurrencyCompanyCode2
        End Get
        Set(ByVal newVal As GBasic.GBString)
            mvarCurrencyCompanyCode2 = newVal
        End Set
    End Property


End Class
