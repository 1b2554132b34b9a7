' GMClient reads and writes rows of the Client table for one company. It builds SQL text from
' GBString values and runs it through GGCI. The lookups copy the current result row into a GClient
' through InitWithResult. FindFirstClient opens a cursor in the ClientResult field and
' FindNextClient walks that cursor, so the two must be called in that order. AddNewClient and
' UpdateClient first pass the list-code fields through SetAllListCodes, then send the statement
' either through a GQuery (when GGCI.ByQuery is set) or through GGCI.ExecuteQuery, optionally
' inside a transaction. Failures are reported by a False return plus details recorded on
' GGCI.Error.
Option Strict Off
Option Explicit On
Imports GBasic
Imports GGQuery

Partial Public Class GMClient
    Dim HistoResult As GMDBResultSet
    ''' <summary>
    ''' Cursor shared by FindFirstClient and FindNextClient; it stays open between calls until
    ''' FindNextClient reaches EOF or FindFirstClient finds no rows.
    ''' </summary>
    Dim ClientResult As GMDBResultSet

    ''' <summary>
    ''' Returns the Family_Code of the Member row matching both codes, or Nothing unless exactly one
    ''' row matches.
    ''' </summary>
    Public Function WhatIsFamily _
    (ByVal CompanyCode As GBString, ByVal ClientCode As GBString) _
    As GBString
        Dim rdoResult As GMDBResultSet = Nothing
        WhatIsFamily = New GBString
        Dim Found As Boolean
        Dim NbrRecs As Integer
        Dim sSql As String

        sSql = "SELECT Family_Code FROM [Member]"

        ' Each column name is followed directly by VBtoSQLEgal, so that call supplies both the
        ' comparison and the literal value.
        sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSql = sSql & " AND Client_Code" & ClientCode.VBtoSQLEgal

        Found = GGCI.ExecuteQueryWithResult(sSql, rdoResult, NbrRecs)
        ' Both conditions are required; a query that succeeds but returns, say, 2 rows falls to
        ' the Else branch and the caller gets Nothing, not one of the two families.
        If Found And NbrRecs = 1 Then
            WhatIsFamily.SQLToVB(rdoResult.rdoColumns("Family_Code").Value)
            WhatIsFamily = WhatIsFamily
        Else
            If NbrRecs <> 0 Then rdoResult.Close()
            ' Callers must test for Nothing, since neither no match nor duplicate matches yields
            ' an empty GBString.
            WhatIsFamily = Nothing
        End If

        If Not rdoResult Is Nothing Then rdoResult.Close()
    End Function

    ''' <summary>
    ''' Copies the current row of result into Client field by field; every column read here must
    ''' appear in the SELECT lists of FindClientFromRef, FindClient and FindFirstClient, or the
    ''' lookup by name will fail.
    ''' </summary>
    Private Sub InitWithResult(ByVal result As GMDBResultSet, ByRef Client As GClient)
        '*************************************************************************
        'Purpose : Initialize Client with the result of the query.
        'Inputs  : result (selection of client), Client
        'Outputs : Client
        '*************************************************************************

        Client.CompanyCode.SQLToVB(result.rdoColumns("CompanyCode").Value)
        Client.Code.SQLToVB(result.rdoColumns("Code").Value)
        Client.Name.SQLToVB(result.rdoColumns("Name").Value)
        Client.SurName.SQLToVB(result.rdoColumns("SurName").Value)
        Client.Sex.SQLToVB(result.rdoColumns("Sex").Value)
        Client.BirthDate.SQLToVB(result.rdoColumns("BirthDate").Value)
        ' The mailing flags, Valid and NPAI receive the column object with GGCI.BaseType instead
        ' of its Value, so their conversion depends on the database type in use.
        Client.Mailing.SQLToVB(result.rdoColumns("Mailing"), GGCI.BaseType)
        Client.CommercialMailing.SQLToVB(result.rdoColumns("CommercialMailing"), GGCI.BaseType)
        Client.ThirdPartMailing.SQLToVB(result.rdoColumns("ThirdPartMailing"), GGCI.BaseType)
        Client.Address1.SQLToVB(result.rdoColumns("Address1").Value)
        Client.Address2.SQLToVB(result.rdoColumns("Address2").Value)
        Client.Address3.SQLToVB(result.rdoColumns("Address3").Value)
        Client.Address4.SQLToVB(result.rdoColumns("Address4").Value)
        Client.PostCode.SQLToVB(result.rdoColumns("PostCode").Value)
        Client.Town.SQLToVB(result.rdoColumns("Town").Value)
        Client.Country_ListCode.SQLToVB(result.rdoColumns("Country_ListCode").Value)
        Client.Nationality_ListCode.SQLToVB(result.rdoColumns("Nationality_ListCode").Value)
        Client.TelephonNumber.SQLToVB(result.rdoColumns("TelephonNumber").Value)
        Client.MobilNumber.SQLToVB(result.rdoColumns("MobilNumber").Value)
        Client.FaxNumber.SQLToVB(result.rdoColumns("FaxNumber").Value)
        Client.Mail.SQLToVB(result.rdoColumns("Mail").Value)
        Client.Identity_ListCode.SQLToVB(result.rdoColumns("Identity_ListCode").Value)
        Client.IdentityNum.SQLToVB(result.rdoColumns("IdentityNum").Value)
        Client.Comment.SQLToVB(result.rdoColumns("Comment").Value)
        Client.Heading_ListCode.SQLToVB(result.rdoColumns("Heading_ListCode").Value)
        Client.ContractCustomer_Code.SQLToVB(result.rdoColumns("ContractCustomer_Code").Value)
        Client.ContractCustomer_CompanyCode.SQLToVB(result.rdoColumns("ContractCustomer_CompanyCode").Value)
        Client.Valid.SQLToVB(result.rdoColumns("Valid"), GGCI.BaseType)
        Client.NPAI.SQLToVB(result.rdoColumns("NPAI"), GGCI.BaseType)
        ' The two dates are assigned raw rather than through SQLToVB, so the column value is taken
        ' as is.
        Client.InsertDate.Value = result.rdoColumns("InsertDate").Value
        Client.UpdateDate.Value = result.rdoColumns("UpdateDate").Value
        ' ClientType and CExternalRef take the column object without a base type, unlike the flag
        ' fields above.
        Client.ClientType.SQLToVB(result.rdoColumns("ClientType"))
        Client.CExternalRef.SQLToVB(result.rdoColumns("CExternalRef"))
        ' A null CardQuantity leaves whatever value Client already held, so a reused GClient can
        ' carry a stale quantity into the next row.
        If Not IsDBNull(result.rdoColumns("CardQuantity").Value) Then
            Client.CardQuantity = result.rdoColumns("CardQuantity").Value
        End If
    End Sub
    ''' <summary>
    ''' Looks up a client by company and external reference; returns True and fills Client only when
    ''' exactly one row matches, otherwise Client is left untouched.
    ''' </summary>
    Public Function FindClientFromRef(ByVal CompanyCode As GBString, ByVal Ref As GBString, ByRef Client As GClient) As Boolean
        '*************************************************************************
        'Purpose : Find the client with his external reference.
        'Inputs  : CompanyCode, Ref
        'Outputs : Client
        '*************************************************************************

        Dim FindClientResult As GMDBResultSet = Nothing
        ' The initial True is always overwritten by the query result below.
        Dim Found As Boolean = True
        Dim NbrRecs As Integer
        Dim sSql As String

        sSql = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        sSql = sSql & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        sSql = sSql & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,"
        sSql = sSql & "Comment,Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        sSql = sSql & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        sSql = sSql & " FROM Client "
        sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSql = sSql & " AND CExternalRef" & Ref.VBtoSQLEgal
        Found = GGCI.ExecuteQueryWithResult(sSql, FindClientResult, NbrRecs)
        If Found Then
            If NbrRecs = 1 Then
                InitWithResult(FindClientResult, Client)
            Else
                ' Reached when the query ran but returned zero or several rows; a reference shared
                ' by two clients is therefore treated as not found and logged at info level.
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.EInfo, "GMClient", "FindClientFromRef", CompanyCode.Value & " " & Ref.Value, "", 0, "")
                Found = False
            End If
        Else
            ' Reached when the query itself failed; Found is already False here, and the same
            ' info-level error is recorded.
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.EInfo, "GMClient", "FindClientFromRef", CompanyCode.Value & " " & Ref.Value, "", 0, "")
        End If
        ' The result set is closed before returning, so no cursor outlives this call.
        If Not FindClientResult Is Nothing Then FindClientResult.Close()
        FindClientFromRef = Found
    End Function
    ''' <summary>
    ''' Same contract as FindClientFromRef, but keyed on CompanyCode and Code: True and a filled
    ''' Client only for a single matching row.
    ''' </summary>
    Public Function FindClient(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Client As GClient) As Boolean
        '*************************************************************************
        'Purpose : Find the client with his Code.
        'Inputs  : CompanyCode, Code
        'Outputs : Client
        '*************************************************************************

        Dim FindClientResult As GMDBResultSet = Nothing
        Dim Found As Boolean = True
        Dim NbrRecs As Integer
        Dim sSql As String

        sSql = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        sSql = sSql & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        sSql = sSql & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,"
        sSql = sSql & "Comment,Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        sSql = sSql & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        sSql = sSql & " FROM Client "
        sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        sSql = sSql & " AND Code" & Code.VBtoSQLEgal
        Found = GGCI.ExecuteQueryWithResult(sSql, FindClientResult, NbrRecs)
        If Found Then
            If NbrRecs = 1 Then
                InitWithResult(FindClientResult, Client)
            Else
                GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.EInfo, "GMClient", "FindClient", CompanyCode.Value & " " & Code.Value, "", 0, "")
                ' Zero rows and duplicate rows both end as False with an info-level error carrying
                ' the two codes.
                Found = False
            End If
        Else
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.EInfo, "GMClient", "FindClient", CompanyCode.Value & " " & Code.Value, "", 0, "")
        End If
        If Not FindClientResult Is Nothing Then FindClientResult.Close()
        FindClient = Found
    End Function

    ''' <summary>
    ''' Returns True when the count query ran, with nbr holding the number of Client rows for the
    ''' company.
    ''' </summary>
    Public Function CountAllClients(ByVal CompanyCode As GBString, ByRef nbr As Integer) As Boolean


        Dim Result As GMDBResultSet = Nothing
        Dim Found As Boolean

        Dim sSql As String
        sSql = "SELECT COUNT(*) as Nbr"
        sSql = sSql & " FROM Client"
        sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' nbr is passed as the row-count output of the query and is then overwritten below.
        Found = GGCI.ExecuteQueryWithResult(sSql, Result, nbr)
        If Found Then
            ' The query yields one row, so nbr is first set to 1 and then replaced by the COUNT
            ' value; for 250 clients it ends at 250.
            nbr = Result.rdoColumns("nbr").Value
        End If
        If Not Result Is Nothing Then Result.Close()
        CountAllClients = Found
    End Function
    ''' <summary>
    ''' Opens a cursor on all clients of the company in ClientResult and loads the first row into
    ''' Client. The cursor is left open on success so that FindNextClient can continue from it. The
    ''' query has no ORDER BY, so "first" is whatever row the database returns first.
    ''' </summary>
    Public Function FindFirstClient(ByVal CompanyCode As GBString, ByRef Client As GClient) As Boolean
        '*************************************************************************
        'Purpose : Find the first client of the company.
        'Inputs  : CompanyCode
        'Outputs : Client
        '*************************************************************************


        Dim Found As Boolean
        Dim NbrRecs As Integer


        Dim sSql As String
        sSql = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        sSql = sSql & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        sSql = sSql & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,"
        sSql = sSql & "Comment,Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        sSql = sSql & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        sSql = sSql & " FROM Client"
        sSql = sSql & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        Found = GGCI.ExecuteQueryWithResult(sSql, ClientResult, NbrRecs)
        ' An empty result is closed at once and turned into a not-found outcome, so FindNextClient
        ' must not be called afterwards.
        If NbrRecs = 0 And Not ClientResult Is Nothing Then
            ClientResult.Close()
            Found = False
        End If
        If Found Then
            InitWithResult(ClientResult, Client)
        End If
        If Not Found Then
            ' Any failure, whether the query failed or returned no rows, is logged at info level
            ' with no key information.
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, GBasic.GDeclaration.EErrorLevel.EInfo, "GMClient", "FindFirstClient", "", "", 0, "")
        End If
        FindFirstClient = Found
    End Function
    ''' <summary>
    ''' Advances the cursor left open by a successful FindFirstClient and loads the new row. With 3
    ''' matching rows, FindFirstClient returns row 1, two calls here return rows 2 and 3, and the
    ''' third call returns False.
    ''' </summary>
    Public Function FindNextClient(ByRef Client As GClient) As Boolean
        '*************************************************************************
        'Purpose : Find the Next Client (after FindFirstClient).
        'Inputs  : 
        'Outputs : Client
        '*************************************************************************

        Dim Found As Boolean
        Found = True
        ' ClientResult must already be open; this method never opens it.
        ClientResult.MoveNext()
        ' On reaching the end the cursor is closed, so iteration ends here and Client keeps the
        ' last row loaded.
        If ClientResult.EOF Then
            Found = False
            ClientResult.Close()
        End If
        If Found Then
            InitWithResult(ClientResult, Client)
        End If
        FindNextClient = Found
    End Function
    ''' <summary>
    ''' Passes each list-code field, including ClientType, through SetListCode so that insert and
    ''' update write the adjusted values.
    ''' </summary>
    Private Sub SetAllListCodes(ByRef C As GClient)
        '*************************************************************************
        'Purpose : Set all list codes (setup of the last code list + 1)
        'Inputs  : Client
        'Outputs : Client
        '*************************************************************************

        SetListCode(C.Nationality_ListCode)
        SetListCode(C.Country_ListCode)
        SetListCode(C.Heading_ListCode)
        SetListCode(C.Identity_ListCode)
        SetListCode(C.ClientType)
    End Sub
    ''' <summary>
    ''' Inserts one Client row built from every field of Client. The column list has 34 names and
    ''' the VALUES part must append them in the same order, so adding a column means editing both in
    ''' step and also InitWithResult and the SELECT lists.
    ''' </summary>
    Public Function AddNewClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        '*************************************************************************
        'Purpose : Add a new client.
        'Inputs  : Client, GCommit
        'Outputs : 
        '*************************************************************************


        Dim Found As Boolean = True

        Dim sSql As String
        ' Runs before the SQL text is built, so the list codes written are those set by
        ' SetListCode.
        SetAllListCodes(Client)


        sSql = "INSERT INTO Client (CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        sSql = sSql & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode,Nationality_ListCode,"
        sSql = sSql & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,Comment,"
        sSql = sSql & "Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        sSql = sSql & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity)"
        sSql = sSql & " VALUES (" & Client.CompanyCode.VBtoSQL
        sSql = sSql & "," & Client.Code.VBtoSQL
        sSql = sSql & "," & Client.Name.VBtoSQL
        sSql = sSql & "," & Client.SurName.VBtoSQL
        sSql = sSql & "," & Client.Sex.VBtoSQL
        If GGCI.ByQuery Then
            sSql = sSql & "," & Client.BirthDate.DateTimeVBtoSQL(GGCI.BaseType)
        Else
            sSql = sSql & "," & Client.BirthDate.DateTimeVBtoSQL(GGCI.BaseType)
        End If
        sSql = sSql & "," & Client.Mailing.VBtoSQL(GGCI.BaseType)
        sSql = sSql & "," & Client.CommercialMailing.VBtoSQL(GGCI.BaseType)
        sSql = sSql & "," & Client.ThirdPartMailing.VBtoSQL(GGCI.BaseType)
        sSql = sSql & "," & Client.Address1.VBtoSQL
        sSql = sSql & "," & Client.Address2.VBtoSQL
        sSql = sSql & "," & Client.Address3.VBtoSQL
        sSql = sSql & "," & Client.Address4.VBtoSQL
        sSql = sSql & "," & Client.PostCode.VBtoSQL
        sSql = sSql & "," & Client.Town.VBtoSQL
        sSql = sSql & "," & Client.Country_ListCode.VBtoSQL
        sSql = sSql & "," & Client.Nationality_ListCode.VBtoSQL
        sSql = sSql & "," & Client.TelephonNumber.VBtoSQL
        sSql = sSql & "," & Client.MobilNumber.VBtoSQL
        sSql = sSql & "," & Client.FaxNumber.VBtoSQL
        sSql = sSql & "," & Client.Mail.VBtoSQL
        sSql = sSql & "," & Client.Identity_ListCode.VBtoSQL
        sSql = sSql & "," & Client.IdentityNum.VBtoSQL
        sSql = sSql & "," & Client.Comment.VBtoSQL
        sSql = sSql & "," & Client.Heading_ListCode.VBtoSQL
        sSql = sSql & "," & Client.ContractCustomer_CompanyCode.VBtoSQL
        sSql = sSql & "," & Client.ContractCustomer_Code.VBtoSQL
        If GGCI.ByQuery Then
            sSql = sSql & "," & Client.Valid.VBtoSQL(GGCI.BaseType)
            sSql = sSql & "," & Client.NPAI.VBtoSQL(GGCI.BaseType)
            sSql = sSql & "," & Client.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
            sSql = sSql & "," & Client.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        Else
            sSql = sSql & "," & Client.Valid.VBtoSQL(GGCI.BaseType)
            sSql = sSql & "," & Client.NPAI.VBtoSQL(GGCI.BaseType)
            sSql = sSql & "," & Client.InsertDate.DateTimeVBtoSQL(GGCI.BaseType)
            sSql = sSql & "," & Client.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        End If
        sSql = sSql & "," & Client.ClientType.VBtoSQL
        sSql = sSql & "," & Client.CExternalRef.VBtoSQL
        ' CardQuantity is appended as a bare number without quoting, unlike the GBString fields,
        ' which format their own literals.
        sSql = sSql & "," & CStr(Client.CardQuantity)
        sSql = sSql & ")"
        ' In query mode the statement goes through GQuery.AddNew, GCommit is ignored and no error
        ' context is set on GGCI.Error.
        If GGCI.ByQuery Then
            Dim Q As New GQuery
            Q.DSN.Value = GGCI.DSN
            Q.Query.Value = sSql
            If Found Then Found = Q.AddNew(True)
        Else
            ' With GCommit the insert runs in its own transaction; if the transaction cannot
            ' start, the insert is skipped and False is returned.
            If GCommit Then Found = GGCI.BeginTransaction
            If Found Then Found = GGCI.ExecuteQuery(sSql)
            ' The outcome is passed to EndTransaction, so a failed insert does not end the
            ' transaction the same way as a successful one. Without GCommit, the caller owns the
            ' transaction.
            If GCommit Then GGCI.EndTransaction(Found)
            ' On failure in direct mode, the class, method and key are written onto GGCI.Error for
            ' the caller to report.
            If Not Found Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "AddNewClient"
                GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
            End If
        End If
        AddNewClient = Found
    End Function
    ''' <summary>
    ''' Rewrites every column of the client identified by CompanyCode and Code except those two keys
    ''' and InsertDate, so the whole object is saved, not only the changed fields.
    ''' </summary>
    Public Function UpdateClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean
        '*************************************************************************
        'Purpose : Update a Client.
        'Inputs  : Client, GCommit
        'Outputs : 
        '*************************************************************************
        Dim Found As Boolean = True
        Dim sSql As String

        SetAllListCodes(Client)
        ' The timestamp is stamped on the caller's object too, because it is set on Client before
        ' being written to the UPDATE text.
        Client.UpdateDate.Value = Now

        sSql = "UPDATE Client SET Name=" & Client.Name.VBtoSQL
        sSql = sSql & ", SurName=" & Client.SurName.VBtoSQL
        sSql = sSql & ", Sex=" & Client.Sex.VBtoSQL
        If GGCI.ByQuery Then
            sSql = sSql & ", BirthDate=" & Client.BirthDate.DateTimeVBtoSQL(GGCI.BaseType)
        Else
            sSql = sSql & ", BirthDate=" & Client.BirthDate.DateTimeVBtoSQL(GGCI.BaseType)
        End If
        sSql = sSql & ", Mailing=" & Client.Mailing.VBtoSQL(GGCI.BaseType)
        sSql = sSql & ", CommercialMailing=" & Client.CommercialMailing.VBtoSQL(GGCI.BaseType)
        sSql = sSql & ", ThirdPartMailing=" & Client.ThirdPartMailing.VBtoSQL(GGCI.BaseType)
        sSql = sSql & ", Address1=" & Client.Address1.VBtoSQL
        sSql = sSql & " , Address2=" & Client.Address2.VBtoSQL
        sSql = sSql & " , Address3=" & Client.Address3.VBtoSQL
        sSql = sSql & " , Address4=" & Client.Address4.VBtoSQL
        sSql = sSql & " , PostCode=" & Client.PostCode.VBtoSQL
        sSql = sSql & " , Town=" & Client.Town.VBtoSQL
        sSql = sSql & " , Country_ListCode=" & Client.Country_ListCode.VBtoSQL
        sSql = sSql & " , Nationality_ListCode=" & Client.Nationality_ListCode.VBtoSQL

        sSql = sSql & " , TelephonNumber=" & Client.TelephonNumber.VBtoSQL
        sSql = sSql & " , MobilNumber=" & Client.MobilNumber.VBtoSQL
        sSql = sSql & " , FaxNumber=" & Client.FaxNumber.VBtoSQL
        sSql = sSql & " , Mail=" & Client.Mail.VBtoSQL

        sSql = sSql & " , Identity_ListCode=" & Client.Identity_ListCode.VBtoSQL
        sSql = sSql & " , IdentityNum=" & Client.IdentityNum.VBtoSQL

        sSql = sSql & " , Comment=" & Client.Comment.VBtoSQL
        sSql = sSql & " , Heading_ListCode=" & Client.Heading_ListCode.VBtoSQL
        sSql = sSql & " , ContractCustomer_CompanyCode=" & Client.ContractCustomer_CompanyCode.VBtoSQL
        sSql = sSql & " , ContractCustomer_Code=" & Client.ContractCustomer_Code.VBtoSQL
        If GGCI.ByQuery Then
            sSql = sSql & " , Valid=" & Client.Valid.VBtoSQL(GGCI.BaseType)
            sSql = sSql & " , NPAI=" & Client.NPAI.VBtoSQL(GGCI.BaseType)
            sSql = sSql & " , UpdateDate=" & Client.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        Else
            sSql = sSql & " , Valid=" & Client.Valid.VBtoSQL(GGCI.BaseType)
            sSql = sSql & " , NPAI=" & Client.NPAI.VBtoSQL(GGCI.BaseType)
            sSql = sSql & " , UpdateDate=" & Client.UpdateDate.DateTimeVBtoSQL(GGCI.BaseType)
        End If
        sSql = sSql & " , ClientType=" & Client.ClientType.VBtoSQL
        sSql = sSql & " , CExternalRef=" & Client.CExternalRef.VBtoSQL
        sSql = sSql & " , CardQuantity=" & CStr(Client.CardQuantity)
        ' The key comes from the object itself, so changing Client.Code before calling updates a
        ' different row, or none.
        sSql = sSql & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        sSql = sSql & " AND Code" & Client.Code.VBtoSQLEgal
        If GGCI.ByQuery Then
            Dim Q As New GQuery
            Q.DSN.Value = GGCI.DSN
            Q.Query.Value = sSql
            ' Query mode sends the UPDATE text through the same GQuery.AddNew call used for
            ' inserts and ignores GCommit.
            If Found Then Found = Q.AddNew(True)
        Else
            ' Transaction handling matches AddNewClient: begin only with GCommit, skip execution
            ' if begin fails, then end the transaction with the outcome.
            If GCommit Then Found = GGCI.BeginTransaction
            If Found Then Found = GGCI.ExecuteQuery(sSql)
            If GCommit Then GGCI.EndTransaction(Found)
            If Not Found Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "UpdateClient"
                GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
            End If
        End If
        UpdateClient = Found
    End Function
End Class
