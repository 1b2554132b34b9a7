' Reads and updates a client's miles data, which is held in two tables: MileHisto rows with
' quantities, and BadgeHisto rows of card type 22. In BadgeHisto, the MilesOwner columns are
' tested for NULL to tell a client's own cards from cards linked to an owner client. Each method
' builds its SQL by concatenation and runs it through GGCI. It closes any result set it got back,
' and returns a neutral value (0, False or Nothing) when the query fails or finds nothing. Most
' readers look only at the first row; FindAllLinkedMilesBadgeHisto walks all rows. The write
' methods either execute directly through GGCI or, when GGCI.ByQuery is set, hand the statement to
' a GGQuery.GQuery bound to GGCI.DSN.
Option Strict Off
Option Explicit On

Imports GBasic.GTools
Imports GBasic.GDeclaration

Partial Public Class GMClient

#Region "Constants Errors Code"

    ''' <summary>
    ''' The explicit values are the error codes passed to GGCI.Error.Init, so renumbering a member
    ''' changes the code reported. In the miles methods below, only EFindLinkedMilesBadge is raised.
    ''' </summary>
    Private Enum Error_Renamed
        EFindCLient = 0
        EFindBadgeHisto = 1
        EFindFirstBadgeHisto = 2
        EFindLastBadgeHistoBlocked = 3
        EColumnCode = 4
        EColumnName = 5
        EColumnFirstname = 6
        EColumnZipCode = 7
        EColumnTown = 8
        EColumnCountry = 9
        EColumnClientType = 10
        EColumnContractCustomer = 11
        EColumnExternalReference = 12
        EColumnBirthDate = 13
        EFindFavouriteBadgeHisto = 14
        EFindLinkedMilesBadge = 15

    End Enum

#End Region

