''' <summary>
''' represents a single catalog in the list obtained via GClub.GetCatalogList
''' (used by configuration window)
''' </summary>
Public Class Catalog

    Private _id As String
    Private _name As String
    Private _saleEnabled As Boolean

    ''' <summary>
    ''' Only this assembly creates catalogs, and their values cannot change after construction.
    ''' </summary>
    Friend Sub New(id As String, name As String, saleEnabled As Boolean)
        Me._id = id
        Me._name = name
        Me._saleEnabled = saleEnabled
    End Sub

    ''' <summary>
    ''' returns "ENGLISH NAME" (only at the moment, no real multilanguage support is provided 
    ''' by INZert server)
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return Me._name
        End Get
    End Property

    Public ReadOnly Property Id() As String
        Get
            Return Me._id
        End Get
    End Property

    Public ReadOnly Property SaleEnabled() As Boolean
        Get
            Return Me._saleEnabled
        End Get
    End Property

    ''' <summary>
    ''' Display text as "Name (Id)", for example "Main (12)".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name & " (" & Me.Id & ")"
    End Function
End Class
