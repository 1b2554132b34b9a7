' Builds composite keys from a company code and a code, which the temporary publishing collections
' use for lookup. GTmpKey renders as "company-code". GTmpKeyProductCategory adds a product-type
' key and an optional validity category. GTmpKeyValidityCategory folds the usage count into its
' key and adds a duration and a law-control type.
Imports GBasic

Friend Class GTmpKey
    Inherits GBasic.GCodeAndCompany

    Public Sub New(ByVal CompanyCode As String, ByVal Code As String)
        ' The base constructor takes the code first and the company code second, so the arguments
        ' are swapped here. Keep that order in any new overload.
        MyBase.New(Code, CompanyCode)
    End Sub

    Public Sub New(ByVal cac As GBasic.GCodeAndCompany)
        MyBase.New(cac.Code, cac.CompanyCode)
    End Sub

    Public Sub New(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString)
        MyBase.New(Code.Value, CompanyCode.Value)
    End Sub

    Public Function GetCode() As GBasic.GBString
        Return New GBasic.GBString(Me.Code)
    End Function

    Public Function GetCompanyCode() As GBasic.GBString
        Return New GBasic.GBString(CompanyCode)
    End Function

    ''' <summary>
    ''' Example: company "C1" and code "T5" give "C1-T5".
    ''' </summary>
    Public Function GetKey() As String
        Return Me.CompanyCode + "-" + Me.Code
    End Function
End Class


Friend Class GTmpKeyProductCategory
    Inherits GTmpKey
    Public ProductType As GTmpKey
    Public Validity As GTmpKeyValidityCategory


    Public Sub New(ByVal CompanyCode As String, ByVal Code As String, ByVal ProductType As GTmpKey, ByVal Validity As GTmpKeyValidityCategory)
        MyBase.New(CompanyCode, Code)
        Me.ProductType = ProductType
        Me.Validity = Validity
    End Sub

End Class
Friend Class GTmpKeyValidityCategory
    Inherits GTmpKey

    Private _usage As Integer
    ''' <summary>
    ''' The default of 1 is always overwritten, because the only constructor assigns Duration.
    ''' </summary>
    Private _duration As Long = 1

    Public _durationType As GSDControl.GDeclaration.ELawControl = GSDControl.GDeclaration.ELawControl.cNolaw

    Public ReadOnly Property Usage() As Integer
        Get
            Return _usage
        End Get
    End Property

    Public ReadOnly Property Duration() As Long
        Get
            Return _duration
        End Get
    End Property

    Public ReadOnly Property DurationType() As GSDControl.GDeclaration.ELawControl
        Get
            Return _durationType
        End Get
    End Property

    Public Sub New(ByVal CompanyCode As String, ByVal Code As String, ByVal Usage As Integer, ByVal Duration As Long, ByVal DurationType As GSDControl.GDeclaration.ELawControl)
        MyBase.New(CompanyCode, Code)
        Me._usage = Usage
        Me._duration = Duration
        Me._durationType = DurationType
    End Sub

    Public Overrides Function ToString() As String
        Return Me.GetKey() + "-" & DurationType
    End Function

    ''' <summary>
    ''' This method is declared without Overrides, so it replaces the base GetKey only when called
    ''' through a GTmpKeyValidityCategory reference. Through a GTmpKey reference, the usage is left
    ''' out. Example: company "C1", code "D" and usage 3 give "C1-D3".
    ''' </summary>
    Public Function GetKey() As String
        Return Me.CompanyCode + "-" + Me.Code & Me.Usage
    End Function
End Class
