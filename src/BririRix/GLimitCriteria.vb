' Holds one criterion of a limit: which reference criteria it tests, the comparison and the value,
' keyed by company and limit code. Describe and Show pass the criterion to GGlobal.MLimitCriteria
' and to a modal form.
Imports GBasic
Imports BririRix.GDeclaration

Class GLimitCriteria
    Private mvarCompanyCode As New GBString
    'local copy
    Private mvarLimit_Code As New GBString
    'local copy
    Private mvarCriteria As Short
    ''' <summary>
    ''' Comparison is kept as a Byte, so CByte in its setter throws on an enum value outside 0 to
    ''' 255. Criteria is kept as a Short in the same way.
    ''' </summary>
    Private mvarComparison As Byte
    Private mvarVal As New GBString
    'local copy
    Public Modified As Boolean
    Public RefCriteria As GRefCriteria

    Public Property CompanyCode() As GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarCompanyCode = value
        End Set
    End Property


    Public Property Limit_Code() As GBString
        Get
            Return mvarLimit_Code
        End Get
        Set(ByVal value As GBString)
            mvarLimit_Code = value
        End Set
    End Property


    Public Property Criteria() As ERefCriteria
        Get
            Return CType(mvarCriteria, ERefCriteria)
        End Get
        Set(ByVal value As ERefCriteria)
            mvarCriteria = CShort(value)
        End Set
    End Property


    Public Property Comparison() As EComparison
        Get
            Return CType(mvarComparison, EComparison)
        End Get
        Set(ByVal value As EComparison)
            mvarComparison = CByte(value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the Code setter in GLimit, every setter here stores the caller's object, so that
    ''' object is shared.
    ''' </summary>
    Public Property Val() As GBString
        Get
            Val = mvarVal
        End Get
        Set(ByVal value As GBString)
            mvarVal = value
        End Set
    End Property
    ''' <summary>
    ''' A new criterion starts with comparison value 2 unless it is set later.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarComparison = 2
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarLimit_Code = Nothing
        mvarVal = Nothing
        RefCriteria = Nothing
    End Sub

    Public Sub Describe()
        Call GGlobal.MLimitCriteria.Describe(Me)
    End Sub

    Public Sub Show()
        Dim frm As New frmLimitCriteria


        'Load form
        frm.LimitCriteria = Me
        frm.ShowDialog()

    End Sub
End Class
