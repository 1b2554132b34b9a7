' Persists site profiles in SiteProfile, with their child rows in SiteProfileItem linked by
' SiteProfileCode. Items are never updated in place: adding inserts the parent and then each item,
' updating rewrites the parent and replaces all its items, and deleting removes the items before
' the parent. The write methods share one transaction when GCommit is set. FindSiteProfile
' rebuilds a profile from both tables and returns Nothing if any step fails.
Imports GBasic

Class GMSiteProfile
    ''' <summary>
    ''' Inserts the profile row, then each item in list order. The first failed item stops the loop,
    ''' and the overall result is passed to EndTransaction.
    ''' </summary>
    Public Function AddNewSiteProfile(ByVal siteProfile As GSiteProfile, ByVal GCommit As Boolean) As Boolean
        Dim success As Boolean = True
        Dim sql As String
        sql = "INSERT INTO SiteProfile (Code,Label,CRMPhotoPath,SharedDataPath)"
        sql = sql & " VALUES ("
        sql = sql & GBasic.GBString.VBtoSQL(siteProfile.Code)
        sql = sql & "," & GBasic.GBString.VBtoSQL(siteProfile.Label)
        sql = sql & "," & GBasic.GBString.VBtoSQL(siteProfile.CRMPhotoPath)
        sql = sql & "," & GBasic.GBString.VBtoSQL(siteProfile.SharedDataPath)
        sql = sql & ")"

        If GCommit Then success = GGlobal.MDB.BeginTransaction
        If success Then success = GGlobal.MDB.ExecuteQuery(sql)
        ' A profile whose Items list is Nothing is stored with no item rows.
        If success AndAlso Not siteProfile.Items Is Nothing Then
            For Each item In siteProfile.Items
                success = AddNewSiteProfileItem(siteProfile, item)
                If Not success Then Exit For
            Next
        End If
        If GCommit Then Call GGlobal.MDB.EndTransaction(success)

        If Not success Then
            GGlobal.GDI.Error.Class = Me.GetType.Name
            GGlobal.GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GGlobal.GDI.Error.Info = siteProfile.Code
        End If

        Return success
    End Function

    ''' <summary>
    ''' Inserts one item under the profile's Code. The ItemType and DatabaseType enums are stored as
    ''' their integer values.
    ''' </summary>
    Private Function AddNewSiteProfileItem(ByVal siteProfile As GSiteProfile, ByVal item As GSiteProfileItem) As Boolean
        Dim sql As String
        sql = "INSERT INTO SiteProfileItem (SiteProfileCode,ItemType,Enabled,DatabaseType,ServerName)"
        sql = sql & " VALUES ("
        sql = sql & GBasic.GBString.VBtoSQL(siteProfile.Code)
        sql = sql & "," & CInt(item.ItemType)
        sql = sql & "," & GBasic.GBBoolean.VBtoSQL(item.Enabled, GGlobal.MDB.BaseType)
        sql = sql & "," & CInt(item.DatabaseType)
        sql = sql & "," & GBasic.GBString.VBtoSQL(item.ServerName)
        sql = sql & ")"
        Return GGlobal.MDB.ExecuteQuery(sql)
    End Function

    ''' <summary>
    ''' Code identifies the row and is not itself changed. Label and both paths are overwritten.
    ''' </summary>
    Public Function UpdateSiteProfile(ByVal siteProfile As GSiteProfile, ByVal GCommit As Boolean) As Boolean
        Dim success As Boolean = True
        Dim sql As String

        sql = " UPDATE SiteProfile SET "
        sql = sql & "  Label=" & GBasic.GBString.VBtoSQL(siteProfile.Label)
        sql = sql & ", CRMPhotoPath=" & GBasic.GBString.VBtoSQL(siteProfile.CRMPhotoPath)
        sql = sql & ", SharedDataPath=" & GBasic.GBString.VBtoSQL(siteProfile.SharedDataPath)
        sql = sql & " WHERE Code" & GBasic.GBString.VBtoSQLEgal(siteProfile.Code)

        If GCommit Then success = GGlobal.MDB.BeginTransaction
        If success Then success = GGlobal.MDB.ExecuteQuery(sql)
        ' Existing items are deleted and then re-inserted from siteProfile.Items, so after a
        ' successful call the stored items match the list exactly. An Items list of Nothing leaves
        ' the profile with no items.
        If success Then success = DeleteAllSiteProfileItems(siteProfile.Code)
        If success AndAlso Not siteProfile.Items Is Nothing Then
            For Each item In siteProfile.Items
                success = AddNewSiteProfileItem(siteProfile, item)
                If Not success Then Exit For
            Next
        End If
        If GCommit Then Call GGlobal.MDB.EndTransaction(success)

        If Not success Then
            GGlobal.GDI.Error.Class = Me.GetType.Name
            GGlobal.GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GGlobal.GDI.Error.Info = siteProfile.Code
        End If

        UpdateSiteProfile = success
    End Function

    ''' <summary>
    ''' Deletes the profile and all of its items, in that dependency order.
    ''' </summary>
    Public Function DeleteSiteProfile(ByVal siteProfile As GSiteProfile, ByVal GCommit As Boolean) As Boolean
        Dim success As Boolean = True
        Dim sql As String

        sql = " DELETE FROM SiteProfile "
        sql = sql & " WHERE Code" & GBasic.GBString.VBtoSQLEgal(siteProfile.Code)

        If GCommit Then success = GGlobal.MDB.BeginTransaction
        ' Items go first so that no SiteProfileItem row is left pointing to a removed profile. If
        ' this step fails, the profile delete is skipped.
        If success Then success = DeleteAllSiteProfileItems(siteProfile.Code)
        If success Then success = GGlobal.MDB.ExecuteQuery(sql)

        If GCommit Then Call GGlobal.MDB.EndTransaction(success)

        If Not success Then
            GGlobal.GDI.Error.Class = Me.GetType.Name
            GGlobal.GDI.Error.Method = System.Reflection.MethodInfo.GetCurrentMethod.Name
            GGlobal.GDI.Error.Info = siteProfile.Code
        End If

        DeleteSiteProfile = success
    End Function

    ''' <summary>
    ''' Removes every item of the given profile. A profile with no items still succeeds if the
    ''' statement itself succeeds.
    ''' </summary>
    Private Function DeleteAllSiteProfileItems(ByVal siteProfileCode As String) As Boolean
        Dim sql As String
        sql = " DELETE FROM SiteProfileItem "
        sql = sql & " WHERE SiteProfileCode" & GBasic.GBString.VBtoSQLEgal(siteProfileCode)
        Return GGlobal.MDB.ExecuteQuery(sql)
    End Function

    ''' <summary>
    ''' Returns Nothing when either query fails, when no profile row matches, or when its items
    ''' cannot be read. Only the not-found case records an info-level error here.
    ''' </summary>
    Public Function FindSiteProfile(ByVal Code As String) As GSiteProfile
        Dim sql As String
        sql = "SELECT * FROM SiteProfile"
        sql = sql & " WHERE Code" & GBasic.GBString.VBtoSQLEgal(Code)

        Dim Result As GBasic.GMDBResultSet = Nothing
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(sql, Result) Then
            FindSiteProfile = Nothing
            Exit Function
        End If

        Dim siteProfile As GData.GSiteProfile = Nothing
        ' An empty result is reported at info level rather than as an error, and the result set is
        ' closed before returning.
        If Result.EOF Then
            GGlobal.GDI.Error.InitWithString("SiteProfile not found!", GBasic.GDeclaration.EErrorLevel.EInfo, Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.ToString,
                                                Code)
            Result.Close()
            FindSiteProfile = Nothing
            Exit Function
        End If
        siteProfile = InitSiteProfile(Result)
        Result.Close()

        ' A profile with no items gets an empty list rather than Nothing, so Nothing here means
        ' the item query failed.
        siteProfile.Items = FindSiteProfileItems(Code)
        If siteProfile.Items Is Nothing Then
            FindSiteProfile = Nothing
            Exit Function
        End If

        FindSiteProfile = siteProfile
    End Function

    ''' <summary>
    ''' Maps the row's four columns to a new profile. Items stay unset until FindSiteProfile loads
    ''' them.
    ''' </summary>
    Private Function InitSiteProfile(ByVal Result As GMDBResultSet) As GSiteProfile
        Dim item As New GSiteProfile

        item.Code = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("Code").Value)
        item.Label = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("Label").Value)
        item.CRMPhotoPath = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("CRMPhotoPath").Value)
        item.SharedDataPath = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("SharedDataPath").Value)

        Return item
    End Function

    ''' <summary>
    ''' Returns Nothing only when the query fails. Otherwise it returns a list, which may be empty,
    ''' in the order the database returns the rows.
    ''' </summary>
    Private Function FindSiteProfileItems(ByVal siteProfileCode As String) As List(Of GData.GSiteProfileItem)
        Dim sql As String
        sql = "SELECT * FROM SiteProfileItem"
        sql = sql & " WHERE SiteProfileCode" & GBasic.GBString.VBtoSQLEgal(siteProfileCode)

        Dim Result As GBasic.GMDBResultSet = Nothing
        If Not GGlobal.MDB.ExecuteQueryWithResultNoNbr(sql, Result) Then
            FindSiteProfileItems = Nothing
            Exit Function
        End If

        Dim items As New List(Of GData.GSiteProfileItem)
        While Not Result.EOF
            items.Add(InitSiteProfileItem(Result))
            Result.MoveNext()
        End While
        Result.Close()

        FindSiteProfileItems = items
    End Function

    ''' <summary>
    ''' Reads the item's fields from the current row; SiteProfileCode is not read back.
    ''' </summary>
    Private Function InitSiteProfileItem(ByVal Result As GMDBResultSet) As GSiteProfileItem
        Dim item As New GSiteProfileItem

        item.ItemType = Result.rdoColumns("ItemType").Value
        item.Enabled = Result.rdoColumns("Enabled").Value
        item.DatabaseType = Result.rdoColumns("DatabaseType").Value
        item.ServerName = GBasic.GBString.ConvertFromSQL(Result.rdoColumns("ServerName").Value)

        Return item
    End Function

End Class
