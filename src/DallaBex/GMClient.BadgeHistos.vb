' Reads and writes BadgeHisto rows (a client's card records) for GMClient. Each method builds SQL
' text and runs it through GGlobal.GGCI. Lookups select the same twenty columns and copy the
' current row into a GBadgeHisto through InitBadgeHisto. FindFirstBadgeHisto and
' FindNextBadgeHisto share the class-level HistoResult cursor, so FindFirst must run before any
' FindNext. Writes either run directly on the connection, optionally inside a transaction, or go
' through a GGQuery.GQuery object when GGCI.ByQuery is set. Two table methods fill DataTables
' limited to the customers that BuildObjectsPadRequest selects.
Imports System.Text
Imports GBasic
Imports GBasic.GDeclaration
Imports GData.GDeclaration

Partial Public Class GMClient
	
	''' <summary>
	''' Rewrites every column of one BadgeHisto row, found by CompanyCode and InternalRef, from
	''' BadgeHisto. For Miles loyalty cards it then syncs the client's other Miles cards. If the row
	''' becomes the favourite, it clears the Favourite flag on the client's previous favourite.
	''' GCommit applies only on the direct path: when True this call opens and ends its own
	''' transaction, and when False the caller owns it.
	''' </summary>
	Public Function UpdateBadgeHisto( _
 ByVal BadgeHisto As GBadgeHisto, _
 ByVal GCommit As Boolean) As Boolean
		
		Dim OK As Boolean
		Dim Query As String
		Dim OldFavouriteBadgeHisto As GBadgeHisto
		
		OK = True
		
		OldFavouriteBadgeHisto = Nothing
		
		With BadgeHisto
			
			
			' The previous favourite is looked up before the UPDATE runs. Once this row is saved
			' as favourite, the client would have two favourite rows, and FindFavouriteBadgeHisto
			' fails unless exactly one row matches.
			If .Favourite.Value Then
				OldFavouriteBadgeHisto = New GBadgeHisto
				' A failed lookup, or a lookup that returns this same row (same CompanyCode and
				' InternalRef), leaves nothing to uncheck. Without the second test, re-saving the
				' current favourite would clear its own flag.
				If Not Me.FindFavouriteBadgeHisto(.CompanyCode, .Client_Code, OldFavouriteBadgeHisto) _
						OrElse (.CompanyCode.Value = OldFavouriteBadgeHisto.CompanyCode.Value And .InternalRef.Value = OldFavouriteBadgeHisto.InternalRef.Value) Then
					OldFavouriteBadgeHisto = Nothing
				End If
			End If
			
			Query = "UPDATE BadgeHisto SET " _
 & "Client_Code=" & .Client_Code.VBtoSQL
			Query = Query & ", NumBadge=" & .NumBadge.VBtoSQL
			Query = Query & ", CreationDate=" & .CreationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", DeliveryDate=" & .DeliveryDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", EndValidityDate=" & .EndValidityDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", Valid=" & .Valid.VBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", CauseDate=" & .CauseDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", Manual=" & .Manual.VBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", Cause_ListCode=" & .Cause_ListCode.VBtoSQL
			Query = Query & ", CashState_InternalRef=" & .CashState_InternalRef.VBtoSQL
			Query = Query & ", Main_NumBadge=" & .Main_NumBadge.VBtoSQL
			' CardSystemCode and CardType are enum values joined in as their numbers, with no
			' VBtoSQL conversion.
			Query = Query & ", CardSystemCode=" & .CardSystemCode
			Query = Query & ", CardType=" & .CardType
			Query = Query & ", ContractCode=" & .ContractCode.VBtoSQL
			Query = Query & ", UnpaidCard=" & .UnpaidCard.VBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", Favourite=" & .Favourite.VBtoSQL(GGlobal.GGCI.BaseType)
			Query = Query & ", MilesOwner_CompanyCode=" & .MilesOwner_CompanyCode.VBtoSQL
			Query = Query & ", MilesOwner_Code=" & .MilesOwner_Code.VBtoSQL
			
			' VBtoSQLEgal supplies both the comparison and the value, which is why no "=" is
			' written after the column name.
			Query = Query & " WHERE CompanyCode" & .CompanyCode.VBtoSQLEgal
			Query = Query & " AND InternalRef" & .InternalRef.VBtoSQLEgal
			
		End With
		
		' In ByQuery mode each statement goes to its own GGQuery.GQuery object for the configured
		' DSN. GCommit is not consulted here, so no transaction is opened in this branch.
		If GGlobal.GGCI.ByQuery Then
			
			Dim GQY As GGQuery.GQuery
			
			GQY = New GGQuery.GQuery
			GQY.DSN.Value = GGlobal.GGCI.DSN
			
			GQY.Query.Value = Query
			
			If OK Then OK = GQY.AddNew(True)
			
			' The Miles sync runs only after the row update succeeds. It passes the MilesOwner and
			' ContractCode values that were just written.
			If OK AndAlso BadgeHisto.CardType = ECardType.ELOYALTY_MILES Then
				OK = UpdateAllMilesCards(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, BadgeHisto.ContractCode)
			End If
			
			If OK AndAlso Not OldFavouriteBadgeHisto Is Nothing Then
				OK = UncheckOldFavouriteBadgeHisto(OldFavouriteBadgeHisto.CompanyCode, OldFavouriteBadgeHisto.InternalRef)
			End If
			
		Else
			If GCommit Then
				
				OK = GGlobal.GGCI.BeginTransaction()
				
			End If
			
			If OK Then OK = GGlobal.GGCI.ExecuteQuery(Query)
			
			' The unchecking step and the Miles sync run inside the same transaction as the update
			' when GCommit is True. A failure in any of the three steps leaves OK False.
			If OK AndAlso not BadgeHisto is Nothing AndAlso BadgeHisto.CardType = ECardType.ELOYALTY_MILES Then
				OK = UpdateAllMilesCards(BadgeHisto.CompanyCode, BadgeHisto.Client_Code, BadgeHisto.MilesOwner_CompanyCode, BadgeHisto.MilesOwner_Code, BadgeHisto.ContractCode)
			End If
			
			If OK AndAlso not (OldFavouriteBadgeHisto Is Nothing) Then
				OK = UncheckOldFavouriteBadgeHisto(OldFavouriteBadgeHisto.CompanyCode, OldFavouriteBadgeHisto.InternalRef)
			End If
			
			If GCommit Then
				
				' OK is handed to EndTransaction, so the combined result of the update, the Miles
				' sync and the unchecking decides how the transaction ends.
				GGlobal.GGCI.EndTransaction(OK)
				
			End If
			
			' Error details are filled in only on this direct-execution path, with the company and
			' client codes as context.
			If Not OK Then
				GGlobal.GGCI.Error.class = "GMClient"
				GGlobal.GGCI.Error.Method = "UpdateBadgeHisto"
				GGlobal.GGCI.Error.Info = BadgeHisto.CompanyCode.Value & " " & BadgeHisto.Client_Code.Value
			End If
			
		End If
		
		UpdateBadgeHisto = OK
		
	End Function
	
	''' <summary>
	''' Loads the client's most recently blocked badge: Valid is false and CauseDate equals the
	''' largest CauseDate among that client's invalid rows. It succeeds only when exactly one row
	''' matches. Example: invalid rows with CauseDates D1 &lt; D2 give the D2 row. Two rows sharing
	''' the latest CauseDate give a count of 2, so the call fails.
	''' </summary>
	Public Function FindLastBadgeHistoBlocked(ByVal CompanyCode As GBString, _
 ByVal ClientCode As GBString, _
 ByRef BadgeHisto As GBadgeHisto) As Boolean
		
		Dim Click As GBBoolean
		Dim OK As Boolean
		Dim Myresult As GMDBResultSet = Nothing
		Dim Query As String
		Dim QueryFILTER As String
		Dim Int_Nb_Result As Integer
		
		Click = New GBBoolean
		Click.Value = False
		
		Query = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
		Query = Query & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
		Query = Query & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
		Query = Query & "MilesOwner_CompanyCode,MilesOwner_Code"
		Query = Query & " FROM BadgeHisto"
		QueryFILTER = " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		' Click stays False, so this filter selects blocked (not valid) badges.
		QueryFILTER = QueryFILTER & " AND Valid=" & Click.VBtoSQL(GGlobal.GGCI.BaseType)
		QueryFILTER = QueryFILTER & " AND Client_Code" & ClientCode.VBtoSQLEgal
		Query = Query & QueryFILTER
		' The subquery reuses the same WHERE text, so the maximum is taken over the same company,
		' client and invalid rows as the outer query.
		Query = Query & " AND CauseDate=(SELECT Max(CauseDate) FROM BadgeHisto" & QueryFILTER & ")"
		
		OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, Myresult, Int_Nb_Result)
		
		If OK Then
			
			' A count other than one, including zero, is reported as a fatal lookup error, and
			' BadgeHisto is left untouched.
			If Int_Nb_Result <> 1 Then
				
				GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindLastBadgeHistoBlocked, EErrorLevel.FATAL, "GMClient", "FindLastBadgeHistoBlocked", CompanyCode.Value, "", 0, "")
				OK = False
				
			Else
				
				Call Me.InitBadgeHisto(Myresult, BadgeHisto)
				
			End If
			
		Else
			
			GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindLastBadgeHistoBlocked, EErrorLevel.FATAL, "GMClient", "FindLastBadgeHistoBlocked", CompanyCode.Value, "", 0, "")
			
		End If
		
		' The result set is closed on every path, success or failure, once its row has been
		' copied.
		If Not Myresult Is Nothing Then
			
			Myresult.Close()
			
		End If
		
		FindLastBadgeHistoBlocked = OK
		
	End Function
	
	''' <summary>
	''' Loads one BadgeHisto row by its key, CompanyCode and InternalRef. It fails and records an
	''' error unless exactly one row comes back.
	''' </summary>
	Public Function FindBadgeHisto(ByVal CompanyCode As GBString, _
 ByVal InternalRef As GBString, _
 ByRef BadgeHisto As GBadgeHisto) As Boolean
		
		Dim Myresult As GMDBResultSet = Nothing
		Dim Query As String
		Dim Int_Nb_Result As Integer
		
		Dim OK As Boolean
		
		OK = True
		
		Query = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,"
		Query = Query & "DeliveryDate,EndValidityDate,Valid,CauseDate,Cause_ListCode,"
		Query = Query & "CashState_InternalRef,Manual,Main_NumBadge,CardSystemCode,"
		Query = Query & "CardType,ContractCode,UnpaidCard,Favourite,"
		Query = Query & "MilesOwner_CompanyCode,MilesOwner_Code"
		Query = Query & " FROM BadgeHisto "
		Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		Query = Query & " AND InternalRef" & InternalRef.VBtoSQLEgal
		
		OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, Myresult, Int_Nb_Result)
		
		If OK Then
			
			If Int_Nb_Result <> 1 Then
				
				GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindBadgeHisto, EErrorLevel.FATAL, "GMClient", "FindBadgeHisto", CompanyCode.Value & " " & InternalRef.Value, "", 0, "")
				OK = False
				
			Else
				
				Call Me.InitBadgeHisto(Myresult, BadgeHisto)
				
			End If
			
		Else
			
			GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindBadgeHisto, EErrorLevel.FATAL, "GMClient", "FindBadgeHisto", CompanyCode.Value & " " & InternalRef.Value, "", 0, "")
			
		End If
		
		If Not Myresult Is Nothing Then
			
			Myresult.Close()
			
		End If
		
		FindBadgeHisto = OK
		
	End Function
	
	''' <summary>
	''' Loads the client's row flagged Favourite. UpdateBadgeHisto relies on this to find the
	''' favourite it must uncheck. The call fails when the query fails, or when a result set comes
	''' back with a row count other than one.
	''' </summary>
	Public Function FindFavouriteBadgeHisto( _
 ByVal Client_CompanyCode As GBString, _
 ByVal Client_Code As GBString, _
 ByRef BadgeHisto As GBadgeHisto) _
 As Boolean
		
		Dim Myresult As GMDBResultSet = Nothing
		Dim OK As Boolean
		Dim Query As String
		Dim Int_Nb_Result As Integer
		
		Int_Nb_Result = 0
		
		Query = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
		Query = Query & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
		Query = Query & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,MilesOwner_CompanyCode,MilesOwner_Code"
		Query = Query & " FROM BadgeHisto"
		Query = Query & " WHERE CompanyCode" & Client_CompanyCode.VBtoSQLEgal
		Query = Query & " AND Client_Code" & Client_Code.VBtoSQLEgal
		' A GBBoolean(True) is converted with the connection's BaseType, so the literal matches
		' how the database stores booleans.
		Query = Query & " AND Favourite=" & (New GBasic.GBBoolean(True)).VBtoSQL(GGlobal.GGCI.BaseType)
		
		OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, Myresult, Int_Nb_Result)
		
		If OK Then
			
			If Int_Nb_Result <> 1 And Not Myresult Is Nothing Then
				
				OK = False
				
				GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindFavouriteBadgeHisto, EErrorLevel.FATAL, "GMClient", "FindFavouriteBadgeHisto", "", "", 0, "")
				
			Else
				
				Call Me.InitBadgeHisto(Myresult, BadgeHisto)
				
			End If
			
		Else
			
			GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindFavouriteBadgeHisto, EErrorLevel.FATAL, "GMClient", "FindFavouriteBadgeHisto", "", "", 0, "")
			
		End If
		
		If Not Myresult Is Nothing Then
			
			Myresult.Close()
			
		End If
		
		FindFavouriteBadgeHisto = OK
		
	End Function

    ''' <summary>
    ''' Fills table with the favourite cards of the company's customers who pass the list filters.
    ''' Each row carries a B2CCustomerId computed in SQL from the row's trimmed CompanyCode and
    ''' Client_Code. It returns False without running a query when BuildObjectsPadRequest fails.
    ''' </summary>
    Public Function UpdateFavouriteBadgesTable( _
        ByRef CompanyCode As GBString, _
        ByVal filtersFromString As Dictionary(Of String, GBString), _
        ByVal filtersFromInfoList As Dictionary(Of String, GBString), _
        ByVal filtersFromTimePeriod As Dictionary(Of String, GBTimePeriod), _
        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
        ByVal familyCodeAndCompany As GCodeAndCompany, _
        ByVal isMilesAccountLimitation As Boolean, _
        ByRef table As DataTable) _
        As Boolean

        Dim serverQuery As String
        Dim serverFromClause As StringBuilder
        Dim isOk As Boolean
        Dim innerJoinStringBuilder As StringBuilder
        Dim whereClauseFromInputsStringBuilder As StringBuilder
        Dim whereClauseFromListsStringBuilder As StringBuilder
        Dim whereClauseFromFiltersStringBuilder As StringBuilder

        ' FormatId is given SQL fragments rather than values. Together with the surrounding
        ' quotes, its output becomes a SQL string expression that joins the trimmed CompanyCode
        ' and Client_Code of each row into the customer id.
        serverQuery = _
            "SELECT " + _
            "'" + GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(CompanyCode) + '"),
                                          New GBasic.GBString("' + RTRIM(Client_Code)")) _
            + " AS B2CCustomerId," + _
            " NumBadge AS CardNumber, '' AS CreationDate, '' AS DeliveryDate, '' AS EndValidityDate," + _
            UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, _
                "[BadgeHisto].[CauseDate]", "CauseDate") + _
            ", '' AS CauseListCode, '' AS Contrat, '' AS ContractCode, Favourite" + _
            " FROM BadgeHisto"
        serverQuery = serverQuery + _
            " WHERE CompanyCode" + CompanyCode.VBtoSQLEgal + _
            " AND Favourite=" + (New GBBoolean(True)).VBtoSQL(GGlobal.GGCI.BaseType)
        ' The subquery reads Id from the table whose name GetClientsViewTableName returns for this
        ' company.
        serverFromClause = New StringBuilder(" FROM " + GetClientsViewTableName(CompanyCode))
        whereClauseFromInputsStringBuilder = New StringBuilder
        whereClauseFromListsStringBuilder = New StringBuilder
        whereClauseFromFiltersStringBuilder = New StringBuilder
        innerJoinStringBuilder = New StringBuilder
        ' Of the four builders BuildObjectsPadRequest fills, only innerJoinStringBuilder is
        ' appended to the query below. The eighth argument is passed as False.
        isOk = BuildObjectsPadRequest(CompanyCode, _
            filtersFromString, _
            filtersFromInfoList, _
            filtersFromTimePeriod, _
            sortDirections, _
            familyCodeAndCompany, _
            isMilesAccountLimitation, _
            False, _
            whereClauseFromInputsStringBuilder, _
            whereClauseFromListsStringBuilder, _
            whereClauseFromFiltersStringBuilder, _
            innerJoinStringBuilder)

        If Not isOk Then
            Return isOk
        End If

        ' The IN test matches only when the view's Id is built in the same format as the FormatId
        ' expression above. Changing the format on one side alone would silently empty the result.
        serverQuery = serverQuery + _
            " AND '" + GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(CompanyCode) + '"), New GBasic.GBString("' + RTRIM(Client_Code)")) + _
            " IN (SELECT Id " + _
            serverFromClause.ToString + _
            innerJoinStringBuilder.ToString + _
            ")"

        isOk = GGlobal.GGCI.ExecuteQueryWithResultNoNbr(serverQuery, table)
        Return isOk
    End Function

    ''' <summary>
    ''' Fills table with one row per member of each non-empty family in the company. Each row gives
    ''' the family's company, code and label, plus the member's B2CCustomerId. Members are limited
    ''' to customers that pass the list filters, using the same IN-subquery method as
    ''' UpdateFavouriteBadgesTable.
    ''' </summary>
    Public Function UpdateB2CCustomerFamiliesTable( _
        ByRef CompanyCode As GBString, _
        ByVal filtersFromString As Dictionary(Of String, GBString), _
        ByVal filtersFromInfoList As Dictionary(Of String, GBString), _
        ByVal filtersFromTimePeriod As Dictionary(Of String, GBTimePeriod), _
        ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), _
        ByVal familyCodeAndCompany As GCodeAndCompany, _
        ByRef table As DataTable) _
        As Boolean

        Dim serverQuery As String
        Dim serverFromClause As StringBuilder
        Dim isOk As Boolean
        Dim innerJoinStringBuilder As StringBuilder
        Dim whereClauseFromInputsStringBuilder As StringBuilder
        Dim whereClauseFromListsStringBuilder As StringBuilder
        Dim whereClauseFromFiltersStringBuilder As StringBuilder

        serverQuery = "SELECT " + _
            "RTRIM(F.CompanyCode) AS CompanyId, RTRIM(F.Code) AS Id, RTRIM(F.Label) AS [Name]," + _
            "'" + GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(M.CompanyCode) + '"),
                                          New GBasic.GBString("' + RTRIM(M.Client_Code)")) _
            + " AS B2CCustomerId" + _
            " FROM Family AS F, Member AS M"
        ' Family and Member are joined in the WHERE clause on CompanyCode and Code = Family_Code.
        ' Families marked Empty are left out.
        serverQuery = serverQuery + _
            " WHERE F.CompanyCode" + CompanyCode.VBtoSQLEgal + _
            " AND F.Empty=" + (New GBBoolean(False)).VBtoSQL(GGlobal.GGCI.BaseType) + _
            " AND F.CompanyCode=M.CompanyCode" + _
            " AND F.Code=M.Family_Code"
        serverFromClause = New StringBuilder(" FROM " + GetClientsViewTableName(CompanyCode))
        whereClauseFromInputsStringBuilder = New StringBuilder
        whereClauseFromListsStringBuilder = New StringBuilder
        whereClauseFromFiltersStringBuilder = New StringBuilder
        innerJoinStringBuilder = New StringBuilder
        ' The Miles-account limitation flag is fixed at False here, unlike
        ' UpdateFavouriteBadgesTable, which passes it through from its caller.
        isOk = BuildObjectsPadRequest(CompanyCode, _
            filtersFromString, _
            filtersFromInfoList, _
            filtersFromTimePeriod, _
            sortDirections, _
            familyCodeAndCompany, _
            False, _
            False, _
            whereClauseFromInputsStringBuilder, _
            whereClauseFromListsStringBuilder, _
            whereClauseFromFiltersStringBuilder, _
            innerJoinStringBuilder)

        If Not isOk Then
            Return isOk
        End If

        ' The customer id is built from the Member columns (M.), so the filter applies per member
        ' rather than per family.
        serverQuery = serverQuery + _
            " AND '" + GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(M.CompanyCode) + '"), New GBasic.GBString("' + RTRIM(M.Client_Code)")) + _
            " IN (SELECT Id " + _
            serverFromClause.ToString + _
            innerJoinStringBuilder.ToString + _
            ")"

        isOk = GGlobal.GGCI.ExecuteQueryWithResultNoNbr(serverQuery, table)
        Return isOk
    End Function

	''' <summary>
	''' Clears the Favourite flag on one row found by CompanyCode and InternalRef. It opens no
	''' transaction of its own: on the direct path it runs inside whatever transaction
	''' UpdateBadgeHisto's caller has open. It follows the same ByQuery switch as the main update.
	''' </summary>
	Private Function UncheckOldFavouriteBadgeHisto(ByVal Badge_CompanyCode As GBString, ByVal Badge_InternalRef As GBString) As Boolean

		Dim Query As String
		Dim OK As Boolean
	
		Query = "UPDATE BadgeHisto SET Favourite=" & (New GBasic.GBBoolean(False)).VBtoSQL(GGlobal.GGCI.BaseType)
		Query = Query & " WHERE CompanyCode" & Badge_CompanyCode.VBtoSQLEgal
		Query = Query & " AND InternalRef" & Badge_InternalRef.VBtoSQLEgal
		
		OK = True
	
		If GGlobal.GGCI.ByQuery Then
		
			Dim GQY As GGQuery.GQuery
			
			GQY = New GGQuery.GQuery
			GQY.DSN.Value = GGlobal.GGCI.DSN
			
			GQY.Query.Value = Query
			
			OK = GQY.AddNew(True)
	
		Else
		
			OK = GGlobal.GGCI.ExecuteQuery(Query)
			
		End If
	
		UncheckOldFavouriteBadgeHisto = OK

	End Function

	
	''' <summary>
	''' Opens a cursor over the company's BadgeHisto rows, narrowed to one client when Client_Code
	''' is non-empty, and loads the first row. The result set is kept in HistoResult so
	''' FindNextBadgeHisto can walk the rest. It is closed here only when no rows came back.
	''' </summary>
	Public Function FindFirstBadgeHisto(ByVal CompanyCode As GBString, ByVal Client_Code As GBString, ByRef BadgeHisto As GBadgeHisto) As Boolean
		
		Dim OK As Boolean
		
		Dim Int_Nb_Result As Integer
		Dim Query As String
		
		OK = True
		
		Query = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
		Query = Query & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
		Query = Query & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
		Query = Query & "MilesOwner_CompanyCode,MilesOwner_Code"
		Query = Query & " FROM BadgeHisto"
		Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		If Client_Code.Value <> "" Then
			Query = Query & " AND Client_Code" & Client_Code.VBtoSQLEgal
		End If
		
		OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, HistoResult, Int_Nb_Result)
		
		' A zero count closes the cursor at once and turns the call into a failure. A later
		' FindNextBadgeHisto call would then find HistoResult closed.
		If (Int_Nb_Result = 0 And Not (HistoResult Is Nothing)) Then
			
			HistoResult.Close()
			OK = False
			
		End If
		
		If OK Then
			
			Call Me.InitBadgeHisto(HistoResult, BadgeHisto)
			
		End If
		
		' Any failure, from the query or an empty result, records a fatal FindFirstBadgeHisto
		' error.
		If Not OK Then
			
			GGlobal.GGCI.Error.Init(GGlobal.MMessage, EGGCDomain.EGGCGMClient, Error_Renamed.EFindFirstBadgeHisto, EErrorLevel.FATAL, "GMClient", "FindFirstBadgeHisto", "", "", 0, "")
			
		End If
		
		FindFirstBadgeHisto = OK
		
	End Function
	
	''' <summary>
	''' Moves the HistoResult cursor opened by FindFirstBadgeHisto to the next row and loads it. At
	''' end of data it closes the cursor and returns False, which ends the caller's loop.
	''' </summary>
	Public Function FindNextBadgeHisto(ByRef BadgeHisto As GBadgeHisto) As Boolean
		
		Dim OK As Boolean
		
		OK = True
		
		HistoResult.MoveNext()
		
		If HistoResult.EOF Then
			
			OK = False
			HistoResult.Close()
			
		End If
		
		If OK Then
			
			Call Me.InitBadgeHisto(HistoResult, BadgeHisto)
			
		End If
		
		FindNextBadgeHisto = OK
		
	End Function
	
	''' <summary>
	''' Copies the current row of myResult into BadgeHisto without moving the cursor. Nullable
	''' columns (EndValidityDate, CauseDate, Cause_ListCode, CashState_InternalRef, CardSystemCode,
	''' CardType) are assigned only when not DBNull. When one GBadgeHisto is reused across FindNext
	''' calls, those fields keep the previous row's value whenever the column is null.
	''' </summary>
	Private Sub InitBadgeHisto(ByVal myResult As GMDBResultSet, ByRef BadgeHisto As GBadgeHisto)
		
		With BadgeHisto
			
			.CompanyCode.SQLToVB(myResult.rdoColumns("CompanyCode").Value)
			.InternalRef.SQLToVB(myResult.rdoColumns("InternalRef").Value)
			.Client_Code.SQLToVB(myResult.rdoColumns("Client_Code").Value)
			.NumBadge.SQLToVB(myResult.rdoColumns("NumBadge").Value)
			.CreationDate.Value = myResult.rdoColumns("CreationDate").Value
			.DeliveryDate.Value = myResult.rdoColumns("DeliveryDate").Value
			If Not IsDBNull(myResult.rdoColumns("EndValidityDate").Value) Then
				.EndValidityDate.Value = myResult.rdoColumns("EndValidityDate").Value
			End If
			.Valid.Value = myResult.rdoColumns("Valid").Value
			If Not IsDbNull(myResult.rdoColumns("CauseDate").Value) Then
				.CauseDate.Value = myResult.rdoColumns("CauseDate").Value
			End If
			If Not IsDbNull(myResult.rdoColumns("Cause_ListCode").Value) Then
				.Cause_ListCode.SQLToVB(myResult.rdoColumns("Cause_ListCode").Value)
			End If
			If Not IsDbNull(myResult.rdoColumns("CashState_InternalRef").Value) Then
				.CashState_InternalRef.SQLToVB(myResult.rdoColumns("CashState_InternalRef").Value)
			End If
			.Manual.Value = myResult.rdoColumns("Manual").Value
			.Main_NumBadge.SQLToVB(myResult.rdoColumns("Main_NumBadge").Value)
			' CBool turns the stored UnpaidCard and Favourite values, whatever their numeric or
			' bit form, into Booleans.
			.UnpaidCard.Value = CBool(myResult.rdoColumns("UnpaidCard").Value)
			.Favourite.Value = CBool(myResult.rdoColumns("Favourite").Value)
			.MilesOwner_CompanyCode.SQLToVB(myResult.rdoColumns("MilesOwner_CompanyCode").Value)
			.MilesOwner_Code.SQLToVB(myResult.rdoColumns("MilesOwner_Code").Value)
			If Not IsDbNull(myResult.rdoColumns("CardSystemCode").Value) Then
				.CardSystemCode = CType(myResult.rdoColumns("CardSystemCode").Value, GGCardSystem.GDeclaration.ECardSystem)
			End If
			
			If Not IsDbNull(myResult.rdoColumns("CardType").Value) Then
				.CardType = CType(myResult.rdoColumns("CardType").Value, ECardType)
			End If
				
			.ContractCode.SQLToVB(myResult.rdoColumns("ContractCode").Value)
			
		End With
		
	End Sub
	
	''' <summary>
	''' Looks up a badge by company, serial number and, unless Client_Code is Nothing, client. A
	''' valid row is preferred. When none exists and IsValid is False, it falls back to the row with
	''' the latest CauseDate whatever its Valid state. The return value says whether a row was
	''' loaded.
	''' </summary>
	Public Function FindBadgeHistoFromClientAndSerialNumber(ByVal CompanyCode As GBString, ByVal SerialNumber As GBString, ByVal Client_Code As GBString, ByVal IsValid As Boolean, ByRef BadgeHisto As GBadgeHisto) As Boolean
		
		Dim Myresult As GMDBResultSet = Nothing
		Dim Query As String
		Dim QueryFILTER As String
		Dim Int_Nb_Result As Integer
		Dim OK As Boolean
		
		Query = "SELECT CompanyCode,InternalRef,Client_Code,NumBadge,CreationDate,DeliveryDate,"
		Query = Query & "EndValidityDate,Valid,CauseDate,Cause_ListCode,CashState_InternalRef,"
		Query = Query & "Manual,Main_NumBadge,CardSystemCode,CardType,ContractCode,UnpaidCard,Favourite,"
		Query = Query & "MilesOwner_CompanyCode,MilesOwner_Code"
		Query = Query & " FROM BadgeHisto WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		Query = Query & " AND NumBadge" & SerialNumber.VBtoSQLEgal
		' Passing Nothing for Client_Code searches the serial number across all clients of the
		' company.
		If Not Client_Code Is Nothing Then
			Query = Query & " AND Client_Code" & Client_Code.VBtoSQLEgal
		End If
		' QueryFILTER is a copy with the Valid filter added. Query itself stays unfiltered so the
		' fallback below can reuse it.
		QueryFILTER = Query & " AND Valid=" & (New GBasic.GBBoolean(True)).VBtoSQL(GGlobal.GGCI.BaseType)
		
		OK = GGlobal.GGCI.ExecuteQueryWithResult(QueryFILTER, Myresult, Int_Nb_Result)
		
		' When several valid rows match, the first row the database returns is loaded, since this
		' query has no ORDER BY.
		If OK And Int_Nb_Result > 0 Then
			
			Call Me.InitBadgeHisto(Myresult, BadgeHisto)
			FindBadgeHistoFromClientAndSerialNumber = True ' valid badge found
			
			If Not Myresult Is Nothing Then
				
				Myresult.Close()
				
			End If
			
		Else
			
			If Not Myresult Is Nothing Then
				Myresult.Close()
				' Myresult is reset so the fallback query starts without a stale reference.
				Myresult = Nothing
			End If
			
			If IsValid Then
				
				FindBadgeHistoFromClientAndSerialNumber = False ' no valid badge found
				
			Else
				
				' Sorting by CauseDate descending puts the most recent change first, and that is
				' the row InitBadgeHisto reads.
				Query = Query & " ORDER BY CauseDate DESC"
				OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, Myresult, Int_Nb_Result)
				
				If OK And Int_Nb_Result > 0 Then
					
					Call Me.InitBadgeHisto(Myresult, BadgeHisto)
					FindBadgeHistoFromClientAndSerialNumber = True
					
				Else
					
					FindBadgeHistoFromClientAndSerialNumber = False
					
				End If
				
				If Not Myresult Is Nothing Then
					
					Myresult.Close()
					
				End If
				
			End If
			
		End If
		
	End Function
	
	''' <summary>
	''' Puts the trimmed NumBadge of the first matching row for the client into SerialNumber, or ""
	''' when none match. OnValidOnly limits the search to valid badges. The return value reflects
	''' only whether the query ran, not whether a badge was found. With several rows the choice
	''' follows the database's order, since there is no ORDER BY.
	''' </summary>
	Public Function FindSerialNumberFromClient(ByVal CompanyCode As GBString, ByVal Client_Code As GBString, ByVal OnValidOnly As Boolean, ByRef SerialNumber As GBString) As Boolean
		
		Dim OK As Boolean
		
		Dim Myresult As GMDBResultSet = Nothing
		Dim Int_Nb_Result As Integer
		Dim Query As String
		
		Query = "SELECT NumBadge FROM BadgeHisto "
		Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		Query = Query & " AND Client_Code" & Client_Code.VBtoSQLEgal
		If OnValidOnly Then
			Query = Query & " AND Valid=" & (New GBasic.GBBoolean(True)).VBtoSQL(GGlobal.GGCI.BaseType)
		End If
		
		OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, Myresult, Int_Nb_Result)
		
		If OK Then
			
			If Int_Nb_Result <> 0 Then
				
				SerialNumber.Value = Trim(myresult.rdoColumns("NumBadge").Value)
				
			Else
				
				SerialNumber.Value = ""
				
			End If
			
		End If
		
		If Not Myresult Is Nothing Then
			
			myresult.Close()
			
		End If
		
		FindSerialNumberFromClient = OK
		
	End Function
	
	''' <summary>
	''' Returns, through SerialNumber, the trimmed NumBadge of the client's valid favourite card.
	''' SerialNumber is set only when exactly one row matches, so zero or several matches give "".
	''' The Boolean result reports only the query's success.
	''' </summary>
	Public Function FindValidFavouriteCardFromClient(ByVal CompanyCode As GBString, ByVal Client_Code As GBString, ByRef SerialNumber As GBString) As Boolean
		
		Dim OK As Boolean
		
		Dim myResult As GMDBResultSet = Nothing
		Dim Int_Nb_Result As Integer
		Dim Query As String
		
		Query = "SELECT NumBadge FROM BadgeHisto "
		Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		Query = Query & " AND Client_Code" & Client_Code.VBtoSQLEgal
		Query = Query & " AND Valid=" & (New GBasic.GBBoolean(True)).VBtoSQL(GGlobal.GGCI.BaseType)
		Query = Query & " AND Favourite=" & (New GBasic.GBBoolean(True)).VBtoSQL(GGlobal.GGCI.BaseType)
		
		OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, myResult, Int_Nb_Result)
		
		If OK Then
			
			If Int_Nb_Result = 1 Then
				
				SerialNumber.Value = Trim(myResult.rdoColumns("NumBadge").Value)
				
			Else
				
				SerialNumber.Value = ""
				
			End If
			
		End If
		
		If Not Myresult Is Nothing Then
			
			myResult.Close()
			
		End If
		
		FindValidFavouriteCardFromClient = OK
		
	End Function

	''' <summary>
	''' Marks every BadgeHisto row with this company and serial number as not valid. It records the
	''' cause date, the cause label in Cause_ListCode, and the manual flag. No client filter is
	''' applied, so rows for the same number under any client of the company are updated.
	''' </summary>
	Public Function BadgeBlocked(ByVal CompanyCode As GBString, ByVal SerialNumber As GBString, ByVal CauseDate As GBDate, ByVal CauseLabel As GBString, ByVal Manual As GBBoolean, ByVal GCommit As Boolean, Optional ByVal CashState_InternalRef As GBString = Nothing) As Boolean
		
		Dim Valid As GBBoolean
		Dim OK As Boolean
		
		Dim Query As String
		
		OK = True
		
		Valid = New GBBoolean
		
		Valid.Value = False
		
		Query = "UPDATE BadgeHisto SET Valid=" & Valid.VBtoSQL(GGlobal.GGCI.BaseType)
		Query = Query & ", CauseDate=" & CauseDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
		Query = Query & ", Cause_ListCode=" & CauseLabel.VBtoSQL
		Query = Query & ", Manual=" & Manual.VBtoSQL(GGlobal.GGCI.BaseType)
		' CashState_InternalRef is written only when supplied and non-empty. Otherwise the stored
		' value is left unchanged.
		If Not CashState_InternalRef Is Nothing AndAlso CashState_InternalRef.Value <> "" Then
			Query = Query & ", CashState_InternalRef=" & CashState_InternalRef.VBtoSQL
		End If
		Query = Query & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
		Query = Query & " AND NumBadge" & SerialNumber.VBtoSQLEgal
		
		' With GCommit False the statement runs in the caller's transaction, if any, and the
		' caller decides the outcome.
		If GCommit Then
			
			OK = GGlobal.GGCI.BeginTransaction()
			
		End If
		
		If OK Then
			
			OK = GGlobal.GGCI.ExecuteQuery(Query)
			
		End If
		
		If GCommit Then
			
			GGlobal.GGCI.EndTransaction(OK)
			
		End If
		
		If Not OK Then
			
			GGlobal.GGCI.Error.class = "GMClient"
			GGlobal.GGCI.Error.Method = "BadgeBlocked"
			GGlobal.GGCI.Error.Info = CompanyCode.Value & " " & SerialNumber.Value
			
		End If
		
		BadgeBlocked = OK
		
	End Function
	
	''' <summary>
	''' Returns True when at least one valid BadgeHisto row has this serial number and client code.
	''' When SerialNumber is Nothing no query runs, and the function returns False, the default
	''' value of its Boolean result.
	''' </summary>
	Public Function IsValid(ByVal CompanyCode As GBString, ByVal ClientCode As GBString, ByVal SerialNumber As gbstring) As Boolean
		
		Dim Valid As GBBoolean
		
		Dim NbrRows As Integer
		Dim OK As Boolean
		Dim Myresult As GMDBResultSet = Nothing
		Dim Query As String
		
		Valid = New GBBoolean
		Valid.Value = True
		
		If SerialNumber Is Nothing Then
			
		Else
			
			Query = "SELECT NumBadge FROM BadgeHisto WHERE NumBadge" & SerialNumber.VBtoSQLEgal _
 & " AND Client_Code" & ClientCode.VBtoSQLEgal _
 & " AND Valid=" & Valid.VBtoSQL(GGlobal.GGCI.BaseType)
			
			OK = GGlobal.GGCI.ExecuteQueryWithResult(Query, Myresult, NbrRows)
			
			' The result set is closed before OK is checked. Only the row count, already held in
			' NbrRows, is needed.
			If Not Myresult Is Nothing Then
				
				Myresult.Close()
				
			End If
			
			If OK Then
				
				IsValid = CBool(NbrRows > 0)
				
			Else
				
				IsValid = False
				
			End If
			
		End If
		
	End Function
	
End Class
