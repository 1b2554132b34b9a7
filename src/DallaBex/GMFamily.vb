' Stores families and their member links for a company, and builds a paged, filtered and sorted
' list of families for display. Each write builds its SQL text from the GBasic value objects. When
' GCommit is True, a write runs in its own transaction; otherwise it runs inside the caller's.
' AddNewMember, UpdateMember and DeleteMember keep the Family.Empty column in step with the Member
' rows. Lookups fill GFamily or GMember objects from result sets, and the FindFirst/FindNext pairs
' walk a cursor that is kept in a class field between calls. The list path runs through
' BuildObjectsPadRequest, which recreates a view per company and cash desk; UpdateObjectsPadTable
' then reads one 50-row page of it, and GetObjectsPadPage works out which page holds a given
' family.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GDevice
Imports GSale
Imports GGQuery
Imports GGCardSystem

''' <summary>
''' Apart from the two cursor fields, the class holds no state. Every database call goes through
''' GGCI, and the methods record their error context on GGCI.Error when they fail.
''' </summary>
<System.Runtime.InteropServices.ProgId("GMFamily_NET.GMFamily")> Public Class GMFamily

    ''' <summary>
    ''' These identifiers are passed to GGCI.Error.Init and to MMessage.FindMessage for messages and
    ''' column captions. The members take implicit values counting up from 0 in declaration order,
    ''' so inserting or reordering a member changes the identifier sent for every member after it.
    ''' </summary>
    Private Enum Error_Renamed
        EFindFamily
        EFindMember
        ElblMember
        EFindFirstMember
        EFindOneFamilyChef
        EFindFamilyChef
        EFindFamilyFromClient
        EColumnCode
        EColumnName
        EColumnFamilyType
        EColumnExternalReference
        EColumnClientName
        EColumnClientCode
    End Enum

    ''' <summary>
    ''' This cursor is shared by FindFirstMember and FindNextMember and stays open between their
    ''' calls. FindFirstMember closes it when no row is found, and FindNextMember closes it when it
    ''' reaches the end of the rows.
    ''' </summary>
    Dim MemberResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' This is the family cursor, with the same rules: FindFirstFamily opens it and FindNextFamily
    ''' advances it, closing it at the end of the rows.
    ''' </summary>
    Dim FamilyResult As GBasic.GMDBResultSet

    ''' <summary>
    ''' Inserts one Family row with all eleven columns, after stamping both InsertDate and
    ''' UpdateDate with the current time. Family is passed ByRef, and its date fields are written
    ''' before the insert, so the caller sees the new dates. On failure, Error.Info is set to
    ''' "CompanyCode-Code"; for company C1 and family F7 that gives "C1-F7".
    ''' </summary>
    Public Function AddNewFamily(ByRef Family As GFamily, ByRef GCommit As Boolean) As Boolean
        'If not transaction, the result of DBAccess function is stocked in Result.
        '(Before the transaction is begining, this result is True.
        '!!!! The transaction begins only if the result is True
        '!!!! The transaction is cancelled as soon as the result is false (for DBAccess function)
        Dim MyResult As Boolean, Query As String
        MyResult = True

        ' The list code is set before the query is built, so the value inserted is the one after
        ' SetListCode has run.
        SetAllFamilyListCodes(Family)
        'Initialize des variables if necessaire
        Family.InsertDate.Value = Now()
        ' Both dates take the same moment, so a new row starts with InsertDate equal to
        ' UpdateDate, apart from the few ticks between the two Now calls.
        Family.UpdateDate.Value = Now()

        Query = "INSERT INTO Family (CompanyCode,Code,Label,FamilyType_ListCode,Mailing,"
        Query = Query & "CommercialMailing,ThirdPartMailing,FExternalRef,InsertDate,UpdateDate,Empty)"
        ' Dans la requete, toujours donner la liste des colonnes qui vont etre remplies.
        ' Ceci entre autre parce que certain DBMS ne sont pas autorise a remplir toutes les
        ' colonnes car certaine sont presumees remplies par defaut (valeur par defaut ou
        ' autoIncrement ou autre)
        Query = Query & " VALUES (" & Family.CompanyCode.VBtoSQL()
        Query = Query & "," & Family.Code.VBtoSQL()
        Query = Query & "," & Family.Label.VBtoSQL()
        Query = Query & "," & Family.FamilyType_ListCode.VBtoSQL()
        ' Booleans and dates are formatted with GGCI.BaseType so their literals suit the database
        ' driver in use; the string fields are formatted without it.
        Query = Query & "," & Family.Mailing.VBtoSQL(GGCI.BaseType)
        Query = Query & "," & Family.CommercialMailing.VBtoSQL(GGCI.BaseType)
        Query = Query & "," & Family.ThirdPartMailing.VBtoSQL(GGCI.BaseType)
        Query = Query & "," & Family.FExternalRef.VBtoSQL()
        Query = Query & "," & Family.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
        Query = Query & "," & Family.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        ' Empty is written exactly as the caller set it; the member methods below keep it up to
        ' date afterwards.
        Query = Query & "," & Family.Empty.VBtoSQL(GGCI.BaseType)

        Query = Query & ")"

        ' If BeginTransaction fails, MyResult becomes False, the insert is skipped and
        ' EndTransaction is still called with False.
        If GCommit Then
            MyResult = GGCI.BeginTransaction
        End If

        If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
        ' EndTransaction receives the outcome, so it can tell success from failure when it closes
        ' the transaction.
        If GCommit Then Call GGCI.EndTransaction(MyResult)

        If MyResult = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "AddNewFamily"
            GGCI.Error.Info = Family.CompanyCode.Value & "-" & Family.Code.Value
        End If

        AddNewFamily = MyResult
    End Function

    ''' <summary>
    ''' Family has a single list-code column, FamilyType_ListCode, so this is the only field passed
    ''' through SetListCode.
    ''' </summary>
    Private Sub SetAllFamilyListCodes(ByRef F As GFamily)
        SetListCode(F.FamilyType_ListCode)
    End Sub

    ''' <summary>
    ''' FamilyLink_ListCode is the only list-code column on Member.
    ''' </summary>
    Private Sub SetAllMemberListCodes(ByRef M As GMember)
        SetListCode(M.FamilyLink_ListCode)
    End Sub

    ''' <summary>
    ''' Rewrites the editable columns of the row found by CompanyCode and Code; the two key columns
    ''' are used only in the WHERE clause. UpdateDate is refreshed to the current time before it is
    ''' written.
    ''' </summary>
    Public Function UpdateFamily(ByVal Family As GFamily, ByVal GCommit As Boolean) As Boolean

        Dim MyResult As Boolean, Query As String
        MyResult = True

        SetAllFamilyListCodes(Family)

        ' L'id ne peut etre modifie; on ne le met donc PAS a jour
        Family.UpdateDate.Value = Now()

        ' InsertDate and Empty are not rewritten here. Empty is maintained only by AddNewMember,
        ' UpdateMember and DeleteMember.
        Query = "UPDATE Family SET Label=" & Family.Label.VBtoSQL
        Query = Query & ", FamilyType_ListCode=" & Family.FamilyType_ListCode.VBtoSQL
        Query = Query & ", Mailing=" & Family.Mailing.VBtoSQL(GGCI.BaseType)
        Query = Query & ", CommercialMailing=" & Family.CommercialMailing.VBtoSQL(GGCI.BaseType)
        Query = Query & ", ThirdPartMailing=" & Family.ThirdPartMailing.VBtoSQL(GGCI.BaseType)
        Query = Query & ", FExternalRef=" & Family.FExternalRef.VBtoSQL
        Query = Query & ", UpdateDate=" & Family.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        ' VBtoSQLEgal returns the comparison together with the value, so the column name is
        ' followed directly by it, with no operator in between.
        Query = Query & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Family.Code.VBtoSQLEgal

        ' The transaction pattern is the same as in AddNewFamily: a failed BeginTransaction skips
        ' the query but still calls EndTransaction with the outcome.
        If GCommit Then MyResult = GGCI.BeginTransaction
        If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
        If GCommit Then Call GGCI.EndTransaction(MyResult)

        If MyResult = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "UpdateFamily"
            GGCI.Error.Info = Family.CompanyCode.Value & "-" & Family.Code.Value
        End If

        UpdateFamily = MyResult

    End Function

    ''' <summary>
    ''' Deletes in this order: the Member rows of the family, then, when All is True, every client
    ''' in Family.Clients, then the Family row itself. Each step runs only while all earlier steps
    ''' have succeeded, and one EndTransaction call closes everything with the combined outcome.
    ''' Family.Clients must be filled, for example by FindFamily, when All is True, because a For
    ''' Each over Nothing raises NullReferenceException.
    ''' </summary>
    Public Function DeleteFamily(ByVal Family As GFamily, ByVal All As Boolean, ByVal GCommit As Boolean) As Boolean
        ' Alerte: si All=Faux, il FAUT que Family soit vide!
        Dim MyResult As Boolean, Query As String
        Dim aClient As GClient

        aClient = New GClient

        MyResult = True
        ' The transaction is opened before the first DELETE, so when GCommit is True the member,
        ' client and family deletions end together.
        If GCommit Then MyResult = GGCI.BeginTransaction

        Query = "DELETE FROM Member"
        Query = Query & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Family_Code" & Family.Code.VBtoSQLEgal
        If MyResult Then MyResult = GGCI.ExecuteQuery(Query)

        If All Then
            ' Each client's Delete receives the same GCommit flag as this method.
            For Each aClient In Family.Clients
                If MyResult Then MyResult = aClient.Delete(GCommit)
            Next
        End If

        Query = "DELETE FROM Family"
        Query = Query & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Family.Code.VBtoSQLEgal

        ' The Family row is deleted last, after the Member rows that refer to it by Family_Code
        ' are already gone.
        If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
        If GCommit Then Call GGCI.EndTransaction(MyResult)

        If MyResult = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "DeleteFamily"
            GGCI.Error.Info = Family.CompanyCode.Value & "-" & Family.Code.Value
        End If

        DeleteFamily = MyResult

    End Function

    ' Recherche d'une famille par reference externe
    Public Function FindFamilyFromRef(ByVal CompanyCode As GBasic.GBString, ByVal Ref As GBasic.GBString, ByRef Family As GFamily) As Boolean
        ' Searches by external reference instead of by code. The search succeeds only when exactly
        ' one family of the company carries Ref; zero rows or several rows both record EFindFamily
        ' and return False. Unlike FindFamily, it does not load the Members and Clients
        ' collections.
        Dim Query As String
        Dim MyResult As Boolean
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim RowNumber As Integer
        MyResult2 = Nothing
        MyResult = True

        Query = "SELECT " & GetFamilyFieldList()
        Query = Query & " FROM Family"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND FExternalRef" & Ref.VBtoSQLEgal

        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        If MyResult Then
            If RowNumber <> 1 Then
                Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindFamilyFromRef", CompanyCode.Value & " " & Ref.Value)
                MyResult = False
            Else
                Call InitFamilyWithResult(MyResult2, Family)
            End If
        Else
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindFamilyFromRef", CompanyCode.Value & " " & Ref.Value)
        End If

        ' The result set can exist even when the row count was wrong, so it is closed on every
        ' path that opened it.
        If MyResult2 IsNot Nothing Then MyResult2.Close()
        FindFamilyFromRef = MyResult
    End Function

    ''' <summary>
    ''' This one column list is used by every family SELECT, and InitFamilyWithResult reads the same
    ''' columns back by name, so a column added here must also be read there.
    ''' </summary>
    Private Function GetFamilyFieldList() As String
        GetFamilyFieldList = "CompanyCode,Code,Label,FamilyType_ListCode,Mailing,CommercialMailing,ThirdPartMailing,FExternalRef,InsertDate,UpdateDate,Empty"
    End Function

    ''' <summary>
    ''' Opens the family cursor over all families of the company and fills Family from the first
    ''' row. The caller then calls FindNextFamily until it returns False. No error is recorded when
    ''' the company has no families.
    ''' </summary>
    Public Function FindFirstFamily(ByVal CompanyCode As GBasic.GBString, ByRef Family As GFamily) As Boolean
        Dim Query As String
        Dim MyResult As Boolean
        Dim RowNumber As Integer

        Query = "SELECT " & GetFamilyFieldList()
        Query = Query & " FROM Family"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal

        MyResult = GGCI.ExecuteQueryWithResult(Query, FamilyResult, RowNumber)
        ' The Nothing check covers a failed query, where no result set may have been returned; a
        ' set that is empty but open is closed here.
        If RowNumber = 0 And Not FamilyResult Is Nothing Then
            FamilyResult.Close()
            MyResult = False
        End If
        If MyResult Then
            Call InitFamilyWithResult(FamilyResult, Family)
        End If
        FindFirstFamily = MyResult
    End Function

    ''' <summary>
    ''' FindFirstFamily must have returned True first and the cursor must still be open. Calling
    ''' this before then leaves FamilyResult as Nothing, and the call raises NullReferenceException.
    ''' Once this returns False the cursor is closed, so the loop must stop.
    ''' </summary>
    Public Function FindNextFamily(ByRef Family As GFamily) As Boolean
        Dim MyResult As Boolean
        MyResult = True

        FamilyResult.MoveNext()
        If FamilyResult.EOF Then
            MyResult = False
            FamilyResult.Close()
        End If

        If MyResult Then
            Call InitFamilyWithResult(FamilyResult, Family)
        End If

        FindNextFamily = MyResult
    End Function

    ''' <summary>
    ''' Looks up a family by CompanyCode and Code, then loads its members and clients. It returns
    ''' False when the row count is not exactly one; otherwise it returns whatever
    ''' initMemberAndClientCollection returns.
    ''' </summary>
    Public Function FindFamily(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Family As GFamily) As Boolean
        Dim Query As String
        Dim MyResult As Boolean
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim RowNumber As Integer
        MyResult2 = Nothing
        MyResult = True

        Query = "SELECT " & GetFamilyFieldList()
        Query = Query & " FROM Family"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Code" & Code.VBtoSQLEgal

        ' RowNumber must be exactly 1. Zero rows means the key is unknown, and more than one row
        ' would make the key ambiguous.
        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        If MyResult Then
            If RowNumber <> 1 Then
                Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindFamily", CompanyCode.Value & " " & Code.Value)
                MyResult = False
            Else
                ' The family fields are filled first because initMemberAndClientCollection reads
                ' CompanyCode and Code from the object. Its result then replaces MyResult, so a
                ' client lookup that fails inside it makes FindFamily return False even though the
                ' family row was found.
                Call InitFamilyWithResult(MyResult2, Family)
                ' RESEARCH OF MEMBERS
                MyResult = initMemberAndClientCollection(Family)
            End If
        Else
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamily, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindFamily", CompanyCode.Value & " " & Code.Value)
        End If

        ' The result set is closed here, after initMemberAndClientCollection has run its own
        ' queries.
        If MyResult2 IsNot Nothing Then MyResult2.Close()
        FindFamily = MyResult

    End Function

    ''' <summary>
    ''' Copies one result-set row into Family. String columns go through SQLToVB. Boolean and date
    ''' columns go through CBool and CDate, which raise InvalidCastException on DBNull, so those
    ''' columns must hold values.
    ''' </summary>
    Private Sub InitFamilyWithResult(ByVal myResult As GBasic.GMDBResultSet, ByRef Family As GFamily)
        Family.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode"))
        Family.Code.SQLToVB(myResult.rdoColumns("Code"))
        Family.Label.SQLToVB(myResult.rdoColumns("Label"))
        Family.FamilyType_ListCode.SQLToVB(myResult.rdoColumns("FamilyType_ListCode"))
        Family.FExternalRef.SQLToVB(myResult.rdoColumns("FExternalRef"))

        ' The three mailing flags and Empty are converted directly from the column values instead
        ' of through SQLToVB, so any value CBool accepts is read as a Boolean.
        Family.Mailing.Value = CBool(myResult.rdoColumns("Mailing").Value)
        Family.CommercialMailing.Value = CBool(myResult.rdoColumns("CommercialMailing").Value)
        Family.ThirdPartMailing.Value = CBool(myResult.rdoColumns("ThirdPartMailing").Value)
        Family.InsertDate.Value = CDate(myResult.rdoColumns("InsertDate").Value)
        Family.UpdateDate.Value = CDate(myResult.rdoColumns("UpdateDate").Value)
        Family.Empty.Value = CBool(myResult.rdoColumns("Empty").Value)

    End Sub

    ''' <summary>
    ''' Rebuilds Family.Members and Family.Clients from the Member rows of the family. For each
    ''' Client_Code it resolves the member through GGCI.FindMember and the client through
    ''' GGCI.FindClient. It returns True when the query fails or finds no rows; otherwise it returns
    ''' the outcome of the last FindClient call, so an earlier member or client that was not found
    ''' does not change the result.
    ''' </summary>
    Public Function initMemberAndClientCollection(ByRef Family As GFamily) As Boolean
        Dim Query As String
        Dim MyResult As Boolean
        Dim RowNumber As Integer
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim Member As New GMember
        Dim Client As New GClient
        Dim idClient As New GBasic.GBString
        Dim result As Boolean
        MyResult2 = Nothing
        result = True
        ' if the family has already been allocated
        Family.Members = Nothing
        Family.Clients = Nothing

        ' creation of collections
        Family.Members = New Collection
        Family.Clients = New Collection


        ' RESEARCH OF MEMBERS
        Query = "SELECT Client_Code FROM Member "
        Query = Query & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Family_Code" & Family.Code.VBtoSQLEgal

        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        If MyResult And RowNumber > 0 Then

            ' The same GBString is reused for every row, because SQLToVB overwrites its value on
            ' each iteration.
            idClient = New GBasic.GBString

            'If found, a loop for creating the collection of members
            While Not MyResult2.EOF()

                'conversion of Result
                idClient.SQLToVB(MyResult2.rdoColumns("Client_Code").Value)

                ' Reseach of the correponding object
                ' !!!!!!!!!!! Problem about the unicity of Member
                result = GGCI.FindMember(Family.CompanyCode, Family.Code, idClient, Member)
                ' Members are keyed by Client_Code. A VB Collection raises ArgumentException when
                ' Add receives a key that is already present.
                If result Then
                    Family.Members.Add(Member, Member.Client_Code.Value)
                End If

                ' initialize of member
                Member = Nothing
                Member = New GMember
                ' Je ne tiens pas compte si le client n'est pas trouvé
                result = GGCI.FindClient(Family.CompanyCode, idClient, Client)
                If result Then
                    ' ExistColItem stops the same client from being added twice. MyResult is
                    ' reused here as a scratch value, so from this point it no longer reflects the
                    ' member query.
                    MyResult = UpgradeSupport.GBasicGBGlobal_definst.GB.ExistColItem(Family.Clients, Client.Code.Value)
                    If Not MyResult Then
                        Family.Clients.Add(Client, Client.Code.Value)
                    End If
                End If
                ' A fresh GClient is created for the same reason as the member: the Clients
                ' collection keeps the reference that was added.
                Client = Nothing
                Client = New GClient
                MyResult2.MoveNext()
            End While

        End If

        If MyResult2 IsNot Nothing Then MyResult2.Close()
        initMemberAndClientCollection = result

    End Function

    ''' <summary>
    ''' Inserts the Member row, then loads its family through GGCI.FindFamily and, if Empty is True,
    ''' writes Empty=False. With GCommit set, the insert and the flag update are two separate
    ''' transactions. A failed family lookup or flag update makes the method return False even
    ''' though the inserted row has already been committed.
    ''' </summary>
    Public Function AddNewMember(ByVal Member As GMember, ByVal GCommit As Boolean) As Boolean
        'If not transaction, the result of DBAccess function is stocked in Result.
        '(Before the transaction is begining, this result is True.
        '!!!! The transaction begins only if the result is True
        '!!!! The transaction is cancelled as soon as the result is false (for DBAccess function)
        Dim MyResult As Boolean, Query As String, Family As GFamily
        MyResult = True

        ' List codes are set before the INSERT text is built from the member's fields.
        SetAllMemberListCodes(Member)

        Query = "INSERT INTO Member (CompanyCode,Family_Code,Client_Code,"
        Query = Query & "FamilyChef,FamilyLink_ListCode)"
        ' Dans la requete, toujours donner la liste des colonnes qui vont etre remplies.
        ' Ceci entre autre parce que certain DBMS ne sont pas autorise a remplir toutes les
        ' colonnes car certaine sont presumees remplies par defaut (valeur par defaut ou
        ' autoIncrement ou autre)
        Query = Query & " VALUES (" & Member.CompanyCode.VBtoSQL
        Query = Query & "," & Member.Family_Code.VBtoSQL
        Query = Query & "," & Member.Client_Code.VBtoSQL
        ' FamilyChef is a Boolean, so its literal is formatted for GGCI.BaseType like the family
        ' flags.
        Query = Query & "," & Member.FamilyChef.VBtoSQL(GGCI.BaseType)
        Query = Query & "," & Member.FamilyLink_ListCode.VBtoSQL
        Query = Query & ")"

        If GCommit Then
            MyResult = GGCI.BeginTransaction
        End If

        If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
        If GCommit Then Call GGCI.EndTransaction(MyResult)

        If MyResult = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "AddNewMember"
            ' The member's error context is "Family_Code-Client_Code"; family F7 with client K3
            ' gives "F7-K3".
            GGCI.Error.Info = Member.Family_Code.Value & "-" & Member.Client_Code.Value
        End If

        ' The Empty flag is checked only after a successful insert, so a failed insert never
        ' touches the family row.
        If MyResult Then
            Family = New GFamily
            MyResult = GGCI.FindFamily(Member.CompanyCode, Member.Family_Code, Family)
            If MyResult Then
                ' The UPDATE is issued only when the flag actually changes, so adding a second
                ' member to a family writes nothing more.
                If Family.Empty.Value Then
                    Family.Empty.Value = False
                    Query = "UPDATE Family SET Empty=" & Family.Empty.VBtoSQL(GGCI.BaseType)
                    Query = Query & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
                    Query = Query & " AND Code" & Family.Code.VBtoSQLEgal
                    If GCommit Then
                        MyResult = GGCI.BeginTransaction
                    End If
                    If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
                    If GCommit Then Call GGCI.EndTransaction(MyResult)
                End If
            End If
        End If

        AddNewMember = MyResult
    End Function

    ''' <summary>
    ''' Works in one of two modes. When oldMember is given, it deletes that row and inserts Member
    ''' through DeleteMember and AddNewMember, which maintain the Empty flags themselves. Otherwise
    ''' it updates in place, keyed by CompanyCode and Client_Code, which lets a client's member row
    ''' move to another family.
    ''' </summary>
    Public Function UpdateMember(ByVal Member As GMember, ByVal GCommit As Boolean, Optional ByVal oldMember As GMember = Nothing) As Boolean

        Dim MyResult As Boolean, Query As String
        MyResult = True

        SetAllMemberListCodes(Member)

        ' UPDATE
        ' Degueu en temporaire via delete & insert
        If Not oldMember Is Nothing Then
            ' delete
            MyResult = DeleteMember(oldMember, GCommit)
            ' insert
            If MyResult Then
                MyResult = AddNewMember(Member, GCommit)
            End If
        Else
            Dim OldFamily As New GFamily
            Dim FamilyMoved As Boolean
            ' This lookup must run before the UPDATE, because afterwards the client's row already
            ' points to the new family. FamilyMoved is True only when the client had exactly one
            ' member row and its family code differs from Member.Family_Code. A client in F1
            ' updated to F2 gives True; a client with no member row gives False, and then no Empty
            ' flag is touched.
            FamilyMoved = FindFamilyFromClient(Member.CompanyCode, Member.Client_Code, OldFamily)
            If FamilyMoved Then FamilyMoved = (OldFamily.Code.Value <> Member.Family_Code.Value)
            Query = "UPDATE Member SET FamilyChef=" & Member.FamilyChef.VBtoSQL(GGCI.BaseType)
            Query = Query & ", FamilyLink_ListCode=" & Member.FamilyLink_ListCode.VBtoSQL
            ' Family_Code is in the SET list, not the WHERE clause, so this UPDATE is what moves
            ' the client between families.
            Query = Query & ", Family_Code=" & Member.Family_Code.VBtoSQL

            Query = Query & " WHERE CompanyCode" & Member.CompanyCode.VBtoSQLEgal
            Query = Query & " AND Client_Code" & Member.Client_Code.VBtoSQLEgal

            If GCommit Then MyResult = GGCI.BeginTransaction
            If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
            ' The family the client moved into now has at least this member, so its Empty flag is
            ' cleared without any check.
            If MyResult And FamilyMoved Then
                Query = "UPDATE Family SET Empty=" & (New GBasic.GBBoolean(False)).VBtoSQL(GGCI.BaseType)
                Query = Query & " WHERE CompanyCode" & Member.CompanyCode.VBtoSQLEgal
                Query = Query & " AND Code" & Member.Family_Code.VBtoSQLEgal
                MyResult = GGCI.ExecuteQuery(Query)
            End If
            ' The old family is marked Empty only when NOT EXISTS finds no Member row left in it.
            ' If F1 had two members and one moves to F2, F1 keeps Empty=False.
            If MyResult And FamilyMoved Then
                Query = "UPDATE Family SET Empty=" & (New GBasic.GBBoolean(True)).VBtoSQL(GGCI.BaseType)
                Query = Query & " WHERE CompanyCode" & OldFamily.CompanyCode.VBtoSQLEgal
                Query = Query & " AND Code" & OldFamily.Code.VBtoSQLEgal
                Query = Query & " AND NOT EXISTS (SELECT Client_Code FROM Member WHERE CompanyCode" & OldFamily.CompanyCode.VBtoSQLEgal
                Query = Query & " AND Family_Code" & OldFamily.Code.VBtoSQLEgal & ")"
                MyResult = GGCI.ExecuteQuery(Query)
            End If
            ' When GCommit is set, the member UPDATE and both flag updates end in one transaction.
            If GCommit Then Call GGCI.EndTransaction(MyResult)
        End If
        If MyResult = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "UpdateMember"
            GGCI.Error.Info = Member.Family_Code.Value & "-" & Member.Client_Code.Value
        End If

        UpdateMember = MyResult
    End Function

    ''' <summary>
    ''' Deletes the member row that matches the full key CompanyCode, Family_Code and Client_Code.
    ''' If FindFirstMember then finds no member left in that family and the family is not already
    ''' Empty, it sets Empty=True in a second transaction. If the family cannot be loaded, the flag
    ''' is left alone and the method still returns True.
    ''' </summary>
    Public Function DeleteMember(ByVal Member As GMember, ByVal GCommit As Boolean) As Boolean
        Dim MyResult As Boolean, Query As String, Family As GFamily
        Dim MyMember As New GMember
        Family = New GFamily
        MyResult = True

        Query = "DELETE FROM Member"
        Query = Query & " WHERE CompanyCode" & Member.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Family_Code" & Member.Family_Code.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Member.Client_Code.VBtoSQLEgal
        If GCommit Then
            MyResult = GGCI.BeginTransaction
        End If
        If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
        If GCommit Then Call GGCI.EndTransaction(MyResult)

        If MyResult = False Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "DeleteMember"
            GGCI.Error.Info = Member.Family_Code.Value & "-" & Member.Client_Code.Value
        End If

        If MyResult Then
            ' A False result from FindFirstMember means the family has no Member row left after
            ' the delete, which is the one case where the flag has to change.
            If Not GGCI.FindFirstMember(Member.CompanyCode, Member.Family_Code, MyMember) Then
                If GGCI.FindFamily(Member.CompanyCode, Member.Family_Code, Family) Then
                    If Not Family.Empty.Value Then
                        Family.Empty.Value = True
                        Query = "UPDATE Family SET Empty=" & Family.Empty.VBtoSQL(GGCI.BaseType)
                        Query = Query & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
                        Query = Query & " AND Code" & Family.Code.VBtoSQLEgal
                        If GCommit Then
                            MyResult = GGCI.BeginTransaction
                        End If
                        If MyResult Then MyResult = GGCI.ExecuteQuery(Query)
                        If GCommit Then Call GGCI.EndTransaction(MyResult)
                    End If
                End If
            End If
        End If

        DeleteMember = MyResult
    End Function

    ''' <summary>
    ''' Reads one member by its full key. The call succeeds only when exactly one row matches;
    ''' otherwise it records EFindMember with "Family_Code Client_Code" and returns False.
    ''' </summary>
    Public Function FindMember(ByVal CompanyCode As GBasic.GBString, ByVal Family_Code As GBasic.GBString, ByVal Client_Code As GBasic.GBString, ByRef Member As GMember) As Boolean
        Dim Query As String
        Dim MyResult As Boolean
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim RowNumber As Integer
        MyResult2 = Nothing
        MyResult = True

        Query = "SELECT CompanyCode,Family_Code,Client_Code,FamilyChef,FamilyLink_ListCode"

        Query = Query & " FROM Member"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Family_Code" & Family_Code.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client_Code.VBtoSQLEgal

        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        If MyResult Then
            If RowNumber <> 1 Then
                Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindMember, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindMember", Family_Code.Value & " " & Client_Code.Value)
                MyResult = False
            Else
                ' The fields are copied the same way InitMember does it, with FamilyChef converted
                ' through CBool.
                Member.CompanyCode.SQLToVB(MyResult2.rdoColumns("CompanyCode"))
                Member.Family_Code.SQLToVB(MyResult2.rdoColumns("Family_Code"))
                Member.Client_Code.SQLToVB(MyResult2.rdoColumns("Client_Code"))
                Member.FamilyChef.Value = CBool(MyResult2.rdoColumns("FamilyChef").Value)
                Member.FamilyLink_ListCode.SQLToVB(MyResult2.rdoColumns("FamilyLink_ListCode"))
            End If
        Else
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindMember, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindMember", Family_Code.Value & " " & Client_Code.Value)
        End If

        If MyResult2 IsNot Nothing Then MyResult2.Close()
        FindMember = MyResult
    End Function

    ''' <summary>
    ''' Opens the member cursor and fills Member from the first row. An empty Family_Code drops the
    ''' family filter, so the cursor covers every member of the company. EFindFirstMember is
    ''' recorded whenever the call returns False, including when no rows are found.
    ''' </summary>
    Public Function FindFirstMember(ByVal CompanyCode As GBasic.GBString, ByVal Family_Code As GBasic.GBString, ByRef Member As GMember) As Boolean
        Dim Query As String
        Dim MyResult As Boolean
        Dim RowNumber As Integer
        MyResult = True

        Query = "SELECT CompanyCode,Family_Code,Client_Code,FamilyChef,FamilyLink_ListCode"
        Query = Query & " FROM Member"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' Dans certains cas (cdg ou clientele) on recherchera LE premier Member
        ' (i.e PAS de FamilyCode) puis ce sera FindNextMember qui sera utilisé
        ' pour avoir les autres members (s'il y en a)
        If Not Family_Code.Value = "" Then
            Query = Query & " AND Family_Code" & Family_Code.VBtoSQLEgal
        End If

        MyResult = GGCI.ExecuteQueryWithResult(Query, MemberResult, RowNumber)
        ' With no rows, the cursor is closed here, so the caller must not call FindNextMember
        ' after a False result.
        If RowNumber = 0 And Not MemberResult Is Nothing Then
            MemberResult.Close()
            MyResult = False
        End If
        If MyResult Then
            Call InitMember(MemberResult, Member)
        End If
        If Not MyResult Then
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFirstMember, GBasic.GDeclaration.EErrorLevel.ElError, "GMMember", "FindFirstMember")
        End If
        FindFirstMember = MyResult
    End Function

    ''' <summary>
    ''' FindFirstMember must have returned True first. The cursor is closed once the end of the rows
    ''' is reached, and after a False result it must not be advanced again.
    ''' </summary>
    Public Function FindNextMember(ByRef Member As GMember) As Boolean
        Dim MyResult As Boolean
        MyResult = True

        MemberResult.MoveNext()
        If MemberResult.EOF Then
            MyResult = False
            MemberResult.Close()
        End If

        If MyResult Then
            Call InitMember(MemberResult, Member)
        End If

        FindNextMember = MyResult
    End Function

    ''' <summary>
    ''' The column names here match the SELECT lists in FindMember, FindFirstMember and
    ''' FindFamilyChef.
    ''' </summary>
    Private Sub InitMember(ByVal myResult As GBasic.GMDBResultSet, ByRef Member As GMember)
        Member.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode"))
        Member.Family_Code.SQLToVB(myResult.rdoColumns("Family_Code"))
        Member.Client_Code.SQLToVB(myResult.rdoColumns("Client_Code"))
        Member.FamilyChef.Value = CBool(myResult.rdoColumns("FamilyChef").Value)
        Member.FamilyLink_ListCode.SQLToVB(myResult.rdoColumns("FamilyLink_ListCode"))
    End Sub

    ''' <summary>
    ''' Loads the family with FindFamily, members included, and returns True at the first member
    ''' flagged FamilyChef, in the order the Members collection holds them. Client is filled only
    ''' when the caller passes an object instead of Nothing. The result of that client lookup does
    ''' not affect the return value.
    ''' </summary>
    Public Function FindOneFamilyChef(ByVal CompanyCode As GBasic.GBString, ByVal Family_Code As GBasic.GBString, Optional ByRef Client As GClient = Nothing) As Boolean
        Dim family As New GFamily
        Dim member As New GMember
        Dim result As Boolean
        Dim trouve As Boolean
        trouve = False
        result = FindFamily(CompanyCode, Family_Code, family)

        ' The Nothing check guards against a family whose Members collection was never created.
        If Not family.Members Is Nothing Then
            For Each member In family.Members
                If member.FamilyChef.Value Then
                    If Not Client Is Nothing Then
                        result = GGCI.FindClient(CompanyCode, member.Client_Code, Client)
                    End If
                    trouve = True
                    Exit For
                End If
            Next
        End If

        ' EFindOneFamilyChef is recorded both when the family has no chef and when its members
        ' could not be read.
        If Not trouve Then
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindOneFamilyChef, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindOneFamilyChef", Family_Code.Value)
        End If

        FindOneFamilyChef = trouve
    End Function

    ''' <summary>
    ''' Appends one line per member of the family to Codes, in the form "label Name SurName(Code)".
    ''' A label L, name N, surname S and code C9 give "L N S(C9)". The return value is the query
    ''' outcome when there are no rows; otherwise it is the outcome of the last FindClient call.
    ''' </summary>
    Public Function ControlLink(ByVal Family As GFamily, ByVal Codes As GBasic.GCollectionString) As Boolean

        Dim Query As String
        Dim MyResult As Boolean
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim RowNumber As Integer
        Dim i As Short
        Dim Client As New GClient
        Dim CompanyCode As New GBasic.GBString
        Dim codeClientMember As New GBasic.GBString
        Dim libelle As String

        MyResult = True

        ' The label is looked up once, before the loop, and is reused as the prefix of every line.
        libelle = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.ElblMember)

        Query = " SELECT CompanyCode,Client_Code"
        Query = Query & " FROM Member "
        Query = Query & " WHERE CompanyCode" & Family.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Family_Code" & Family.Code.VBtoSQLEgal

        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        ' The loop runs RowNumber times and advances the result set once per pass, so it reads
        ' each returned row exactly once.
        For i = 0 To RowNumber - 1
            CompanyCode.SQLToVB(MyResult2.rdoColumns("CompanyCode").Value)
            codeClientMember.SQLToVB(MyResult2.rdoColumns("Client_Code").Value)
            MyResult = GGCI.FindClient(CompanyCode, codeClientMember, Client)
            ' The same Client object is reused, and its name fields are read right after
            ' FindClient fills it.
            Codes.Add(libelle & " " & Client.Name.Value & " " & Client.SurName.Value & "(" & Client.Code.Value & ")")
            MyResult2.MoveNext()
        Next i

        If Not MyResult Then
            GGCI.Error.Class = "GMFamily"
            GGCI.Error.Method = "ControlLink"
            GGCI.Error.Info = CompanyCode.Value & " " & Client.Code.Value & " " & Client.Name.Value
        End If
        If MyResult2 IsNot Nothing Then MyResult2.Close()
        ControlLink = MyResult
    End Function

    ''' <summary>
    ''' Fills Member with the family's chef. Exactly one member row flagged FamilyChef must exist;
    ''' with none or with several, EFindFamilyChef is recorded and the method returns False.
    ''' </summary>
    Public Function FindFamilyChef(ByVal CompanyCode As GBasic.GBString, ByVal FamilyCode As GBasic.GBString, ByRef Member As GMember) As Boolean

        Dim Query As String
        Dim MyResult As Boolean
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim RowNumber As Integer

        Dim FamilyChef As New GBasic.GBBoolean
        MyResult2 = Nothing
        MyResult = True
        FamilyChef.Value = True


        Query = " SELECT CompanyCode,Family_Code,Client_Code,FamilyChef,FamilyLink_ListCode"
        Query = Query & " FROM Member"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Family_Code" & FamilyCode.VBtoSQLEgal
        ' The flag is compared as a Boolean literal for GGCI.BaseType, built from a GBBoolean set
        ' to True.
        Query = Query & " AND FamilyChef=" & FamilyChef.VBtoSQL(GGCI.BaseType)

        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        If (Not MyResult) Or (Not RowNumber = 1) Then
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamilyChef, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindFamilyChef", FamilyCode.Value)
            MyResult = False
        Else
            Call InitMember(MyResult2, Member)
        End If
        If MyResult2 IsNot Nothing Then MyResult2.Close()
        FindFamilyChef = MyResult
    End Function
    ''' <summary>
    ''' Returns True only when exactly one row links this client to this family as chef. It records
    ''' no error, so a failed query and a non-chef client both simply return False.
    ''' </summary>
    Public Function IsFamilyChef(ByVal CompanyCode As GBasic.GBString, ByVal FamilyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString) As Boolean
        Dim MyResult As Boolean
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim RowNumber As Integer

        Dim familyChef As New GBasic.GBBoolean
        Dim Query As String
        Dim MyResult3 As Boolean
        MyResult3 = False
        MyResult2 = Nothing
        MyResult = True
        familyChef.Value = True

        Query = "SELECT * FROM Member WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Family_Code" & FamilyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & ClientCode.VBtoSQLEgal
        Query = Query & " AND FamilyChef=" & familyChef.VBtoSQL(GGCI.BaseType)

        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        If MyResult And (RowNumber = 1) Then
            ' This client is the familyChef
            MyResult3 = True
        End If
        If MyResult2 IsNot Nothing Then MyResult2.Close()

        IsFamilyChef = MyResult3

    End Function
    ''' <summary>
    ''' Finds the client's family through its Member row, which must be the client's only row in the
    ''' company. The Family_Code read from that row, kept in the local named Client_Code, is then
    ''' loaded through FindFamily, so members and clients come back too.
    ''' </summary>
    Public Function FindFamilyFromClient(ByVal CompanyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString, ByRef Family As GFamily) As Boolean
        Dim Query As String
        Dim MyResult As Boolean
        Dim MyResult2 As GBasic.GMDBResultSet
        Dim RowNumber As Integer
        Dim Client_Code As New GBasic.GBString

        MyResult2 = Nothing
        MyResult = True

        Query = "SELECT Family_Code"
        Query = Query & " FROM Member"
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & ClientCode.VBtoSQLEgal

        MyResult = GGCI.ExecuteQueryWithResult(Query, MyResult2, RowNumber)
        If MyResult Then
            If RowNumber <> 1 Then
                Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamilyFromClient, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindFamilyFromClient", CompanyCode.Value & " " & ClientCode.Value)
                MyResult = False
            Else
                Client_Code.SQLToVB(MyResult2.rdoColumns("Family_Code").Value)
                MyResult = FindFamily(CompanyCode, Client_Code, Family)
            End If
        Else
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMFamily, Error_Renamed.EFindFamilyFromClient, GBasic.GDeclaration.EErrorLevel.ElError, "GMFamily", "FindFamilyFromClient", CompanyCode.Value & " " & ClientCode.Value)
        End If

        If MyResult2 IsNot Nothing Then MyResult2.Close()
        FindFamilyFromClient = MyResult
    End Function

    ''' <summary>
    ''' Fills table with one page of up to 50 families from the company's view, plus the count of
    ''' rows that match the filters. currentPageNumber is counted from 1; a negative value returns
    ''' every filtered row. With no non-empty filter, the table gets the view's columns but no rows,
    ''' and filteredObjectsNumber is 0. A failed query leaves the method through Exit Function,
    ''' which returns False.
    ''' </summary>
    Public Function UpdateObjectsPadTable( _
        ByVal companyCode As GBasic.GBString, _
        ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
        ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
        ByVal currentPageNumber As Integer, _
        ByRef table As System.Data.DataTable, _
        ByRef filteredObjectsNumber As Integer) As Boolean

        Dim ClsSelect As New Text.StringBuilder
        Dim ClsOrderBy As New Text.StringBuilder
        Dim ClsReverseOrderBy As New Text.StringBuilder
        Dim ClsWhere As New Text.StringBuilder
        Dim ClsResult As Boolean
        Dim ClsQuery As New Text.StringBuilder
        Dim ClsTableName As String
        Dim ClsColumn As System.Data.DataColumn
        Dim ClsFilteredResult As Boolean

        ' This call also recreates the view, so the view is current before any page query below
        ' reads from it.
        ClsResult = BuildObjectsPadRequest( _
            companyCode, _
            filtersFromString, _
            filtersFromInfoList, _
            sortDirections, _
            ClsSelect, _
            ClsOrderBy, _
            ClsReverseOrderBy, _
            ClsWhere)
        ClsTableName = GetFamiliesViewTableName(companyCode)
        ClsFilteredResult = ExistAtLeastOneFilter(filtersFromString, filtersFromInfoList)

        If ClsFilteredResult Then
            Dim ClsTempTable As System.Data.DataTable
            Dim ClsTempQuery As Text.StringBuilder

            filteredObjectsNumber = 0

            ' The count uses the same WHERE clause as the page query, so the page arithmetic works
            ' on the filtered rows.
            ClsTempQuery = New Text.StringBuilder("SELECT COUNT(Id) FROM " & ClsTableName & " ")
            ClsTempQuery.Append(ClsWhere.ToString)
            ClsTempTable = Nothing
            ' If the count query fails, filteredObjectsNumber stays 0 and the paging below treats
            ' the result as a single page.
            If GGCI.ExecuteQueryWithResultNoNbr(ClsTempQuery.ToString, ClsTempTable) Then
                filteredObjectsNumber = CInt(ClsTempTable.Rows(0).Item(0))
            End If

            Dim pagesNumber As Integer
            pagesNumber = 0
            ' Pages are the count divided by 50, rounded up, with at least one page: 0 rows give
            ' 1, 100 give 2, 120 give 3.
            If filteredObjectsNumber = 0 Then
                pagesNumber = 1
            ElseIf (filteredObjectsNumber Mod 50) = 0 Then
                pagesNumber = filteredObjectsNumber \ 50
            Else
                pagesNumber = (filteredObjectsNumber \ 50) + 1
            End If

            Dim ClsPageQuery As New Text.StringBuilder
            ' With an empty WHERE clause or a negative page number, the FROM is the whole view,
            ' and the outer WHERE and ORDER BY appended at the end do all the filtering and
            ' sorting.
            If ClsWhere.Length = 0 OrElse currentPageNumber < 0 Then
                ClsPageQuery.Append(" FROM " & ClsTableName)
            ElseIf currentPageNumber = 1 Then
                ClsPageQuery.Append(" FROM (SELECT TOP 50")
                ClsPageQuery.Append(" f." & "* FROM " & ClsTableName & " AS f")
                If ClsWhere.Length > 0 Then
                    Dim ClsWhereBuilder As New Text.StringBuilder(ClsWhere.ToString)
                    ClsWhereBuilder.Replace(ClsTableName & ".", "f.")
                    ClsPageQuery.Append(ClsWhereBuilder.ToString)
                End If
                Dim ClsStringBuilder As New Text.StringBuilder(ClsOrderBy.ToString)
                ClsStringBuilder.Replace(ClsTableName & ".", "f.")
                ClsPageQuery.Append(ClsStringBuilder.ToString & ") AS " & ClsTableName)
            ElseIf currentPageNumber = pagesNumber Then
                Dim ClsLastPageSize As Integer
                ClsLastPageSize = filteredObjectsNumber - ((pagesNumber - 1) * 50)
                If ClsLastPageSize = 0 Then ClsLastPageSize = 50
                ClsPageQuery.Append(" FROM (SELECT TOP " & CStr(ClsLastPageSize) & " f." & "* FROM " & ClsTableName & " AS f")
                If ClsWhere.Length > 0 Then
                    Dim ClsWhereBuilder As New Text.StringBuilder(ClsWhere.ToString)
                    ClsWhereBuilder.Replace(ClsTableName & ".", "f.")
                    ClsPageQuery.Append(ClsWhereBuilder.ToString)
                End If
                Dim ClsStringBuilder As New Text.StringBuilder(ClsReverseOrderBy.ToString)
                ClsStringBuilder.Replace(ClsTableName & ".", "f.")
                ClsPageQuery.Append(ClsStringBuilder.ToString & ") AS " & ClsTableName)
            ElseIf currentPageNumber > pagesNumber / 2 Then
                Dim ClsLastPageSize As Integer
                ClsLastPageSize = filteredObjectsNumber - ((currentPageNumber - 1) * 50)
                ClsPageQuery.Append(" FROM (SELECT TOP 50")
                ClsPageQuery.Append(" f1." & "* FROM (SELECT TOP " & CStr(ClsLastPageSize))
                ClsPageQuery.Append(" f2." & "* FROM " & ClsTableName & " AS f2")
                If ClsWhere.Length > 0 Then
                    Dim ClsInnerWhereBuilder As New Text.StringBuilder(ClsWhere.ToString)
                    ClsInnerWhereBuilder.Replace(ClsTableName & ".", "f2.")
                    ClsPageQuery.Append(ClsInnerWhereBuilder.ToString)
                End If
                Dim ClsInnerOrderBuilder As New Text.StringBuilder(ClsReverseOrderBy.ToString)
                ClsInnerOrderBuilder.Replace(ClsTableName & ".", "f2.")
                ClsPageQuery.Append(ClsInnerOrderBuilder.ToString & ") AS f1 ")
                If ClsWhere.Length > 0 Then
                    Dim ClsOuterWhereBuilder As New Text.StringBuilder(ClsWhere.ToString)
                    ClsOuterWhereBuilder.Replace(ClsTableName & ".", "f1.")
                    ClsPageQuery.Append(ClsOuterWhereBuilder.ToString)
                End If
                Dim ClsOuterOrderBuilder As New Text.StringBuilder(ClsOrderBy.ToString)
                ClsOuterOrderBuilder.Replace(ClsTableName & ".", "f1.")
                ClsPageQuery.Append(ClsOuterOrderBuilder.ToString & ") AS " & ClsTableName)
            Else
                Dim ClsLastPageSize As Integer
                ClsLastPageSize = currentPageNumber * 50
                ClsPageQuery.Append(" FROM (SELECT TOP 50")
                ClsPageQuery.Append(" f1." & "* FROM (SELECT TOP " & CStr(ClsLastPageSize))
                ClsPageQuery.Append(" f2." & "* FROM " & ClsTableName & " AS f2")
                If ClsWhere.Length > 0 Then
                    Dim ClsInnerWhereBuilder As New Text.StringBuilder(ClsWhere.ToString)
                    ClsInnerWhereBuilder.Replace(ClsTableName & ".", "f2.")
                    ClsPageQuery.Append(ClsInnerWhereBuilder.ToString)
                End If
                Dim ClsInnerOrderBuilder As New Text.StringBuilder(ClsOrderBy.ToString)
                ClsInnerOrderBuilder.Replace(ClsTableName & ".", "f2.")
                ClsPageQuery.Append(ClsInnerOrderBuilder.ToString & ") AS f1")
                If ClsWhere.Length > 0 Then
                    Dim ClsOuterWhereBuilder As New Text.StringBuilder(ClsWhere.ToString)
                    ClsOuterWhereBuilder.Replace(ClsTableName & ".", "f1.")
                    ClsPageQuery.Append(ClsOuterWhereBuilder.ToString)
                End If
                Dim ClsOuterOrderBuilder As New Text.StringBuilder(ClsReverseOrderBy.ToString)
                ClsOuterOrderBuilder.Replace(ClsTableName & ".", "f1.")
                ClsPageQuery.Append(ClsOuterOrderBuilder.ToString & ") AS " & ClsTableName)
            End If
            ' The final statement applies the original WHERE and ORDER BY to the derived table,
            ' which carries the view's name, so the page keeps the requested order.
            ClsResult = GGCI.ExecuteQueryWithResultNoNbr( _
                ClsSelect.ToString & ClsPageQuery.ToString & _
                ClsWhere.ToString & ClsOrderBy.ToString, table)
        Else
            filteredObjectsNumber = 0
            ' The condition 1=2 returns no rows but still gives the table every selected column,
            ' so the column captions below can be set.
            ClsQuery = New Text.StringBuilder(ClsSelect.ToString & " FROM " & ClsTableName & " WHERE 1=2")
            ClsResult = GGCI.ExecuteQueryWithResultNoNbr(ClsQuery.ToString, table)
        End If
        If Not ClsResult Then Exit Function

        ' Only the known view columns get a localized caption; any other column, such as Id, keeps
        ' its default caption.
        For Each ClsColumn In table.Columns
            Select Case ClsColumn.ColumnName
                Case "Code"
                    ClsColumn.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnCode)
                Case "Name"
                    ClsColumn.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnName)
                Case "FamilyTypeLabel"
                    ClsColumn.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnFamilyType)
                Case "ExternalRef"
                    ClsColumn.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnExternalReference)
                Case "FamilyHeadName"
                    ClsColumn.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnClientName)
                Case "FamilyHeadCode"
                    ClsColumn.Caption = MMessage.FindMessage(EGGCDomain.EGGCGMFamily, Error_Renamed.EColumnClientCode)
            End Select
        Next

        Return True

    End Function ' UpdateObjectsPadTable

    ''' <summary>
    ''' Counts the company's Family rows directly, not through the view. The total therefore ignores
    ''' the filters and also includes families the view leaves out. It returns 0 when the query
    ''' fails.
    ''' </summary>
    Public Function GetTotalObjectsNumber(ByVal companyCode As GBasic.GBString) As Integer

        Dim ClsResult As Integer
        Dim ClsTable As System.Data.DataTable

        ClsTable = Nothing
        If GGCI.ExecuteQueryWithResultNoNbr("SELECT COUNT(*) FROM Family WHERE CompanyCode" & companyCode.VBtoSQLEgal, ClsTable) Then
            ClsResult = CInt(ClsTable.Rows(0).Item(0))
        Else
            ClsResult = 0
        End If

        Return ClsResult

    End Function ' GetTotalObjectsNumber

    ''' <summary>
    ''' Returns the 1-based page on which objectId appears under the given filters and sort. It
    ''' counts the filtered rows that sort at or before the object, then divides by 50, rounding up.
    ''' It returns -1 when objectId is empty, when the object is not found in the view, or when the
    ''' counting query fails.
    ''' </summary>
    Public Function GetObjectsPadPage( _
        ByVal companyCode As GBasic.GBString, _
        ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
        ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
        ByVal objectId As String) As Integer

        Dim ClsSelect As New Text.StringBuilder
        Dim ClsFrom As New Text.StringBuilder
        Dim ClsOrderBy As New Text.StringBuilder
        Dim ClsReverseOrderBy As New Text.StringBuilder
        Dim ClsWhere As New Text.StringBuilder
        Dim ClsResult As Integer
        Dim ClsResult2 As Boolean
        Dim ClsQuerry As New Text.StringBuilder
        Dim ClsStringBuilder1 As Text.StringBuilder
        Dim ClsTableName As String

        Dim Id As New GBasic.GBString
        Dim SortProperty As String
        Dim SortField As String
        Dim FieldOrCondition As String
        Dim RecordNumber As Integer
        Dim ResultSet As GBasic.GMDBResultSet = Nothing
        Dim Code As New GBasic.GBString
        Dim Name As New GBasic.GBString
        Dim FamilyType As New GBasic.GBString
        Dim ExternalRef As New GBasic.GBString
        Dim FamilyHeadName As New GBasic.GBString
        Dim FamilyHeadCode As New GBasic.GBString

        If String.IsNullOrEmpty(objectId) Then
            Return -1
        End If

        ClsResult2 = BuildObjectsPadRequest( _
                    companyCode, _
                    filtersFromString, _
                    filtersFromInfoList, _
                    sortDirections, _
                    ClsSelect, _
                    ClsOrderBy, _
                    ClsReverseOrderBy, _
                    ClsWhere)

        ClsTableName = GetFamiliesViewTableName(companyCode)
        ClsFrom = New Text.StringBuilder(" FROM " & ClsTableName)

        ' On verifie l'existence de l'objet pour lequel il a été demandé une page
        ResultSet = Nothing
        ' The object's own row is read first. Its sort-column values are the bounds for the "comes
        ' before" condition built below.
        ClsQuerry = New Text.StringBuilder("SELECT * FROM " & ClsTableName & " WHERE " & ClsTableName & ".Id " & (New GBasic.GBString(objectId)).VBtoSQLEgal)
        RecordNumber = -1
        Code = New GBasic.GBString
        Name = New GBasic.GBString
        FamilyType = New GBasic.GBString
        ExternalRef = New GBasic.GBString
        FamilyHeadName = New GBasic.GBString
        FamilyHeadCode = New GBasic.GBString

        If GGCI.ExecuteQueryWithResult(ClsQuerry.ToString, ResultSet, RecordNumber) Then
            If RecordNumber = 1 Then
                Id.SQLToVB(ResultSet.rdoColumns("Id"))
                Code.SQLToVB(ResultSet.rdoColumns("Code"))
                Name.SQLToVB(ResultSet.rdoColumns("Name"))
                FamilyType.SQLToVB(ResultSet.rdoColumns("FamilyTypeLabel"))
                ' The family type value goes through SetListCode, the same way
                ' BuildObjectsPadRequest treats the FamilyTypeLabel filter value.
                SetListCode(FamilyType)
                ExternalRef.SQLToVB(ResultSet.rdoColumns("ExternalRef"))
                FamilyHeadName.SQLToVB(ResultSet.rdoColumns("FamilyHeadName"))
                FamilyHeadCode.SQLToVB(ResultSet.rdoColumns("FamilyHeadCode"))
            Else
                ResultSet.Close()
                GetObjectsPadPage = -1
                Exit Function
            End If
        End If
        If Not ResultSet Is Nothing Then
            ResultSet.Close()
        End If

        ' This builds " AND (SELECT COUNT(*) FROM view WHERE filters AND Id=x)=1". It must be
        ' built now, before the sort conditions are added to ClsWhere, so that the subquery checks
        ' only the filters. When the object does not pass them, the outer query returns no rows
        ' and the page becomes 1.
        ClsStringBuilder1 = New Text.StringBuilder("(SELECT COUNT(*) FROM " & ClsTableName)
        If ClsWhere.Length > 0 Then
            ClsStringBuilder1.Insert(0, " AND ")
            ClsStringBuilder1.Append(ClsWhere.ToString & " AND ")
        Else
            ClsStringBuilder1.Insert(0, " WHERE ")
            ClsStringBuilder1.Append(" WHERE ")
        End If
        ClsStringBuilder1.Append("Id" & (New GBasic.GBString(objectId)).VBtoSQLEgal & ")=1")

        Dim sortQuery1 As New Text.StringBuilder
        Dim sortQuery2 As New Text.StringBuilder

        ' Builds a lexicographic "sorts before" condition over the sort keys, in dictionary order.
        ' With keys Name and then Code it reads "Name<n OR (Name=n AND Code<c)", where sortQuery1
        ' collects equality tests on the keys already handled. A direction whose integer value is
        ' 0 compares with "<"; any other direction compares with ">".
        If Not sortDirections Is Nothing AndAlso sortDirections.Count > 0 Then
            For Each SortProperty In sortDirections.Keys
                If sortQuery1.Length > 0 Then sortQuery1.Append(" AND ")
                SortField = CStr(ClsTableName & "." & SortProperty & "")
                Dim value As New GBasic.GBString
                ' A sort key not listed here keeps an empty GBString as its comparison value.
                Select Case SortProperty
                    Case "Code"
                        value = Code
                    Case "Name"
                        value = Name
                    Case "FamilyTypeLabel"
                        value = FamilyType
                    Case "ExternalRef"
                        value = ExternalRef
                    Case "FamilyHeadName"
                        value = FamilyHeadName
                    Case "FamilyHeadCode"
                        value = FamilyHeadCode
                End Select


                Dim valueTemp As String
                valueTemp = value.TranslateLikeCriteria(False)
                If valueTemp IsNot Nothing Then
                    ' A translated value only one character long is wrapped in single quotes
                    ' before it is compared.
                    If valueTemp.Length = 1 Then
                        valueTemp = "'" + valueTemp + "'"
                    End If
                End If

                FieldOrCondition = CStr(CStr(SortField & IIf(CInt(sortDirections(SortProperty)) = 0, "<", ">")) & valueTemp)

                If sortQuery2.Length > 0 Then _
                    FieldOrCondition = " OR (" & sortQuery1.ToString & FieldOrCondition & ")"
                sortQuery2.Append(FieldOrCondition)
                sortQuery1.Append(SortField & value.VBtoSQLEgal)
            Next
        End If
        If sortQuery1.Length > 0 Then
            sortQuery1.Append(" AND")
        End If
        ' With no sort keys, the condition starts as 1=0, so only the Id tie-break added next can
        ' select rows.
        If sortQuery2.Length = 0 Then sortQuery2.Append("1=0")
        If sortQuery2.Length > 0 Then
            ' The tie-break keeps rows equal on every sort key whose Id is at or before the
            ' object's Id, matching the ", Id ASC" that BuildObjectsPadRequest appends last. The
            ' Id is rebuilt with FormatId exactly as the view builds it.
            sortQuery2.Append(" OR (" & sortQuery1.ToString)
            sortQuery2.Append(" '" & GGBasic.FormatId( _
                                          New GBasic.GBString("' + RTRIM(" & ClsTableName & ".CompanyCode) + '"), _
                                          New GBasic.GBString("' + RTRIM(" & ClsTableName & ".Code)")) & " <= " & Id.TranslateLikeCriteria(False) & ")")
            ' ClsWhere always holds the company condition at this point, so the sort condition is
            ' ANDed onto it inside parentheses.
            If ClsWhere.Length > 0 Then
                ClsWhere.Append(" AND (" & sortQuery2.ToString & ")")
            Else
                ClsWhere.Append(sortQuery2.ToString)
            End If
        End If
        ' Only the number of rows returned is used; selecting Code just keeps the query light.
        ClsQuerry = New Text.StringBuilder( _
            "SELECT " & ClsTableName & ".Code " & _
            ClsFrom.ToString & ClsWhere.ToString & ClsStringBuilder1.ToString)

        ClsResult = -1
        ResultSet = Nothing
        RecordNumber = -1
        If GGCI.ExecuteQueryWithResult(ClsQuerry.ToString, ResultSet, RecordNumber) Then
            ' The page is the count divided by 50, rounded up: 75 rows give page 2, 100 give 2,
            ' and 0 give 1.
            If RecordNumber = 0 Then
                ClsResult = 1
            ElseIf (RecordNumber Mod 50) = 0 Then
                ClsResult = RecordNumber \ 50
            Else
                ClsResult = RecordNumber \ 50 + 1
            End If
            If Not ResultSet Is Nothing Then ResultSet.Close()
        Else
            If Not ResultSet Is Nothing Then
                ResultSet.Close()
            End If
            ClsResult = -1
        End If

        GetObjectsPadPage = ClsResult

    End Function ' GetObjectsPadPage

    ''' <summary>
    ''' Recreates the view, then fills the SELECT, ORDER BY, reverse ORDER BY and WHERE builders
    ''' used for paging. It returns False only when view creation fails, and in that case the
    ''' builders are left as the caller passed them. sortDirections must not be Nothing, because its
    ''' Keys are enumerated without a check.
    ''' </summary>
    Private Function BuildObjectsPadRequest( _
        ByVal companyCode As GBasic.GBString, _
        ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), _
        ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), _
        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
        ByRef selectClause As Text.StringBuilder, _
        ByRef orderByClause As Text.StringBuilder, _
        ByRef reverseOrderByClause As Text.StringBuilder, _
        ByRef whereClause As Text.StringBuilder) As Boolean

        Dim tableName As String
        Dim filteredProperty As String
        Dim sortProperty As String
        Dim ClsFieldValue As New GBasic.GBString
        Dim filterList As System.Text.StringBuilder

        ' Verification de la présence de la vue create ou de la recreer
        If Not CreateFamiliesView(companyCode) Then
            Return False
        End If

        ' Initialize queries similar to search queries mais sans le filtrage par desc Label
        tableName = GetFamiliesViewTableName(companyCode)
        ' Id comes first in the select list, followed by the display columns that the caption loop
        ' in UpdateObjectsPadTable recognizes.
        selectClause = New Text.StringBuilder("SELECT " & tableName & ".Id, " & tableName & ".Name,")
        selectClause.Append(tableName & ".FamilyHeadName," & tableName & ".FamilyHeadCode,")
        selectClause.Append(tableName & ".FamilyTypeLabel," & tableName & ".Code,")
        selectClause.Append(tableName & ".ExternalRef")

        orderByClause = New Text.StringBuilder
        reverseOrderByClause = New Text.StringBuilder
        ' Each sort key is added in dictionary order, and every direction is flipped in the
        ' reverse clause. {Name: DESC} gives " ORDER BY V.Name DESC, V.Id ASC" and its reverse "
        ' ORDER BY V.Name ASC, V.Id DESC".
        For Each sortProperty In sortDirections.Keys
            If orderByClause.Length > 0 Then orderByClause.Append(", ")
            If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")
            orderByClause.Append(tableName & "." & sortProperty & "")
            reverseOrderByClause.Append(tableName & "." & sortProperty & "")
            If sortDirections(sortProperty) = GBasic.GDeclaration.ESortDirection.DESC Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next
        If orderByClause.Length > 0 Then orderByClause.Append(", ")
        If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")
        ' Id is always the last sort key, so rows with equal sort values still come in a fixed
        ' order. That exact reversal is what lets the paging read pages from the end.
        orderByClause.Append(tableName & ".Id ASC")
        reverseOrderByClause.Append(tableName & ".Id DESC")
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        filterList = New Text.StringBuilder
        If Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
            ' Text filters use LIKE with the value translated by TranslateLikeCriteria.
            For Each filteredProperty In filtersFromString.Keys
                If filterList.Length > 0 Then filterList.Append(" AND ")
                filterList.Append(tableName & "." & filteredProperty & " LIKE " & filtersFromString(filteredProperty).TranslateLikeCriteria(False))
            Next
        End If
        If Not filtersFromInfoList Is Nothing AndAlso filtersFromInfoList.Count > 0 Then
            ' Info-list filters use the comparison from VBtoSQLEgal. The FamilyTypeLabel filter is
            ' compared against the FamilyType column instead, using the child code taken from the
            ' id by GetChildCodeFromId and then passed through SetListCode.
            For Each filteredProperty In filtersFromInfoList.Keys
                If filterList.Length > 0 Then filterList.Append(" AND ")
                ClsFieldValue = New GBasic.GBString
                If filteredProperty = "FamilyTypeLabel" Then
                    filterList.Append(tableName & "." & "FamilyType")
                    ClsFieldValue.Value = (GGBasic.GetChildCodeFromId(filtersFromInfoList(filteredProperty).Value)).Value
                Else
                    filterList.Append(tableName & "." & filteredProperty)
                    ClsFieldValue.Value = filtersFromInfoList(filteredProperty).Value
                End If
                If filteredProperty = "FamilyTypeLabel" Then SetListCode(ClsFieldValue)
                filterList.Append(ClsFieldValue.VBtoSQLEgal)
            Next
        End If
        ' All filters are joined with AND and wrapped as " AND (...)" after the company condition,
        ' giving " WHERE V.CompanyCode... AND (V.Name LIKE ... AND V.FamilyType...)".
        If filterList.Length > 0 Then
            filterList.Insert(0, " AND (")
            filterList.Append(")")
        End If

        whereClause = New Text.StringBuilder(" WHERE " & tableName & ".CompanyCode " & companyCode.VBtoSQLEgal)
        whereClause.Append(filterList.ToString)

        BuildObjectsPadRequest = True

    End Function ' BuildObjectsPadRequest

    ''' <summary>
    ''' Drops and recreates the company's family view on every call. It is a UNION of two parts:
    ''' non-empty families joined to their chef member and that member's client, giving the head
    ''' name and code, and empty families, with NULL in both head columns. The type code and label
    ''' are joined only when CConfig.FamilyTypeList is set; otherwise both are empty strings.
    ''' </summary>
    Private Function CreateFamiliesView(ByVal companyCode As GBasic.GBString) As Boolean
        ' Creation de la vue qui permet d'avoir un Id pour les Famille et qui permet egalement de faire des recherches combinees.
        Dim selectType1ClauseBuilder As Text.StringBuilder
        Dim selectType2ClauseBuilder As Text.StringBuilder
        Dim fromClauseBuilderType1 As Text.StringBuilder
        Dim fromClauseBuilderType2 As Text.StringBuilder
        Dim whereClauseBuilderType1 As Text.StringBuilder
        Dim whereClauseBuilderType2 As Text.StringBuilder
        Dim clsStringBuilder As Text.StringBuilder
        Dim ClsTableName As String

        ' Id is built by FormatId as SQL text that joins the trimmed CompanyCode and Code.
        ' GetObjectsPadPage rebuilds the same expression to compare against it.
        selectType1ClauseBuilder = _
            New Text.StringBuilder("SELECT f.CompanyCode AS CompanyCode, '" & _
            GGBasic.FormatId( _
                New GBasic.GBString("' + RTRIM(f.CompanyCode) + '"), _
                New GBasic.GBString("' + RTRIM(f.Code)")))
        selectType1ClauseBuilder.Append(" AS Id, f.Label AS Name" & _
            IIf(GGCI.InfoListItemIsEmpty(GGCI.CConfig.FamilyTypeList), ", '' AS FamilyType, '' AS FamilyTypeLabel", ", t.Code AS FamilyType, t.Label AS FamilyTypeLabel"))
        selectType1ClauseBuilder.Append(", f.Code, f.FExternalRef AS ExternalRef")
        ' The head name is the trimmed client Name, a space and the trimmed SurName, with
        ' GReplaceNull producing the null handling suited to GGCI.BaseType.
        selectType1ClauseBuilder.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceNull( _
                                        GGCI.BaseType, "LTRIM(RTRIM(c.SurName))", "FamilyHeadName", _
                                        "LTRIM(RTRIM(c.Name)) + ' ' + ", " "))
        selectType1ClauseBuilder.Append(", c.Code AS FamilyHeadCode")

        ' This part is selected over empty families, so it has no client columns and fills both
        ' head columns with NULL.
        selectType2ClauseBuilder = New Text.StringBuilder( _
            "SELECT f.CompanyCode AS CompanyCode, '" & _
            GGBasic.FormatId( _
                New GBasic.GBString("' + RTRIM(f.CompanyCode) + '"), _
                New GBasic.GBString("' + RTRIM(f.Code)")))
        selectType2ClauseBuilder.Append(" AS Id, f.Label AS Name" & _
            IIf(GGCI.InfoListItemIsEmpty(GGCI.CConfig.FamilyTypeList), ", '' AS FamilyType, '' AS FamilyTypeLabel", ", t.Code AS FamilyType, t.Label AS FamilyTypeLabel"))
        selectType2ClauseBuilder.Append(", f.Code, f.FExternalRef AS ExternalRef")
        selectType2ClauseBuilder.Append(", NULL AS FamilyHeadName, NULL AS FamilyHeadCode")


        ' Both FROM clauses start from Family, plus tmpInfoLabel when a type list is configured;
        ' the chef part also adds Member and Client.
        fromClauseBuilderType1 = New Text.StringBuilder(" FROM Family as f" & _
            CStr(IIf(GGCI.InfoListItemIsEmpty(GGCI.CConfig.FamilyTypeList), "", ", tmpInfoLabel AS t")))
        fromClauseBuilderType2 = New Text.StringBuilder(fromClauseBuilderType1.ToString)
        fromClauseBuilderType2.Append(", Member AS m, Client AS c")

        whereClauseBuilderType1 = New Text.StringBuilder( _
            " WHERE f.CompanyCode " & companyCode.VBtoSQLEgal)
        ' A type label row matches when its company equals the family's company or is blank, its
        ' Code equals FamilyType_ListCode, and it belongs to the configured list with the list
        ' info type.
        If Not GGCI.InfoListItemIsEmpty(GGCI.CConfig.FamilyTypeList) Then
            whereClauseBuilderType1.Append(" AND ((f.CompanyCode = t.CompanyCode")
            whereClauseBuilderType1.Append(" OR RTRIM(t.CompanyCode) = '')")
            whereClauseBuilderType1.Append(" AND f.FamilyType_ListCode = t.Code")
            whereClauseBuilderType1.Append(" AND t.InfoList_Code" & GGCI.CConfig.FamilyTypeList.VBtoSQLEgal)
            whereClauseBuilderType1.Append(" AND t.InfoType=" & GDeclaration.EInfoLabelType.EILTList & ")")
        End If

        ' The copy is taken before Empty=True is added to the first clause. The two parts
        ' therefore share the company and type conditions and differ only in the Empty test and
        ' the joins.
        whereClauseBuilderType2 = New Text.StringBuilder(whereClauseBuilderType1.ToString)
        whereClauseBuilderType2.Append(" AND f.Empty = " & (New GBasic.GBBoolean(False)).VBtoSQL(GGCI.BaseType))
        ' on ajoute la possibilité d'avoir une famille sans client
        whereClauseBuilderType2.Append(" AND f.CompanyCode = m.CompanyCode AND f.Code = m.Family_Code")
        whereClauseBuilderType2.Append(" AND m.FamilyChef = " & (New GBasic.GBBoolean(True)).VBtoSQL(GGCI.BaseType))
        whereClauseBuilderType2.Append(" AND m.CompanyCode = c.CompanyCode AND m.Client_Code = c.Code")

        whereClauseBuilderType1.Append(" AND f.Empty = " & (New GBasic.GBBoolean(True)).VBtoSQL(GGCI.BaseType))

        ClsTableName = GetFamiliesViewTableName(companyCode)

        ' Verifier si la table "FamiliesView" existe sous forme de table ou de view
        If GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            GGCI.ExecuteQuery("DROP TABLE " & ClsTableName)
        ElseIf GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            GGCI.ExecuteQuery("DROP VIEW " & ClsTableName)
        End If

        ' Instruction pour la requete qui genere le nom du client auquel appartient la famille cela est utile
        ' pour les modifications de client en cdg
        clsStringBuilder = New Text.StringBuilder("CREATE VIEW " & ClsTableName & " AS ")
        ' The statement is "CREATE VIEW name AS ((chef part) UNION (empty part))". Because Id is
        ' the first column in both parts, it is the view's first column.
        clsStringBuilder.Append( _
            "((" & selectType1ClauseBuilder.ToString & _
            fromClauseBuilderType2.ToString & _
            whereClauseBuilderType2.ToString & _
            ")")
        clsStringBuilder.Append(" UNION ")
        clsStringBuilder.Append( _
            " (" & selectType2ClauseBuilder.ToString & _
            fromClauseBuilderType1.ToString & _
            whereClauseBuilderType1.ToString & _
            "))")

        ' Creation de la vue FamiliesView en reunissant un requete pour les familles des clients avec les familles ayant
        ' Aucun client rattache par la suite le framework permettra de creer une table utilisant comme index le champ Id, c'est
        ' pour cela que le Id doit etre de toute premiere position dans la requete lors de l'initialisation.
        If Not GGCI.ExecuteQuery(clsStringBuilder.ToString) Then
            CreateFamiliesView = False
        Else
            CreateFamiliesView = True
        End If

    End Function ' CreateFamiliesView

    ''' <summary>
    ''' The view name combines the company code and the cash desk code: company C1 at desk D2 gives
    ''' "FamiliesViewC1D2". Recreating one view therefore leaves the views of other companies and
    ''' desks untouched.
    ''' </summary>
    Private Function GetFamiliesViewTableName(ByVal companyCode As GBasic.GBString) As String
        GetFamiliesViewTableName = "FamiliesView" & companyCode.Value & GGCI.CashDeskCode.Value
    End Function ' GetFamiliesViewTableName

    ''' <summary>
    ''' Returns True at the first filter whose value is not empty; when both dictionaries are
    ''' Nothing or empty it returns False. A FamilyTypeLabel value is converted exactly as in
    ''' BuildObjectsPadRequest before the test, so an id that yields an empty code does not count as
    ''' a filter.
    ''' </summary>
    Public Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString)) As Boolean

        Dim ClsResult As Boolean
        Dim ClsFilteredProperty As String
        Dim ClsFieldValue As New GBasic.GBString

        ClsResult = False
        ' Text filters are checked first, and info-list filters are examined only while no filter
        ' has been found yet.
        If Not ClsResult AndAlso Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
            For Each ClsFilteredProperty In filtersFromString.Keys
                ClsResult = Not String.IsNullOrEmpty(filtersFromString(ClsFilteredProperty).Value)
                If ClsResult Then Exit For
            Next
        End If
        If Not ClsResult AndAlso Not filtersFromInfoList Is Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each ClsFilteredProperty In filtersFromInfoList.Keys
                ClsFieldValue = New GBasic.GBString
                If ClsFilteredProperty = "FamilyTypeLabel" Then
                    ClsFieldValue.Value = GGBasic.GetChildCodeFromId(filtersFromInfoList(ClsFilteredProperty).Value).Value
                Else
                    ClsFieldValue.Value = filtersFromInfoList(ClsFilteredProperty).Value
                End If
                If ClsFilteredProperty = "FamilyTypeLabel" Then SetListCode(ClsFieldValue)
                ClsResult = Not String.IsNullOrEmpty(ClsFieldValue.Value)
                If ClsResult Then Exit For
            Next
        End If

        ExistAtLeastOneFilter = ClsResult

    End Function ' ExistAtLeastOneFilter

End Class
