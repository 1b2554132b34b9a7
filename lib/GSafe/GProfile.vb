''' <summary>
''' A profile of rights (Profile) of a company, and the services it allows (ProfileService). The
''' profiles of the company "CashDeskType" are the rights of each type of cash desk.
''' </summary>
Public Class GProfile

    Public CompanyCode As New GBString
    Public Code As New GBString
    Public Label As New GBString
    Public InsertDate As New GBDate
    Public UpdateDate As New GBDate

    ''' <summary>
    ''' The services that the profile allows, keyed by service code; filled by GSA.FindProfile.
    ''' </summary>
    Public CServices As New Collection

    ''' <summary>
    ''' True when the profile allows the service of this code.
    ''' </summary>
    Public Function Allow(ByVal ServiceCode As String) As Boolean
        Return CServices.Contains(ServiceCode)
    End Function

    ''' <summary>
    ''' Forgets the services loaded for the profile.
    ''' </summary>
    Public Sub Disconnect()
        CServices = New Collection
    End Sub

    ''' <summary>
    ''' With GCommit the write is its own transaction; without it, it joins the caller's.
    ''' </summary>
    Public Function AddNew(Optional ByVal GCommit As Boolean = False) As Boolean
        Dim Query As String = "INSERT INTO Profile (CompanyCode,Code,Label,InsertDate,UpdateDate) VALUES (" & CompanyCode.VBtoSQL() & "," & Code.VBtoSQL() & "," & Label.VBtoSQL()
        Query &= "," & InsertDate.DateTimeVBtoSQL() & "," & UpdateDate.DateTimeVBtoSQL() & ")"
        Return Execute(Query, GCommit)
    End Function

    Public Function Update(Optional ByVal GCommit As Boolean = False) As Boolean
        UpdateDate.Value = Now
        Dim Query As String = "UPDATE Profile SET Label=" & Label.VBtoSQL() & ",UpdateDate=" & UpdateDate.DateTimeVBtoSQL()
        Query &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal() & " AND Code" & Code.VBtoSQLEgal()
        Return Execute(Query, GCommit)
    End Function

    ''' <summary>
    ''' Removes the profile and the services it allows.
    ''' </summary>
    Public Function Delete(Optional ByVal GCommit As Boolean = False) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = GSGlobal.GSA.BeginTransaction()
        If OK Then OK = DeleteAllAutorisations()
        If OK Then OK = GSGlobal.GSA.ExecuteQuery("DELETE FROM Profile WHERE CompanyCode=? AND Code=?", CompanyCode.Value, Code.Value)
        If GCommit Then GSGlobal.GSA.EndTransaction(OK)
        Return OK
    End Function

    Private Function Execute(ByVal Query As String, ByVal GCommit As Boolean) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = GSGlobal.GSA.BeginTransaction()
        If OK Then OK = GSGlobal.GSA.ExecuteQuery(Query)
        If GCommit Then GSGlobal.GSA.EndTransaction(OK)
        Return OK
    End Function

    ''' <summary>
    ''' Gives the profile the service.
    ''' </summary>
    Public Function LinkAutorisation(ByVal Service As GService, Optional ByVal GCommit As Boolean = False) As Boolean
        Dim Query As String = "INSERT INTO ProfileService (Profile_CompanyCode,Profile_Code,Service_Code) VALUES (" & CompanyCode.VBtoSQL() & "," & Code.VBtoSQL() & "," & Service.Code.VBtoSQL() & ")"
        If Not Execute(Query, GCommit) Then Return False
        If Not CServices.Contains(Service.Code.Value) Then CServices.Add(Service, Service.Code.Value)
        Return True
    End Function

    Public Function DeleteAllAutorisations() As Boolean
        Dim Query As String = "DELETE FROM ProfileService WHERE Profile_CompanyCode" & CompanyCode.VBtoSQLEgal() & " AND Profile_Code" & Code.VBtoSQLEgal()
        If Not GSGlobal.GSA.ExecuteQuery(Query) Then Return False
        CServices = New Collection
        Return True
    End Function

    ''' <summary>
    ''' Gives the profile every service of Services (a collection of GService).
    ''' </summary>
    Public Function AddAllAutorisations(ByVal Services As Collection, Optional ByVal GCommit As Boolean = False) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = GSGlobal.GSA.BeginTransaction()
        For Each Service As GService In Services
            If OK Then OK = LinkAutorisation(Service)
        Next
        If GCommit Then GSGlobal.GSA.EndTransaction(OK)
        Return OK
    End Function

    ''' <summary>
    ''' Gives the profile the services of another profile.
    ''' </summary>
    Public Function CopyAllAutorisations(ByVal Source As GProfile) As Boolean
        Return AddAllAutorisations(Source.CServices)
    End Function

    ''' <summary>
    ''' Keeps, of the profile's services, those that Services (the services of its company) holds.
    ''' </summary>
    Public Function UpdateAllAutorisations(ByVal Services As Collection, ByVal GCommit As Boolean) As Boolean
        Dim OK As Boolean = True
        If GCommit Then OK = GSGlobal.GSA.BeginTransaction()
        Dim Kept As New List(Of GService)
        For Each Service As GService In CServices
            If Services.Contains(Service.Code.Value) Then Kept.Add(Service)
        Next
        If OK Then OK = DeleteAllAutorisations()
        For Each Service As GService In Kept
            If OK Then OK = LinkAutorisation(Service)
        Next
        If GCommit Then GSGlobal.GSA.EndTransaction(OK)
        Return OK
    End Function

End Class
