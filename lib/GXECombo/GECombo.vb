''' <summary>
''' The combo of the texts of one domain of a message catalogue: its items are the codes of Domain
''' in DatabaseName (the catalogue file, read from the message database as GBasic.GMMessage does)
''' in Language, labelled by their text, limited by CodeLimit (a condition on Code) and ordered by
''' OrderBy (on Code or Label; by code when empty), with an empty item first when EmptyAllowed.
''' The list is read again whenever one of these is set, once DatabaseName and Language are given.
''' BoundText is the selected code.
''' </summary>
Public Class GECombo
    Inherits GXComboBox.GComboBox

    Private mDatabaseName As String = ""
    Private mDomain As Integer
    Private mLanguage As String = ""
    Private mEmptyAllowed As Boolean
    Private mCodeLimit As String = ""
    Private mOrderBy As String = ""

    Public Property DatabaseName() As String
        Get
            Return mDatabaseName
        End Get
        Set(ByVal value As String)
            mDatabaseName = If(value, "")
            LoadTexts()
        End Set
    End Property

    Public Property Domain() As Integer
        Get
            Return mDomain
        End Get
        Set(ByVal value As Integer)
            mDomain = value
            LoadTexts()
        End Set
    End Property

    Public Property Language() As String
        Get
            Return mLanguage
        End Get
        Set(ByVal value As String)
            mLanguage = If(value, "")
            LoadTexts()
        End Set
    End Property

    Public Property EmptyAllowed() As Boolean
        Get
            Return mEmptyAllowed
        End Get
        Set(ByVal value As Boolean)
            mEmptyAllowed = value
            LoadTexts()
        End Set
    End Property

    Public Property CodeLimit() As String
        Get
            Return mCodeLimit
        End Get
        Set(ByVal value As String)
            mCodeLimit = If(value, "")
            LoadTexts()
        End Set
    End Property

    Public Property OrderBy() As String
        Get
            Return mOrderBy
        End Get
        Set(ByVal value As String)
            mOrderBy = If(value, "")
            LoadTexts()
        End Set
    End Property

    Private Sub LoadTexts()
        If mDatabaseName = "" OrElse mLanguage = "" Then Return
        Dim catalogue As String = IO.Path.GetFileNameWithoutExtension(mDatabaseName.Replace("\"c, "/"c))
        Dim query As String = "SELECT Code, Label FROM (SELECT Code, Text AS Label FROM Message WHERE Catalogue = ? AND Domain = ? AND Language = ?) m"
        If mCodeLimit <> "" Then query &= " WHERE " & mCodeLimit
        query &= " ORDER BY " & If(mOrderBy = "", "Code", mOrderBy)
        LoadQuery(GBasic.GMMessage.MessageDSN, query, "Code", "Label", New Object() {catalogue, mDomain, mLanguage}, mEmptyAllowed)
    End Sub

End Class