#Region "Miles"

    ''' <summary>
    ''' Copies the current MileHisto row of res into milhis. Fields of GBasic types convert through
    ''' SQLToVB. The plain fields are assigned only when the column is not NULL, so a NULL column
    ''' leaves whatever value milhis already held; pass a fresh GMileHisto to get a clean record.
    ''' Every column named here must be present in the caller's SELECT.
    ''' </summary>
    Private Sub InitMileHisto(ByVal res As GBasic.GMDBResultSet, ByRef milhis As GMileHisto)

        milhis.CashDeskCode.SQLToVB(res.rdoColumns("CashDeskCode").Value)
        milhis.CashDeskCompanyCode.SQLToVB(res.rdoColumns("CashDeskCompanyCode").Value)
        milhis.CashDeskModelCode.SQLToVB(res.rdoColumns("CashDeskModelCode").Value)
        milhis.CashDeskModelCompanyCode.SQLToVB(res.rdoColumns("CashDeskModelCompanyCode").Value)
        milhis.CashDeskRef.SQLToVB(res.rdoColumns("CashDeskRef").Value)
        milhis.ClientCode.SQLToVB(res.rdoColumns("ClientCode").Value)
        milhis.CompanyCode.SQLToVB(res.rdoColumns("CompanyCode").Value)
        milhis.InsertDate.SQLToVB(res.rdoColumns("InsertDate").Value)
        If Not IsDBNull(res.rdoColumns("InternalRef").Value) Then
            milhis.InternalRef = res.rdoColumns("InternalRef").Value
        End If
        milhis.Label.SQLToVB(res.rdoColumns("Label").Value)
        milhis.OperationDate.SQLToVB(res.rdoColumns("OperationDate").Value)
        If Not IsDBNull(res.rdoColumns("OperationType").Value) Then
            milhis.OperationType = res.rdoColumns("OperationType").Value
        End If
        If Not IsDBNull(res.rdoColumns("Quantity").Value) Then
            milhis.Quantity = res.rdoColumns("Quantity").Value
        End If
        If Not IsDBNull(res.rdoColumns("SaleRef").Value) Then
            milhis.SaleRef = res.rdoColumns("SaleRef").Value
        End If
        If Not IsDBNull(res.rdoColumns("TransactionCode").Value) Then
            milhis.TransactionCode = res.rdoColumns("TransactionCode").Value
        End If
        milhis.UserCode.SQLToVB(res.rdoColumns("UserCode").Value)
        milhis.UserCompanyCode.SQLToVB(res.rdoColumns("UserCompanyCode").Value)

    End Sub

    ''' <summary>
    ''' Sums Quantity over all MileHisto rows of the client; for example, rows 100, -30 and 5 give
    ''' 75. SQL SUM over zero rows yields NULL, which the IsDBNull test turns into 0. A failed query
    ''' also returns 0.
    ''' </summary>
    Friend Function GetMilesAmount(ByVal Client As GClient) As Integer

        Dim q As String
        Dim boolRC As Boolean
        Dim res As GMDBResultSet
        Dim MilesAmount As Integer

        q = "SELECT SUM(Quantity) as Qty"
        q = q & " FROM MileHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        ' The IsNothing test before Close then sees Nothing unless the query call assigned a
        ' result set.
        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResultNoNbr(q, res)

        MilesAmount = 0
        If boolRC Then
            If Not res.EOF AndAlso Not IsDBNull(res.rdoColumns("Qty").Value) Then
                ' Option Strict Off lets the SUM value convert implicitly to Integer, so a total
                ' outside the Integer range raises an overflow here.
                MilesAmount = res.rdoColumns("Qty").Value
            End If
        End If

        If Not IsNothing(res) Then
            res.Close()
        End If

        GetMilesAmount = MilesAmount

    End Function

    ''' <summary>
    ''' True when the client has at least one MileHisto row. COUNT always returns one row, so the
    ''' EOF and NULL tests only matter when the query fails.
    ''' </summary>
    Friend Function ExistAtLeastOneMileHisto(ByVal Client As GClient) As Boolean

        Dim q As String
        Dim boolRC As Boolean
        Dim res As GMDBResultSet
        Dim existmilhis As Boolean

        existmilhis = False

        q = "SELECT Count(ClientCode) as Qty"
        q = q & " FROM MileHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResultNoNbr(q, res)

        If boolRC Then
            If Not res.EOF AndAlso Not IsDBNull(res.rdoColumns("Qty").Value) Then
                existmilhis = CInt(res.rdoColumns("Qty").Value) <> 0
            End If
        End If

        If Not IsNothing(res) Then
            res.Close()
        End If

        ExistAtLeastOneMileHisto = existmilhis

    End Function


    ''' <summary>
    ''' True when the client has at least one card-type-22 BadgeHisto row with both MilesOwner
    ''' columns NULL. It differs from ExistAtLeastOneMileCardLinked only in testing IS NULL instead
    ''' of IS NOT NULL, so a row with exactly one MilesOwner column set is counted by neither.
    ''' </summary>
    Friend Function ExistAtLeastOneMileCardOwner(ByVal Client As GClient) As Boolean

        Dim q As String
        Dim boolRC As Boolean
        Dim res As GMDBResultSet
        Dim bExistMilCard As Boolean

        bExistMilCard = False

        q = "SELECT Count(*) as Qty"
        q = q & " FROM BadgeHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        q = q & " AND CardType=" & 22
        q = q & " AND MilesOwner_CompanyCode IS NULL"
        q = q & " AND MilesOwner_Code IS NULL"

        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResultNoNbr(q, res)

        If boolRC Then
            If Not res.EOF AndAlso Not IsDBNull(res.rdoColumns("Qty").Value) Then
                bExistMilCard = CInt(res.rdoColumns("Qty").Value) <> 0
            End If
        End If

        If Not IsNothing(res) Then
            res.Close()
        End If

        ExistAtLeastOneMileCardOwner = bExistMilCard

    End Function


    ''' <summary>
    ''' Mirror of ExistAtLeastOneMileCardOwner for rows whose two MilesOwner columns are both
    ''' filled.
    ''' </summary>
    Friend Function ExistAtLeastOneMileCardLinked(ByVal Client As GClient) As Boolean

        Dim q As String
        Dim boolRC As Boolean
        Dim res As GMDBResultSet
        Dim bExistMilCard As Boolean

        bExistMilCard = False

        q = "SELECT Count(*) as Qty"
        q = q & " FROM BadgeHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        q = q & " AND CardType=" & 22
        q = q & " AND MilesOwner_CompanyCode IS NOT NULL"
        q = q & " AND MilesOwner_Code IS NOT NULL"

        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResultNoNbr(q, res)

        If boolRC Then
            If Not res.EOF AndAlso Not IsDBNull(res.rdoColumns("Qty").Value) Then
                bExistMilCard = CInt(res.rdoColumns("Qty").Value) <> 0
            End If
        End If

        If Not IsNothing(res) Then
            res.Close()
        End If

        ExistAtLeastOneMileCardLinked = bExistMilCard

    End Function

    ''' <summary>
    ''' Returns True when the client has any card-type-22 row with no MilesOwner, and passes out the
    ''' trimmed CompanyCode and ContractCode of the first row returned. Both outputs are reset to
    ''' Nothing first, so they stay Nothing when nothing matches, the query fails or the columns are
    ''' NULL. The SELECT has no ORDER BY, so with several matching rows the database decides which
    ''' one comes first.
    ''' </summary>
    Friend Function GetOwnerMileCardContract(ByVal Client As GClient, ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean

        Dim q As String
        Dim boolRC As Boolean
        Dim res As GMDBResultSet
        Dim bExistMilCard As Boolean
        Dim retrow As Integer

        bExistMilCard = False
        contractCompanyCode = Nothing
        contractCode = Nothing

        q = "SELECT RTRIM(CompanyCode) AS ContractCC, RTRIM(ContractCode) AS ContractC"
        q = q & " FROM BadgeHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        q = q & " AND CardType=" & 22
        q = q & " AND MilesOwner_CompanyCode IS NULL"
        q = q & " AND MilesOwner_Code IS NULL"

        retrow = 0
        res = Nothing
        ' This overload also fills retrow, and its non-zero value decides the result, not the
        ' fetched row.
        boolRC = GGCI.ExecuteQueryWithResult(q, res, retrow)

        If boolRC Then
            bExistMilCard = retrow <> 0
            If Not res.EOF Then
                If Not IsDBNull(res.rdoColumns("ContractCC").Value) Then
                    contractCompanyCode = CStr(res.rdoColumns("ContractCC").Value)
                End If
                If Not IsDBNull(res.rdoColumns("ContractC").Value) Then
                    contractCode = CStr(res.rdoColumns("ContractC").Value)
                End If
            End If
        End If

        If Not IsNothing(res) Then
            res.Close()
        End If

        GetOwnerMileCardContract = bExistMilCard

    End Function

    ''' <summary>
    ''' Linked counterpart of GetOwnerMileCardContract. For the client's first card-type-22 row with
    ''' both MilesOwner columns set, it passes out the trimmed owner codes plus the row's
    ''' CompanyCode and ContractCode. All four outputs start as Nothing and are overwritten only by
    ''' non-NULL values.
    ''' </summary>
    Friend Function GetLinkedMileCardContract(ByVal Client As GClient, ByRef ownerCompanyCode As String, ByRef ownerCode As String, _
                                             ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean

        Dim q As String
        Dim boolRC As Boolean
        Dim res As GMDBResultSet
        Dim bExistMilCard As Boolean
        Dim retrow As Integer

        bExistMilCard = False
        ownerCompanyCode = Nothing
        ownerCode = Nothing
        contractCompanyCode = Nothing
        contractCode = Nothing

        q = "SELECT RTRIM(MilesOwner_CompanyCode) AS OwnerCompanyCode, RTRIM(MilesOwner_Code) AS OwnerCode,"
        q = q & " RTRIM(CompanyCode) AS ContractCC, RTRIM(ContractCode) AS ContractC"
        q = q & " FROM BadgeHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND Client_Code" & Client.Code.VBtoSQLEgal()
        q = q & " AND CardType=" & 22
        q = q & " AND MilesOwner_CompanyCode IS NOT NULL"
        q = q & " AND MilesOwner_Code IS NOT NULL"

        retrow = 0
        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResult(q, res, retrow)

        If boolRC Then
            bExistMilCard = retrow <> 0
            If Not res.EOF Then
                If Not IsDBNull(res.rdoColumns("OwnerCompanyCode").Value) Then
                    ownerCompanyCode = CStr(res.rdoColumns("OwnerCompanyCode").Value)
                End If
                If Not IsDBNull(res.rdoColumns("OwnerCode").Value) Then
                    ownerCode = CStr(res.rdoColumns("OwnerCode").Value)
                End If
                If Not IsDBNull(res.rdoColumns("ContractCC").Value) Then
                    contractCompanyCode = CStr(res.rdoColumns("ContractCC").Value)
                End If
                If Not IsDBNull(res.rdoColumns("ContractC").Value) Then
                    contractCode = CStr(res.rdoColumns("ContractC").Value)
                End If
            End If
        End If

        If Not IsNothing(res) Then
            res.Close()
        End If

        GetLinkedMileCardContract = bExistMilCard

    End Function

    ''' <summary>
    ''' True only when the client has exactly one own card-type-22 row (no MilesOwner) and at least
    ''' one card-type-22 row anywhere names this client in its MilesOwner columns. For example, an
    ''' owner count of 2 returns False without running the second query. An owner count of 1 with
    ''' three linked rows returns True, and an owner count of 1 with none returns False.
    ''' </summary>
    Friend Function UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(ByVal clientCompanycode As GBasic.GBString, ByVal clientCode As GBasic.GBString) As Boolean

        Dim q As String
        Dim boolRC As Boolean
        Dim bExistMilCard As Boolean
        Dim res As GMDBResultSet

        bExistMilCard = False

        q = "SELECT Count(*) AS Qty"
        q = q & " FROM BadgeHisto"
        q = q & " WHERE CompanyCode" & clientCompanycode.VBtoSQLEgal()
        q = q & " AND Client_Code" & clientCode.VBtoSQLEgal()
        q = q & " AND CardType=" & 22
        q = q & " AND MilesOwner_CompanyCode IS NULL"
        q = q & " AND MilesOwner_Code IS NULL"

        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResultNoNbr(q, res)

        If boolRC Then
            If Not res.EOF Then
                If Not IsDBNull(res.rdoColumns("Qty").Value) Then
                    bExistMilCard = (CInt(res.rdoColumns("Qty").Value) = 1)
                End If
                If bExistMilCard Then
                    q = "SELECT Count(*) as Qty"
                    q = q & " FROM BadgeHisto"
                    q = q & " WHERE CardType=" & 22
                    q = q & " AND MilesOwner_CompanyCode" & clientCompanycode.VBtoSQLEgal()
                    q = q & " AND MilesOwner_Code" & clientCode.VBtoSQLEgal()

                    ' The first result set is closed before res is reused for the second query.
                    res.Close()
                    res = Nothing
                    boolRC = GGCI.ExecuteQueryWithResultNoNbr(q, res)

                    If boolRC Then
                        If Not res.EOF AndAlso Not IsDBNull(res.rdoColumns("Qty").Value) Then
                            bExistMilCard = (CInt(res.rdoColumns("Qty").Value) <> 0)
                        End If
                    End If

                    If Not IsNothing(res) Then
                        res.Close()
                        ' Clearing res here stops the outer check below from closing the same
                        ' result set a second time.
                        res = Nothing
                    End If
                End If
            End If
            ' Whenever the second query ran, res is Nothing by this point. So this closes the
            ' first result set only when the owner count was not 1.
            If Not IsNothing(res) Then
                res.Close()
            End If
        End If

        UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards = bExistMilCard

    End Function

    ''' <summary>
    ''' Rewrites ContractCode on card-type-22 BadgeHisto rows in one of two ways. With no new owner,
    ''' it sets newContractCode on the client's own unlinked rows and on every row linked to the
    ''' client as owner, so those cards share one contract. With a new owner, it moves the client's
    ''' linked rows to that owner and sets the contract. Nothing runs, and True is returned, when
    ''' either client code is empty.
    ''' </summary>
    Private Function UpdateAllMilesCards(ByVal ClientCompanyCode As GBasic.GBString, ByVal ClientCode As GBasic.GBString, _
                                         ByVal newOwnerCompanyCode As GBasic.GBString, ByVal newOwnerCode As GBasic.GBString, _
                                         ByVal newContractCode As GBasic.GBString) As Boolean

        Dim q As String
        Dim ret As Boolean
        Dim oGQuery As GGQuery.GQuery

        ret = True
        If Not String.IsNullOrEmpty(ClientCompanyCode.Value) AndAlso Not String.IsNullOrEmpty(ClientCode.Value) Then
            q = String.Empty
            ' Either owner code being empty selects the first form; both must be filled to relink.
            If String.IsNullOrEmpty(newOwnerCompanyCode.Value) OrElse String.IsNullOrEmpty(newOwnerCode.Value) Then
                q = "UPDATE BadgeHisto SET ContractCode=" & newContractCode.VBtoSQL
                q = q & " WHERE CardType=" & 22
                q = q & " AND (("
                ' Case: Miles Owner has NO miles card
                q = q & " MilesOwner_CompanyCode IS NULL"
                q = q & " AND MilesOwner_Code IS NULL"
                q = q & " AND CompanyCode" & ClientCompanyCode.VBtoSQLEgal
                q = q & " AND Client_Code" & ClientCode.VBtoSQLEgal
                ' Case: Miles Owner has a miles card
                q = q & ") OR ("
                q = q & " MilesOwner_CompanyCode" & ClientCompanyCode.VBtoSQLEgal
                q = q & " AND MilesOwner_Code" & ClientCode.VBtoSQLEgal
                q = q & "))"
            Else
                q = "UPDATE BadgeHisto SET ContractCode=" & newContractCode.VBtoSQL
                q = q & ", MilesOwner_CompanyCode=" & newOwnerCompanyCode.VBtoSQL
                q = q & ", MilesOwner_Code=" & newOwnerCode.VBtoSQL
                q = q & " WHERE CompanyCode" & ClientCompanyCode.VBtoSQLEgal
                q = q & " AND Client_Code" & ClientCode.VBtoSQLEgal
                q = q & " AND CardType=" & 22
                q = q & " AND MilesOwner_CompanyCode IS NOT NULL"
                q = q & " AND MilesOwner_Code IS NOT NULL"
            End If
            ' In ByQuery mode the statement goes to a GGQuery.GQuery on GGCI.DSN instead of being
            ' executed here. The GGCI.Error fields are filled only on the direct path.
            If GGCI.ByQuery Then
                oGQuery = New GGQuery.GQuery
                oGQuery.DSN.Value = GGCI.DSN
                oGQuery.Query.Value = q
                ret = oGQuery.AddNew(True)
            Else
                ret = GGCI.ExecuteQuery(q)
                If Not ret Then
                    GGCI.Error.Class = "GMClient"
                    GGCI.Error.Method = "UpdateAllMilesCards"
                    GGCI.Error.Info = ClientCompanyCode.Value & " " & ClientCode.Value
                End If
            End If
        End If

        UpdateAllMilesCards = ret

    End Function

    ''' <summary>
    ''' Loads every card-type-22 BadgeHisto row linked to ownerClient into a new list, using
    ''' InitBadgeHisto and ordering by CompanyCode and Client_Code. Returns False and records
    ''' EFindLinkedMilesBadge both when the query fails and when it finds no rows. On failure,
    ''' linkedMilesBadgeHisto is not reassigned; on an empty result, it holds an empty list.
    ''' </summary>
    Friend Function FindAllLinkedMilesBadgeHisto(ByVal ownerClient As GClient, ByRef linkedMilesBadgeHisto As List(Of GBadgeHisto)) As Boolean

        Dim q As String
        Dim retrow As Integer
        Dim boolRC As Boolean
        Dim res As GBasic.GMDBResultSet

        q = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
        q = q & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
        q = q & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
        q = q & "MilesOwner_CompanyCode,MilesOwner_Code"
        q = q & " FROM BadgeHisto"
        q = q & " WHERE MilesOwner_CompanyCode" & ownerClient.CompanyCode.VBtoSQLEgal()
        q = q & " AND MilesOwner_Code" & ownerClient.Code.VBtoSQLEgal()
        q = q & " AND CardType=" & 22
        q = q & " ORDER BY CompanyCode,Client_Code"
        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResult(q, res, retrow)

        If boolRC Then
            linkedMilesBadgeHisto = New List(Of GBadgeHisto)
            Dim oGBadgeHisto As New GBadgeHisto
            While Not res.EOF
                InitBadgeHisto(res, oGBadgeHisto)
                linkedMilesBadgeHisto.Add(oGBadgeHisto)
                ' A new instance after each Add is needed; otherwise every list entry would
                ' reference the one object filled by the last row.
                oGBadgeHisto = New GBadgeHisto
                res.MoveNext()
            End While
        End If

        ' Zero rows also counts as failure, so the return value gives no linked cards and a query
        ' error the same result.
        If Not boolRC Or retrow = 0 Then
            boolRC = False
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindLinkedMilesBadge, EErrorLevel.ELError, "GMClient", "GetAllLinkedMilesCards", "")
        End If
        If Not IsNothing(res) Then
            res.Close()
        End If

        FindAllLinkedMilesBadgeHisto = boolRC

    End Function

    ''' <summary>
    ''' Same sum as GetMilesAmount, restricted to rows with InsertDate strictly before minDate,
    ''' formatted for GGCI.BaseType. A row inserted exactly at minDate is excluded, and NULL sums or
    ''' failures give 0.
    ''' </summary>
    Friend Function GetMilesAmountBeforeDate(ByVal Client As GClient, ByVal minDate As GBasic.GBDate) As Integer

        Dim q As String
        Dim boolRC As Boolean
        Dim res As GMDBResultSet
        Dim MilesAmount As Integer

        MilesAmount = 0
        q = "SELECT Sum(Quantity) As Qty"
        q = q & " FROM MileHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND ClientCode" & Client.Code.VBtoSQLEgal()
        q = q & " AND InsertDate < " & minDate.DateTimeVBtoSQL(GGCI.BaseType)

        res = Nothing
        boolRC = GGCI.ExecuteQueryWithResultNoNbr(q, res)

        If boolRC Then
            If Not res.EOF AndAlso Not IsDBNull(res.rdoColumns("Qty").Value) Then
                MilesAmount = CInt(res.rdoColumns("Qty").Value)
            End If
        End If

        If Not IsNothing(res) Then
            res.Close()
        End If

        GetMilesAmountBeforeDate = MilesAmount

    End Function

    ''' <summary>
    ''' Deletes every MileHisto row of the client. On the direct path, gcommit wraps the DELETE in a
    ''' GGCI transaction and EndTransaction is passed ret; when gcommit is False, the caller's
    ''' transaction context applies. In ByQuery mode the statement is handed to a GGQuery.GQuery and
    ''' gcommit is ignored.
    ''' </summary>
    Friend Function DeleteAllMilesHistoOfClient(ByVal Client As GClient, ByVal gcommit As Boolean) As Boolean

        Dim q As String
        Dim ret As Boolean
        Dim oGQuery As GGQuery.GQuery

        q = "DELETE FROM MileHisto"
        q = q & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal()
        q = q & " AND ClientCode" & Client.Code.VBtoSQLEgal()

        ret = True
        If GGCI.ByQuery Then
            oGQuery = New GGQuery.GQuery
            oGQuery.DSN.Value = GGCI.DSN
            oGQuery.Query.Value = q
            If ret Then
                ret = oGQuery.AddNew(True)
            End If
        Else
            If gcommit Then
                ret = GGCI.BeginTransaction
            End If
            ' If BeginTransaction fails, the DELETE is skipped but EndTransaction is still called,
            ' with False.
            If ret Then
                ret = GGCI.ExecuteQuery(q)
            End If
            If gcommit Then
                Call GGCI.EndTransaction(ret)
            End If
            If Not ret Then
                GGCI.Error.Class = "GMClient"
                GGCI.Error.Method = "DeleteAllMilesHistoOfClient"
                GGCI.Error.Info = Client.CompanyCode.Value & " " & Client.Code.Value
            End If
        End If

        DeleteAllMilesHistoOfClient = ret

    End Function

#End Region

End Class
