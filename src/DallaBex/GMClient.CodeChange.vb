' Maintains client data of one company in the database: renaming a client code across every table
' that stores it, searching clients by name and surname, and adding or deleting badge history
' rows. Each method builds SQL text by joining column names with GBString conversions and runs it
' through the shared connection object GGlobal.GGCI. Steps are chained on a Boolean result, so the
' first failure skips the steps after it. A Commit or GCommit flag decides whether a method opens
' and ends its own transaction; otherwise no transaction is opened or ended here. The badge
' methods also follow GGCI.ByQuery, which hands the statement to GGQuery.GQuery instead of
' executing it directly.
Imports System.Data.SqlClient
Imports GBasic.GEnumeration
Imports GBasic.GDeclaration

Imports GGSyncro.GEnumeration
Imports GGSyncro.GGSynchronizeCheck
Imports DallaBex.GCEnumeration

Imports GData.GEnumeration
Imports GData.GDeclaration
Imports GGSale.GEnumPaymentOrder
Imports System.Windows.Forms

Partial Public Class GMClient

#Region " Function PUBlic "

    '--------------------------------------------------------------------------------
    'ChangeClientCode
    '--------------------------------------------------------------------------------
    Public Shared Function ChangeClientCode(ByVal CompanyCode As GBasic.GBString, _
                                            ByVal OldCode As GBasic.GBString, _
                                            ByVal NewCode As GBasic.GBString, _
                                            ByVal Commit As Boolean) As Boolean

        ' Renames a client code within one company in three phases. First, the rows for OldCode in
        ' every dependent table are parked on a placeholder code. Then the Client row itself is
        ' renamed, and finally the parked rows are moved to NewCode. No dependent row gets NewCode
        ' before a Client row with that code exists, and none keeps OldCode after the Client row
        ' has changed. For example, with OldCode C001 and NewCode C002, ArchiveOrder rows go from
        ' C001 to TMP to C002, while the Client row goes straight from C001 to C002.
        Dim Query As String
        Dim Res As Boolean
        Dim Tmp As New GBasic.GBString

        ' This is the placeholder that dependent rows carry between the two phases. The second
        ' phase selects rows by this value and the company alone, so any row of those tables
        ' already holding it before the call is moved to NewCode as well.
        Tmp.Value = "TMP"

        ' With Commit set, the whole rename runs in one transaction opened here. With Commit
        ' False, no transaction is opened or ended, and the caller decides what happens to updates
        ' already run when a later one fails.
        If Commit Then
            GGlobal.GGCI.BeginTransaction()
        End If

        'save Client_Code on ArchivePaymentOrder
        '---------------------------------------

        Query = "UPDATE ArchivePaymentOrder SET Client_Code=" & Tmp.VBtoSQL
        ' VBtoSQLEgal is appended straight after the column name, so it supplies both the
        ' comparison and the value. Each WHERE clause also restricts the rows by company, so the
        ' same code in other companies is left untouched.
        Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
        Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
        ' Every later step is guarded by If Res. The first failed statement therefore skips all
        ' remaining updates and the photo rename, and leaves Res False for EndTransaction and for
        ' the return value.
        Res = GGlobal.GGCI.ExecuteQuery(Query)

        'save Client_Code on EncashPaymentOrder
        '--------------------------------------

        If Res Then
            Query = "UPDATE EncashPaymentOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on CancelPaymentOrder
        '--------------------------------------

        If Res Then
            Query = "UPDATE CancelPaymentOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on CurrentPaymentOrder
        '---------------------------------------

        If Res Then
            Query = "UPDATE CurrentPaymentOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on ArchiveOrder
        '--------------------------------

        If Res Then
            Query = "UPDATE ArchiveOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on EditOrder
        '-----------------------------

        If Res Then
            Query = "UPDATE EditOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on CancelOrder
        '-------------------------------

        If Res Then
            Query = "UPDATE CancelOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on CurrentOrder
        '--------------------------------

        If Res Then
            Query = "UPDATE CurrentOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on SOArchiveOrder
        '----------------------------------

        If Res Then
            Query = "UPDATE SOArchiveOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on SOEditOrder
        '-------------------------------

        If Res Then
            Query = "UPDATE SOEditOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on SOCancelOrder
        '---------------------------------

        If Res Then
            Query = "UPDATE SOCancelOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on SOCurrentOrder
        '----------------------------------

        If Res Then
            Query = "UPDATE SOCurrentOrder SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on ClientPaymentOperation
        '-------------------------------------------

        If Res Then
            ' These two tables name their columns ClientCode and ClientCompanyCode, unlike the
            ' order tables. MileHisto below mixes ClientCode with CompanyCode.
            Query = "UPDATE ClientPaymentOperation SET ClientCode=" & Tmp.VBtoSQL
            Query = Query & " WHERE ClientCode" & OldCode.VBtoSQLEgal
            Query = Query & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on ClientSaleOperation
        '---------------------------------------

        If Res Then
            Query = "UPDATE ClientSaleOperation SET ClientCode=" & Tmp.VBtoSQL
            Query = Query & " WHERE ClientCode" & OldCode.VBtoSQLEgal
            Query = Query & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on BadgeHisto
        '------------------------------

        If Res Then
            Query = "UPDATE BadgeHisto SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on MileHisto
        '-----------------------------

        If Res Then
            Query = "UPDATE MileHisto SET ClientCode=" & Tmp.VBtoSQL
            Query = Query & " WHERE ClientCode" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on Member
        '--------------------------

        If Res Then
            ' The brackets quote the table name as an identifier.
            Query = "UPDATE [Member] SET Client_Code=" & Tmp.VBtoSQL
            Query = Query & " WHERE Client_Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'save Client_Code on Client
        '--------------------------

        If Res Then
            ' Only the Client row changes directly from OldCode to NewCode. It is the pivot
            ' between the parking phase above and the moving phase below.
            Query = "UPDATE Client SET Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Code" & OldCode.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on ArchivePaymentOrder
        '-----------------------------------------

        If Res Then
            ' In the moving phase, the same tables, in the same order, now select their rows by
            ' the placeholder and give them NewCode.
            Query = "UPDATE ArchivePaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on EncashPaymentOrder
        '----------------------------------------

        If Res Then
            Query = "UPDATE EncashPaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update ClientCode on CancelPaymentOrder
        '---------------------------------------

        If Res Then
            Query = "UPDATE CancelPaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on CurrentPaymentOrder
        '-----------------------------------------

        If Res Then
            Query = "UPDATE CurrentPaymentOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on ArchiveOrder
        '----------------------------------

        If Res Then
            Query = "UPDATE ArchiveOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on EditOrder
        '-------------------------------

        If Res Then
            Query = "UPDATE EditOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on CancelOrder
        '---------------------------------

        If Res Then
            Query = "UPDATE CancelOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on CurrentOrder
        '----------------------------------

        If Res Then
            Query = "UPDATE CurrentOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on SOArchiveOrder
        '------------------------------------

        If Res Then
            Query = "UPDATE SOArchiveOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on SOEditOrder
        '---------------------------------

        If Res Then
            Query = "UPDATE SOEditOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on SOCancelOrder
        '-----------------------------------

        If Res Then
            Query = "UPDATE SOCancelOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on SOCurrentOrder
        '------------------------------------

        If Res Then
            Query = "UPDATE SOCurrentOrder SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on ClientPaymentOperation
        '--------------------------------------------

        If Res Then
            Query = "UPDATE ClientPaymentOperation SET ClientCode=" & NewCode.VBtoSQL
            Query = Query & " WHERE ClientCode" & Tmp.VBtoSQLEgal
            Query = Query & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on ClientSaleOperation
        '-----------------------------------------

        If Res Then
            Query = "UPDATE ClientSaleOperation SET ClientCode=" & NewCode.VBtoSQL
            Query = Query & " WHERE ClientCode" & Tmp.VBtoSQLEgal
            Query = Query & " AND ClientCompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If


        'Update Client_Code on BadgeHisto
        '--------------------------------

        If Res Then
            Query = "UPDATE BadgeHisto SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update ClientCode on MileHisto
        '------------------------------

        If Res Then
            Query = "UPDATE MileHisto SET ClientCode=" & NewCode.VBtoSQL
            Query = Query & " WHERE ClientCode" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'Update Client_Code on Member
        '----------------------------

        If Res Then
            Query = "UPDATE [Member] SET Client_Code=" & NewCode.VBtoSQL
            Query = Query & " WHERE Client_Code" & Tmp.VBtoSQLEgal
            Query = Query & " AND CompanyCode" & CompanyCode.VBtoSQLEgal
            Res = GGlobal.GGCI.ExecuteQuery(Query)
        End If

        'change photo name
        '------------------------

        If Res Then
            ' The client photo is stored as PathPhoto\code.jpg. It is renamed only when every
            ' database statement succeeded and the old file is accessible. The rename is a file
            ' operation, so EndTransaction below does not roll it back.
            If UpgradeSupport.GBasicGBGlobal_definst.GB.FileIsAccessible(GGlobal.GGCI.PathPhoto & "\" & OldCode.Value & ".jpg", False) Then
                FileSystem.Rename(GGlobal.GGCI.PathPhoto & "\" & OldCode.Value & ".jpg", GGlobal.GGCI.PathPhoto & "\" & NewCode.Value & ".jpg")
            End If
        End If


        ' Res is passed to EndTransaction as the outcome of the whole chain, photo step included.
        If Commit Then
            GGlobal.GGCI.EndTransaction(Res)
        End If

        ChangeClientCode = Res

    End Function

    '--------------------------------------------------------------------------------
    'FindClient
    '--------------------------------------------------------------------------------
    Public Function FindClientByNameSurName(ByVal CompanyCode As GBasic.GBString, ByVal Name As GBasic.GBString, ByVal SurName As GBasic.GBString, ByRef Clients As Collection) As Boolean

        ' Searches one company's clients by name, and also by surname when one is given. Each
        ' matching row becomes a GClient in the caller's Clients collection, keyed by client code.
        ' The method returns False both when the query fails and when it matches nothing, and in
        ' both cases records an info-level EFindCLient error with the company code and name.
        Dim Res As Boolean
        Dim Rs As GBasic.GMDBResultSet
        Dim RecordQt As Integer
        Dim Client As GClient
        Dim Query As String

        Rs = Nothing
        Res = True

        Query = "SELECT CompanyCode,Code,Name,SurName,Sex,BirthDate,Mailing,CommercialMailing,ThirdPartMailing,"
        Query = Query & "Address1,Address2,Address3,Address4,PostCode,Town,Country_ListCode, Nationality_ListCode,"
        Query = Query & "TelephonNumber,MobilNumber,FaxNumber,Mail,Identity_ListCode,IdentityNum,Comment,"
        Query = Query & "Heading_ListCode,ContractCustomer_CompanyCode,ContractCustomer_Code,"
        Query = Query & "Valid,NPAI,InsertDate,UpdateDate,ClientType,CExternalRef,CardQuantity"
        Query = Query & " FROM Client "
        Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ' The name condition is always added, whatever Name holds, while the surname condition
        ' below is optional.
        Query = Query & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "Name", Name.VBtoSQL, False)

        ' A surname held as DBNull adds no surname filter, so the search then returns every client
        ' of the company that matches Name alone.
        If IsDBNull(SurName.Value) = False Then
            Query = Query & " AND " & UpgradeSupport.GBasicGBGlobal_definst.GB.CreateSQLLimitation(True, "surname", SurName.VBtoSQL, False)
        End If

        ' RecordQt receives the row count, which decides between the no-match error and the read
        ' loop.
        Res = GGlobal.GGCI.ExecuteQueryWithResult(Query, Rs, RecordQt)

        If Res Then
            ' An empty result counts as a failure: Res becomes False, the info-level error is
            ' recorded, and Rs is not read.
            If RecordQt = 0 Then
                GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, EErrorLevel.EInfo, "GMClient", "FindClient", CompanyCode.Value & " " & Name.Value, "", 0, "")
                Res = False
            Else
                ' Each row is mapped onto a new GClient column by column, and the cursor advances
                ' with MoveNext until EOF.
                While Rs.EOF = False
                    Client = New GClient
                    Client.CompanyCode.SQLToVB(Rs.rdoColumns("CompanyCode").Value)
                    Client.Code.SQLToVB(Rs.rdoColumns("Code").Value)
                    Client.Name.SQLToVB(Rs.rdoColumns("Name").Value)
                    Client.SurName.SQLToVB(Rs.rdoColumns("SurName").Value)
                    ' The mailing flags, like Valid and NPAI below, receive the column object
                    ' together with GGCI.BaseType rather than the plain value. Their conversion
                    ' can therefore depend on the database type.
                    Client.Mailing.SQLToVB(Rs.rdoColumns("Mailing"), GGlobal.GGCI.BaseType)
                    Client.CommercialMailing.SQLToVB(Rs.rdoColumns("CommercialMailing"), GGlobal.GGCI.BaseType)
                    Client.ThirdPartMailing.SQLToVB(Rs.rdoColumns("ThirdPartMailing"), GGlobal.GGCI.BaseType)
                    Client.Address1.SQLToVB(Rs.rdoColumns("Address1").Value)
                    Client.Address2.SQLToVB(Rs.rdoColumns("Address2").Value)
                    Client.Address3.SQLToVB(Rs.rdoColumns("Address3").Value)
                    Client.Address4.SQLToVB(Rs.rdoColumns("Address4").Value)
                    Client.PostCode.SQLToVB(Rs.rdoColumns("PostCode").Value)
                    Client.Town.SQLToVB(Rs.rdoColumns("Town").Value)
                    Client.Country_ListCode.SQLToVB(Rs.rdoColumns("Country_ListCode").Value)
                    Client.Nationality_ListCode.SQLToVB(Rs.rdoColumns("Nationality_ListCode").Value)
                    Client.TelephonNumber.SQLToVB(Rs.rdoColumns("TelephonNumber").Value)
                    Client.MobilNumber.SQLToVB(Rs.rdoColumns("MobilNumber").Value)
                    Client.FaxNumber.SQLToVB(Rs.rdoColumns("FaxNumber").Value)
                    Client.Mail.SQLToVB(Rs.rdoColumns("Mail").Value)
                    Client.Identity_ListCode.SQLToVB(Rs.rdoColumns("Identity_ListCode").Value)
                    Client.IdentityNum.SQLToVB(Rs.rdoColumns("IdentityNum").Value)
                    Client.Comment.SQLToVB(Rs.rdoColumns("Comment").Value)
                    Client.Heading_ListCode.SQLToVB(Rs.rdoColumns("Heading_ListCode").Value)
                    Client.ContractCustomer_Code.SQLToVB(Rs.rdoColumns("ContractCustomer_Code").Value)
                    Client.ContractCustomer_CompanyCode.SQLToVB(Rs.rdoColumns("ContractCustomer_CompanyCode").Value)
                    Client.Valid.SQLToVB(Rs.rdoColumns("Valid"), GGlobal.GGCI.BaseType)
                    Client.NPAI.SQLToVB(Rs.rdoColumns("NPAI"), GGlobal.GGCI.BaseType)
                    ' The two dates are assigned through CDate from the raw column value, rather
                    ' than through SQLToVB.
                    Client.InsertDate.Value = CDate(Rs.rdoColumns("InsertDate").Value)
                    Client.UpdateDate.Value = CDate(Rs.rdoColumns("UpdateDate").Value)
                    Client.ClientType.SQLToVB(Rs.rdoColumns("ClientType"))
                    Client.CExternalRef.SQLToVB(Rs.rdoColumns("CExternalRef"))
                    ' CardQuantity is copied only when the column is not null. For a null column,
                    ' the new GClient keeps its initial value.
                    If Not IsDBNull(Rs.rdoColumns("CardQuantity").Value) Then
                        Client.CardQuantity = Rs.rdoColumns("CardQuantity").Value
                    End If
                    ' The collection key is the client code, and Collection.Add raises an error if
                    ' that key is already present. The caller's collection must therefore not
                    ' already hold any of the returned codes.
                    Clients.Add(Client, Client.Code.Value)
                    Client = Nothing
                    Rs.MoveNext()
                End While
                ' The result set is closed once every row has been read.
                Rs.Close()
            End If
        Else
            ' A failed query records the same info-level error as an empty result. Res already
            ' holds False from the query.
            GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindCLient, EErrorLevel.EInfo, "GMClient", "FindClient", CompanyCode.Value & " " & Name.Value, "", 0, "")
        End If

        FindClientByNameSurName = Res

    End Function

    '--------------------------------------------------------------------------------
    'AddNewBadgeHisto
    '--------------------------------------------------------------------------------
    Public Function AddNewBadgeHisto(ByVal BadgeHisto As GBadgeHisto, ByVal GCommit As Boolean) As Boolean

        ' Inserts a badge history row while maintaining the favourite flag. A new favourite causes
        ' the client's previous favourite to be unchecked after the insert, and a non-favourite
        ' first badge is promoted to favourite. Loyalty miles cards also trigger
        ' UpdateAllMilesCards. The caller's BadgeHisto object is modified: CreationDate is set to
        ' Now, and Favourite may be switched on.
        Dim Res As Boolean
        Dim Query As String
        Dim NewInternalRef As Double
        Dim Local As Boolean
        Dim RecordQt As Integer
        Dim Rs As GBasic.GMDBResultSet
        Dim OldFavouriteBadgeHisto As GBadgeHisto


        Res = True
        OldFavouriteBadgeHisto = Nothing

        ' The current favourite is looked up before the insert, so the lookup cannot return the
        ' row being added, which itself carries Favourite True. When no favourite is found, the
        ' variable is reset to Nothing and no unchecking happens later.
        If BadgeHisto.Favourite.Value Then
            OldFavouriteBadgeHisto = New GBadgeHisto
            If FindFavouriteBadgeHisto(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, OldFavouriteBadgeHisto) = False Then
                OldFavouriteBadgeHisto = Nothing
            End If
        Else

            RecordQt = 0

            ' COUNT returns exactly one row even for a client with no badges, hence the RecordQt =
            ' 1 test. For example, a client with no badges gets Quantity 0, so the new badge
            ' becomes the favourite; with Quantity 2 the flag stays False.
            Query = "SELECT COUNT(InternalRef) AS Quantity"
            Query = Query & " FROM BadgeHisto"
            Query = Query & " WHERE CompanyCode" & BadgeHisto.CompanyCode.VBtoSQLEgal
            Query = Query & " AND Client_Code" & BadgeHisto.Client_Code.VBtoSQLEgal

            ' The count uses Local rather than Res, so a failed count query leaves Favourite
            ' unchanged without stopping the insert.
            Local = GGlobal.GGCI.ExecuteQueryWithResult(Query, Rs, RecordQt)

            If Local AndAlso RecordQt = 1 Then
                If Rs.rdoColumns("Quantity").Value = 0 Then
                    BadgeHisto.Favourite.Value = True
                End If
            End If

        End If

        ' The new row's key comes from GB.InternalRef. It is not written back to
        ' BadgeHisto.InternalRef, so the caller's object does not receive it.
        NewInternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef

        ' CreationDate is stamped with the current time, replacing any value the caller had set.
        BadgeHisto.CreationDate.Value = Now
        Query = "INSERT INTO BadgeHisto (CompanyCode,InternalRef,Client_Code,NumBadge,"
        Query = Query & "CreationDate,DeliveryDate,EndValidityDate,Valid,CauseDate,"
        Query = Query & "Cause_ListCode,CashState_InternalRef,Manual,Main_NumBadge,"
        Query = Query & "CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,MilesOwner_CompanyCode,MilesOwner_Code)"
        Query = Query & " VALUES (" & BadgeHisto.CompanyCode.VBtoSQL
        Query = Query & "," & NewInternalRef
        Query = Query & "," & BadgeHisto.Client_Code.VBtoSQL
        Query = Query & "," & BadgeHisto.NumBadge.VBtoSQL
        Query = Query & "," & BadgeHisto.CreationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.DeliveryDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.EndValidityDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.Valid.VBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.CauseDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.Cause_ListCode.VBtoSQL
        Query = Query & "," & BadgeHisto.CashState_InternalRef.VBtoSQL
        Query = Query & "," & BadgeHisto.Manual.VBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.Main_NumBadge.VBtoSQL
        ' CardSystemCode and CardType are joined into the statement as they are, without the
        ' VBtoSQL conversion used for the other fields.
        Query = Query & "," & BadgeHisto.CardSystemCode
        Query = Query & "," & BadgeHisto.CardType
        Query = Query & "," & BadgeHisto.ContractCode.VBtoSQL
        Query = Query & "," & BadgeHisto.UnpaidCard.VBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.Favourite.VBtoSQL(GGlobal.GGCI.BaseType)
        Query = Query & "," & BadgeHisto.MilesOwner_CompanyCode.VBtoSQL
        Query = Query & "," & BadgeHisto.MilesOwner_Code.VBtoSQL
        Query = Query & ")"

        ' In ByQuery mode, the statement is given to a GGQuery.GQuery together with the DSN
        ' instead of running on GGCI. GCommit is not consulted on this path, and no error context
        ' is set when it fails. The miles and favourite follow-up steps still run in the same
        ' order.
        If GGlobal.GGCI.ByQuery Then
            Dim GQuery As New GGQuery.GQuery

            GQuery.DSN.Value = GGlobal.GGCI.DSN
            GQuery.Query.Value = Query

            If Res Then
                Res = GQuery.AddNew(True)
            End If

            If Res Then
                ' For a loyalty miles card, UpdateAllMilesCards receives the client, the miles
                ' owner and the contract code of the new badge. It runs only after the insert
                ' succeeded.
                If BadgeHisto.CardType = GData.GDeclaration.ECardType.ELOYALTY_MILES Then
                    Res = UpdateAllMilesCards(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, BadgeHisto.ContractCode)
                End If
            End If

            If Res Then
                If OldFavouriteBadgeHisto Is Nothing = False Then
                    ' The old favourite is unchecked last, by its company and internal reference.
                    ' If the insert or the miles step failed, it keeps its flag.
                    Res = UncheckOldFavouriteBadgeHisto(OldFavouriteBadgeHisto.CompanyCode, OldFavouriteBadgeHisto.InternalRef)
                End If
            End If
        Else
            ' Unlike the other methods here, the result of BeginTransaction is kept. If it fails,
            ' Res is False, no statement runs, and EndTransaction is still called with False.
            If GCommit Then
                Res = GGlobal.GGCI.BeginTransaction
            End If

            If Res Then
                Res = GGlobal.GGCI.ExecuteQuery(Query)
            End If

            If Res Then
                If BadgeHisto.CardType = GData.GDeclaration.ECardType.ELOYALTY_MILES Then
                    Res = UpdateAllMilesCards(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, BadgeHisto.ContractCode)
                End If
            End If

            If Res Then
                If OldFavouriteBadgeHisto Is Nothing = False Then
                    Res = UncheckOldFavouriteBadgeHisto(OldFavouriteBadgeHisto.CompanyCode, OldFavouriteBadgeHisto.InternalRef)
                End If
            End If

            If GCommit Then
                GGlobal.GGCI.EndTransaction(Res)
            End If

            ' On the direct path, a failure completes GGCI.Error with this class, this method, and
            ' the company and client code.
            If Res = False Then
                GGlobal.GGCI.Error.Class = "GMClient"
                GGlobal.GGCI.Error.Method = "AddNewBadgeHisto"
                GGlobal.GGCI.Error.Info = BadgeHisto.CompanyCode.Value & " " & BadgeHisto.Client_Code.Value
            End If
        End If


        AddNewBadgeHisto = Res

    End Function

    '--------------------------------------------------------------------------------
    'DeleteBadgeHisto
    '--------------------------------------------------------------------------------
    Public Function DeleteBadgeHisto(ByVal BadgeHisto As GBadgeHisto, ByVal GCommit As Boolean) As Boolean

        ' Deletes one badge history row, identified by company and internal reference. The
        ' favourite flag of the client's remaining rows is not adjusted. It uses the same split
        ' between ByQuery and direct execution as AddNewBadgeHisto.
        Dim Res As Boolean
        Dim Query As String

        Res = True

        Query = "DELETE FROM BadgeHisto" & _
                " WHERE CompanyCode" & BadgeHisto.CompanyCode.VBtoSQLEgal & _
                " AND InternalRef" & BadgeHisto.InternalRef.VBtoSQLEgal

        If GGlobal.GGCI.ByQuery Then
            Dim GQuery As New GGQuery.GQuery

            GQuery.DSN.Value = GGlobal.GGCI.DSN
            GQuery.Query.Value = Query

            If Res Then
                Res = GQuery.AddNew(True)
            End If
        Else
            ' With GCommit set, the single DELETE runs in its own transaction, which is ended with
            ' the DELETE's outcome.
            If GCommit Then
                GGlobal.GGCI.BeginTransaction()
            End If

            If Res Then
                Res = GGlobal.GGCI.ExecuteQuery(Query)
            End If

            If GCommit Then
                GGlobal.GGCI.EndTransaction(Res)
            End If

            If Res = False Then
                ' The recorded info uses the Client_Code of the passed object, even though the row
                ' was selected by InternalRef.
                GGlobal.GGCI.Error.Class = "GMClient"
                GGlobal.GGCI.Error.Method = "DeleteBadgeHisto"
                GGlobal.GGCI.Error.Info = BadgeHisto.CompanyCode.Value & " " & BadgeHisto.Client_Code.Value
            End If
        End If

        DeleteBadgeHisto = Res

    End Function

    '--------------------------------------------------------------------------------
    'DeleteAllBadgeHistoOfClient
    '--------------------------------------------------------------------------------
    Public Function DeleteAllBadgeHistoOfClient(ByVal Client As GClient, ByVal GCommit As Boolean) As Boolean

        ' Removes every badge history row of the client, matched by the client's company and Code
        ' fields. A client without badges has no rows deleted.
        Dim Res As Boolean
        Dim Query As String

        Res = True

        Query = "DELETE FROM BadgeHisto"
        Query = Query & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        Query = Query & " AND Client_Code" & Client.Code.VBtoSQLEgal

        ' ByQuery mode hands the DELETE to GGQuery.GQuery, and GCommit only matters on the direct
        ' path below.
        If GGlobal.GGCI.ByQuery Then
            Dim GQuery As New GGQuery.GQuery

            GQuery.DSN.Value = GGlobal.GGCI.DSN
            GQuery.Query.Value = Query

            If Res Then
                Res = GQuery.AddNew(True)
            End If
        Else
            If GCommit Then
                GGlobal.GGCI.BeginTransaction()
            End If

            If Res Then
                Res = GGlobal.GGCI.ExecuteQuery(Query)
            End If

            If GCommit Then
                GGlobal.GGCI.EndTransaction(Res)
            End If

            If Res = False Then
                GGlobal.GGCI.Error.Class = "GMClient"
                GGlobal.GGCI.Error.Method = "DeleteAllBadgeHistoOfClient"
                GGlobal.GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
            End If
        End If

        DeleteAllBadgeHistoOfClient = Res

    End Function

#End Region

End Class
