' Holds one limit record, a named set of criteria for a company. Each persistence, lookup and
' query-building call goes to GGlobal.MLimit or GGlobal.MLimitCriteria with this instance as the
' argument. CriteriaList is filled by GetAllCriteria, and the query builders read the limit's
' state through MLimit.
Imports GBasic
Imports GBasic.GDeclaration
Imports BririRix.GDeclaration

Class GLimit

    Private mvarCompanyCode As New GBString
    'local copy
    Private mvarCode As New GBString
    'local copy
    Private mvarLabel As New GBString
    'local copy
    Private mvarComment As New GBString
    'local copy
    Public CriteriaList As New GCollectionGLimitCriteria


    ''' <summary>
    ''' The setter stores the caller's object itself, so later changes to that object show up here.
    ''' </summary>
    Public Property CompanyCode() As GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarCompanyCode = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike CompanyCode, the setter copies only the text into the object this limit owns, so the
    ''' caller's object stays independent. Label works the same way.
    ''' </summary>
    Public Property Code() As GBString
        Get
            Return mvarCode
        End Get
        Set(ByVal value As GBString)
            mvarCode.Value = value.Value
        End Set
    End Property


    Public Property Label() As GBString
        Get
            Return mvarLabel
        End Get
        Set(ByVal value As GBString)
            mvarLabel.Value = value.Value
        End Set
    End Property


    ''' <summary>
    ''' Stores the caller's object itself, like CompanyCode.
    ''' </summary>
    Public Property Comment() As GBString
        Get
            Return mvarComment
        End Get
        Set(ByVal value As GBString)
            mvarComment = value
        End Set
    End Property

    ''' <summary>
    ''' This instance is filled by MLimit.Find, and the result says whether a record was found.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean
        Find = GGlobal.MLimit.Find(CompanyCode, Code, Me)
    End Function

    Public Function GetAllCriteria() As Boolean
        'Purpose: Match MLimit with Me
        GetAllCriteria = GGlobal.MLimitCriteria.GetAllCriteriaFromLimit(Me)
    End Function


    ''' <summary>
    ''' GCommit is handed unchanged to MLimit, as in Update and Delete.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MLimit.AddNew(Me, GCommit)
    End Function


    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = GGlobal.MLimit.Update(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = GGlobal.MLimit.Delete(Me, GCommit)
    End Function

    Public Sub Show()
        Dim frm As New frmLimit

        'Load form
        frm.Limit = Me
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Moves the main form far above the screen while the modal limit form is open, then restores
    ''' its previous Top.
    ''' </summary>
    Public Sub Show(ByVal frmMain As Form)
        Dim t As Integer
        t = frmMain.Top
        frmMain.Top = -500000
        Me.Show()
        frmMain.Top = t
    End Sub

    ''' <summary>
    ''' Each query builder hands this limit, the criteria and the field name to MLimit and returns
    ''' its SQL fragment unchanged.
    ''' </summary>
    Public Function MakeQueryLimitNumeric(ByRef Criteria As ERefCriteria, ByRef Field As String, ByRef BaseType As EDBDriverType) As String
        MakeQueryLimitNumeric = GGlobal.MLimit.MakeQueryLimitNumeric(Me, Criteria, Field, BaseType)
    End Function

    Public Function MakeQueryLimit(ByRef Criteria As ERefCriteria, ByRef Field As String) As String
        MakeQueryLimit = GGlobal.MLimit.MakeQueryLimit(Me, Criteria, Field)
    End Function

    Public Function MakeQueryLimitBoolean(ByRef Criteria As ERefCriteria, ByRef Field As String, ByRef BaseType As EDBDriverType) As String
        MakeQueryLimitBoolean = GGlobal.MLimit.MakeQueryLimitBoolean(Me, Criteria, Field, BaseType)
    End Function

    Public Function MakeQueryLimitWithNull(ByRef Criteria As ERefCriteria, ByRef Field As String) As String
        MakeQueryLimitWithNull = GGlobal.MLimit.MakeQueryLimitWithNull(Me, Criteria, Field)
    End Function

    Public Function MakeQueryTicketLimit(ByVal baseType As EDBDriverType) As String
        MakeQueryTicketLimit = GGlobal.MLimit.MakeQueryTicketLimit(Me, baseType)
    End Function

    Public Function MakeQueryTs() As String
        MakeQueryTs = GGlobal.MLimit.MakeQueryTs(Me)
    End Function

    Public Function UseCriteria(ByRef Criteria As ERefCriteria) As Boolean
        UseCriteria = GGlobal.MLimit.UseCriteria(Me, Criteria)
    End Function
End Class
