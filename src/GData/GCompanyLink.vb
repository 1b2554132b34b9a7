' Holds a link between two company codes together with two flags, and passes each persistence
' request to GGlobal.MCompany. Every method hands this instance and the caller's GCommit value to
' a matching MCompany routine and returns that routine's Boolean unchanged. No validation or state
' change happens in this class itself. Find takes the two codes separately and passes this
' instance as the third argument, so a lookup works on an existing object rather than producing a
' new one.
Imports GBasic.TypeBasic
Imports GSafe
Imports GDevice


Public Class GCompanyLink

    '-- Constructor 
    Public Sub New()
    End Sub

#Region "Member variables"
    ' local copy
    Private mvarCompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Each field starts as a fresh instance from As New, so a new link never exposes Nothing
    ''' through its properties unless a setter is given Nothing.
    ''' </summary>
    Private mvarSupplierCompany_Code As New GBasic.GBString
    Private mvarUseConfigData As New GBasic.GBBoolean
    Private mvarUseExploitationData As New GBasic.GBBoolean
#End Region

#Region "Properties"


    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property SupplierCompany_Code() As GBasic.GBString
        Get
            SupplierCompany_Code = mvarSupplierCompany_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupplierCompany_Code = Value
        End Set
    End Property

    Public Property UseConfigData() As GBasic.GBBoolean
        Get
            UseConfigData = mvarUseConfigData
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarUseConfigData = Value
        End Set
    End Property

    Public Property UseExploitationData() As GBasic.GBBoolean
        Get
            UseExploitationData = mvarUseExploitationData
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarUseExploitationData = Value
        End Set
    End Property


#End Region

#Region "Methods"
    '==========================================================================
    'Method : AddNew
    'Purpose : Interface in between GData and GCollection 
    'Input : GCommit
    'Return : True / False
    '==========================================================================
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        ' The result is whatever AddNewCompanyLink reports; no field is checked beforehand, so
        ' empty codes reach the collection layer unchanged.
        AddNew = GGlobal.MCompany.AddNewCompanyLink(Me, GCommit)
    End Function

    '==========================================================================
    'Method : Update
    'Purpose : Interface in between GData and GCollection 
    'Input : GCommit
    'Return : True / False
    '==========================================================================
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        ' GCommit is forwarded as received; this method neither reads nor changes it.
        Update = GGlobal.MCompany.UpdateCompanyLink(Me, GCommit)
    End Function

    '==========================================================================
    'Method : Delete
    'Purpose : Interface in between GData and GCollection 
    'Input : GCommit
    'Return : True / False
    '==========================================================================
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = GGlobal.MCompany.DeleteCompanyLink(Me, GCommit)
    End Function

    '==========================================================================
    'Method : Find
    'Purpose : Interface in between GData and GCollection 
    'Input : O_companyCode, D_companyCode
    'Return : True / False
    '==========================================================================
    Public Function Find(ByVal O_companyCode As GBasic.GBString, ByVal D_companyCode As GBasic.GBString) As Boolean
        ' The search keys come from the two arguments rather than from this instance's CompanyCode
        ' and SupplierCompany_Code properties, and the instance itself is passed after both keys.
        Find = GGlobal.MCompany.FindCompanyLink(O_companyCode, D_companyCode, Me)
    End Function

#End Region


End Class
