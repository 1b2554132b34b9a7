' Builds the SQL for a per-company, per-cash-desk clients view and for the list queries run
' against it, and writes and reads mile history rows. BuildObjectsPadRequest can first rebuild the
' view through CreateClientsView, then returns SELECT, ORDER BY, reverse ORDER BY and WHERE
' fragments through its ByRef builders. GetClientsViewTableName gives both methods the same view
' name. Every sort or filter key is checked by IsClientsViewColumn before it is put into SQL text.
' ExistAtLeastOneFilter repeats the WHERE builder's code resolution to decide whether any filter
' applies, while AddMileHisto and GetAllMileHisto insert and read MileHisto rows.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData.GDeclaration
Imports GMan.GDeclaration

Partial Public Class GMClient

#Region "Include"

    ''' <summary>
    ''' Returns False as soon as the view cannot be rebuilt or any sort or filter key is not a view
    ''' column. In that case the ByRef builders may already be partly assigned, so callers must
    ''' ignore them. On True, the caller joins selectClause with its own FROM on the view name,
    ''' whereClause, and one of the two ORDER BY clauses.
    ''' </summary>
    Private Function BuildObjectsPadRequest(ByVal companyCode As GBasic.GBString, ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod), ByVal sortDirections As Dictionary(Of String, GBasic.GDeclaration.ESortDirection), ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, ByVal isMilesAccountLimitation As Boolean, ByVal createView As Boolean, ByRef selectClause As System.Text.StringBuilder, ByRef orderByClause As System.Text.StringBuilder, ByRef reverseOrderByClause As System.Text.StringBuilder, ByRef whereClause As System.Text.StringBuilder) As Boolean
        Dim view As String
        Dim ContractCustomerWhereClause As System.Text.StringBuilder

        ' When createView is False, the view named by GetClientsViewTableName must already exist
        ' from an earlier call, because only its name is used here.
        If createView Then
            If Not CreateClientsView(companyCode, familyCodeAndCompany, isMilesAccountLimitation) Then
                Return False
            End If
        End If

        Dim Global_Renamed As New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysClientType).Code)

        ' The name depends on both the company code and the cash desk code, and must match the
        ' name CreateClientsView used when it built the view.
        view = GetClientsViewTableName(companyCode)
        ' CompanyCode, Country and ClientType are not selected, but IsClientsViewColumn accepts
        ' them, so they can still be sorted or filtered on.
        selectClause = New System.Text.StringBuilder("SELECT " & view & ".Id, " & view & ".Name,")
        selectClause.Append(view & ".SurName,")
        selectClause.Append(view & ".BirthDate,")
        selectClause.Append(view & ".PostCode,")
        selectClause.Append(view & ".Town," & view & ".CountryLabel,")
        selectClause.Append(view & ".ClientTypeLabel," & view & ".ContractCustomerLabel,")
        selectClause.Append(view & ".Code," & view & ".CExternalRef")

        orderByClause = New System.Text.StringBuilder
        reverseOrderByClause = New System.Text.StringBuilder

        ' Keys are appended in dictionary enumeration order. Each direction is written in both
        ' clauses, with the reverse clause flipped. Example: {Name: DESC} gives " ORDER BY v.Name
        ' DESC, v.Id ASC" and the reverse " ORDER BY v.Name ASC, v.Id DESC".
        For Each sortField As String In sortDirections.Keys
            ' The key is pasted into the SQL text as given, so it is checked against the fixed
            ' column list first. One unknown key fails the whole request.
            If Not IsClientsViewColumn(sortField) Then
                Return False
            End If
            If orderByClause.Length > 0 Then orderByClause.Append(", ")
            If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")

            orderByClause.Append(view & "." & sortField & "")
            reverseOrderByClause.Append(view & "." & sortField & "")

            If sortDirections(sortField) = GBasic.GDeclaration.ESortDirection.DESC Then
                orderByClause.Append(" DESC")
                reverseOrderByClause.Append(" ASC")
            Else
                orderByClause.Append(" ASC")
                reverseOrderByClause.Append(" DESC")
            End If
        Next

        ' Id is always the last key, ascending in the normal clause and descending in the reverse
        ' one, so rows with equal sort values still get a fixed order.
        If orderByClause.Length > 0 Then orderByClause.Append(", ")
        If reverseOrderByClause.Length > 0 Then reverseOrderByClause.Append(", ")

        orderByClause.Append(view & ".Id ASC")
        reverseOrderByClause.Append(view & ".Id DESC")

        ' The prefix is inserted only after the keys are built. An empty sortDirections therefore
        ' still gives " ORDER BY v.Id ASC".
        orderByClause.Insert(0, " ORDER BY ")
        reverseOrderByClause.Insert(0, " ORDER BY ")

        ' Despite its name, this builder collects every user filter (string, info list and time
        ' period), joined by " AND ".
        ContractCustomerWhereClause = New System.Text.StringBuilder
        ' Each string filter becomes a LIKE condition, even when its value is empty.
        ' ExistAtLeastOneFilter does not count such empty values.
        If Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
            For Each key As String In filtersFromString.Keys
                If Not IsClientsViewColumn(key) Then
                    Return False
                End If
                If ContractCustomerWhereClause.Length > 0 Then
                    ContractCustomerWhereClause.Append(" AND ")
                End If
                ContractCustomerWhereClause.Append(view & "." & key & " LIKE " & filtersFromString(key).TranslateLikeCriteria(False))
            Next
        End If

        If Not filtersFromInfoList Is Nothing AndAlso filtersFromInfoList.Count > 0 Then
            Dim codeContractCustomer As GBasic.GBString

            For Each key As String In filtersFromInfoList.Keys
                If Not IsClientsViewColumn(key) Then
                    Return False
                End If
                If ContractCustomerWhereClause.Length > 0 Then
                    ContractCustomerWhereClause.Append(" AND ")
                End If

                codeContractCustomer = New GBasic.GBString

                ' Each of the three label columns is filtered through its matching code column.
                ' The code comes from GetChildCodeFromId applied to the filter value. Any other
                ' key compares the named column with the raw value.
                If key = "CountryLabel" Then
                    ContractCustomerWhereClause.Append(view & ".Country")
                    codeContractCustomer.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                ElseIf key = "ClientTypeLabel" Then
                    ContractCustomerWhereClause.Append(view & ".ClientType")
                    codeContractCustomer.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                ElseIf key = "ContractCustomerLabel" Then
                    ContractCustomerWhereClause.Append(view & ".ContractCustomer")
                    codeContractCustomer.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                Else
                    ContractCustomerWhereClause.Append(view & "." & key)
                    codeContractCustomer.Value = filtersFromInfoList(key).Value
                End If

                ' Country and client type codes pass through SetListCode. An empty
                ' contract-customer code becomes a single space. ExistAtLeastOneFilter applies the
                ' same steps, so both methods agree on the value.
                If key = "CountryLabel" OrElse key = "ClientTypeLabel" Then
                    GGlobal.SetListCode(codeContractCustomer)
                ElseIf key = "ContractCustomerLabel" Then
                    If String.IsNullOrEmpty(codeContractCustomer.Value) Then
                        codeContractCustomer.Value = " "
                    End If
                End If

                ' VBtoSQLEgal supplies both the comparison operator and the literal, as the
                ' company condition below also relies on. Nothing is written between the column
                ' and this call.
                ContractCustomerWhereClause.Append(codeContractCustomer.VBtoSQLEgal)
            Next
        End If

        If Not filtersFromTimePeriod Is Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
            For Each key As String In filtersFromTimePeriod.Keys
                If Not IsClientsViewColumn(key) Then
                    Return False
                End If
                If ContractCustomerWhereClause.Length > 0 Then
                    ContractCustomerWhereClause.Append(" AND ")
                End If

                ' The range includes both ends. Each bound is rendered for the current database
                ' driver type.
                ContractCustomerWhereClause.Append("(" & view & "." & key & " >= ")
                ContractCustomerWhereClause.Append(filtersFromTimePeriod(key).StartDate.DateVBtoSQL(GGlobal.GGCI.BaseType))
                ContractCustomerWhereClause.Append(" AND ")
                ContractCustomerWhereClause.Append(view & "." & key & " <= ")
                ContractCustomerWhereClause.Append(filtersFromTimePeriod(key).EndDate.DateVBtoSQL(GGlobal.GGCI.BaseType))
                ContractCustomerWhereClause.Append(")")
            Next
        End If

        ' The joined filters are wrapped as " AND (...)" so they can follow the company condition.
        ' Example: one Name filter gives " WHERE v.CompanyCode<egal> AND (v.Name LIKE ...)". With
        ' no filters, only the company condition remains.
        If ContractCustomerWhereClause.Length > 0 Then
            ContractCustomerWhereClause.Insert(0, " AND (")
            ContractCustomerWhereClause.Append(")")
        End If

        whereClause = New System.Text.StringBuilder(" WHERE " & view & ".CompanyCode ")
        whereClause.Append(companyCode.VBtoSQLEgal)
        whereClause.Append(ContractCustomerWhereClause.ToString)

        Return True
    End Function

    ''' <summary>
    ''' Drops the old view and recreates it as a UNION of two SELECTs over Client with the same
    ''' column list. The first SELECT keeps clients that have a contract customer, joined to
    ''' tmpCodeLabel t3. The second keeps clients without one and fills the contract-customer
    ''' columns with ''. The result is that of the CREATE VIEW execution.
    ''' </summary>
    Private Function CreateClientsView(ByVal companyCode As GBasic.GBString, ByVal familyCodeAndCompany As GBasic.GCodeAndCompany, ByVal isMilesAccountLimitation As Boolean) As Boolean
        Dim selectClause_Comp As System.Text.StringBuilder
        Dim fromClause_Comp As System.Text.StringBuilder
        Dim whereClause_Comp As System.Text.StringBuilder
        Dim selectClause_NComp As System.Text.StringBuilder
        Dim fromClause_NComp As System.Text.StringBuilder
        Dim whereClause_NComp As System.Text.StringBuilder
        Dim viewClause As System.Text.StringBuilder

        Dim Global_Renamed As New GBasic.GBString(UpgradeSupport.GDataGDGlobal_definst.GD.GetSystemInfoList(GData.GDeclaration.EInfoListType.ESysClientType).Code)
        Dim company As GData.GCompany
        Dim AddOptFamily As Boolean = False

        ' The family restriction is added only when the object exists and both its code and its
        ' company code are non-empty.
        If Not familyCodeAndCompany Is Nothing AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.Code) AndAlso Not String.IsNullOrEmpty(familyCodeAndCompany.CompanyCode) Then
            AddOptFamily = True
        End If

        ' FormatId is given SQL concatenation fragments instead of values. Together with the quote
        ' opened just before it, its output becomes a per-row expression built from the trimmed
        ' CompanyCode and Code, aliased Id.
        selectClause_Comp = New System.Text.StringBuilder("SELECT c.CompanyCode, '")
        selectClause_Comp.Append(GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(c.CompanyCode) + '"), New GBasic.GBString("' + RTRIM(c.Code)")))
        selectClause_Comp.Append(" AS Id, c.Name, c.SurName")
        ' BirthDate goes through the converter for the current driver type and keeps the alias
        ' BirthDate.
        selectClause_Comp.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "c.BirthDate", "BirthDate"))
        selectClause_Comp.Append(", c.PostCode, c.Town")
        ' When the country info list is not configured, t1 is neither joined nor filtered. Empty
        ' literal columns keep the column list identical, which the UNION needs because both
        ' branches test the same conditions.
        If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.InfoListCountry) Then
            selectClause_Comp.Append(", t1.Code AS Country, t1.Label AS CountryLabel")
        Else
            selectClause_Comp.Append(", '' AS Country, '' AS CountryLabel")
        End If
        If Not GGlobal.GGCI.InfoListItemIsEmpty(Global_Renamed) Then
            selectClause_Comp.Append(", t2.Code AS ClientType, t2.Label AS ClientTypeLabel")
        Else
            selectClause_Comp.Append(", '' AS ClientType, '' AS ClientTypeLabel")
        End If
        selectClause_Comp.Append(", t3.Code As ContractCustomer")

        ' The label format depends on the current company's B2BOrderBy. EOCCCode gives "code
        ' label", for example "C1 Alpha". Any other value, or a missing company, gives "label
        ' (code)", for example "Alpha (C1)".
        company = GData.GDataProxy.GetCompany(UpgradeSupport.GDataGDGlobal_definst.GD.CompanyCode)
        If Not company Is Nothing AndAlso company.B2BOrderBy = GData.GDeclaration.EOrderContractCustomer.EOCCCode Then
            selectClause_Comp.Append(", LTRIM(RTRIM(t3.Code)) + ' ' + LTRIM(RTRIM(t3.Label)) As ContractCustomerLabel")
        Else
            selectClause_Comp.Append(", LTRIM(RTRIM(t3.Label)) + ' (' + LTRIM(RTRIM(t3.Code)) + ')' As ContractCustomerLabel")
        End If

        selectClause_Comp.Append(", c.Code, c.CExternalRef")

        ' Tables are listed with commas, and all join conditions are in the WHERE clause. Leaving
        ' out a matching WHERE condition would turn that join into a cross product.
        fromClause_Comp = New System.Text.StringBuilder(" FROM Client as c")
        If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.InfoListCountry) Then
            fromClause_Comp.Append(", tmpInfoLabel AS t1")
        End If
        If Not GGlobal.GGCI.InfoListItemIsEmpty(Global_Renamed) Then
            fromClause_Comp.Append(", tmpInfoLabel AS t2")
        End If
        fromClause_Comp.Append(", tmpCodeLabel AS t3")
        If AddOptFamily Then
            fromClause_Comp.Append(", [Member] AS m")
        End If

        whereClause_Comp = New System.Text.StringBuilder(" WHERE c.CompanyCode ")
        whereClause_Comp.Append(companyCode.VBtoSQLEgal)
        If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.InfoListCountry) Then
            ' A t1 row matches either the client's company or a blank company code, so shared list
            ' entries are also found.
            whereClause_Comp.Append(" AND ((c.CompanyCode = t1.CompanyCode")
            whereClause_Comp.Append(" OR RTRIM(t1.CompanyCode) = '')")
            whereClause_Comp.Append(" AND c.Country_ListCode = t1.Code")
            whereClause_Comp.Append(" AND t1.InfoList_Code" & GGlobal.GGCI.CConfig.InfoListCountry.VBtoSQLEgal)
            whereClause_Comp.Append(" AND t1.InfoType=" & CStr(GDeclaration.EInfoLabelType.EILTList))
            whereClause_Comp.Append(")")
        End If
        If Not GGlobal.GGCI.InfoListItemIsEmpty(Global_Renamed) Then
            whereClause_Comp.Append(" AND ((c.CompanyCode = t2.CompanyCode")
            whereClause_Comp.Append(" OR RTRIM(t2.CompanyCode) = '')")
            whereClause_Comp.Append(" AND c.ClientType = t2.Code")
            whereClause_Comp.Append(" AND t2.InfoList_Code" & Global_Renamed.VBtoSQLEgal)
            whereClause_Comp.Append(" AND t2.InfoType=" & CStr(GDeclaration.EInfoLabelType.EILTList))
            whereClause_Comp.Append(")")
        End If
        ' This branch keeps only clients whose contract customer is set in both parts, and takes
        ' the label from the matching t3 row.
        whereClause_Comp.Append(" AND NOT c.ContractCustomer_CompanyCode IS NULL AND NOT c.ContractCustomer_Code IS NULL")
        whereClause_Comp.Append(" AND c.ContractCustomer_CompanyCode = t3.CompanyCode AND c.ContractCustomer_Code = t3.Code")
        If AddOptFamily Then
            whereClause_Comp.Append(" AND c.Code = m.Client_Code")
            whereClause_Comp.Append(" AND m.CompanyCode" & (New GBString(familyCodeAndCompany.CompanyCode)).VBtoSQLEgal)
            whereClause_Comp.Append(" AND m.Family_Code" & (New GBString(familyCodeAndCompany.Code)).VBtoSQLEgal)
        End If
        ' With this limitation, a client is listed only if it has a BadgeHisto row of the
        ' loyalty-miles card type with no miles owner set.
        If isMilesAccountLimitation Then
            whereClause_Comp.Append(" AND EXISTS (SELECT * FROM BadgeHisto")
            whereClause_Comp.Append(" WHERE BadgeHisto.CompanyCode=c.CompanyCode")
            whereClause_Comp.Append(" AND BadgeHisto.Client_Code=c.Code")
            whereClause_Comp.Append(" AND BadgeHisto.CardType =" & CStr(CInt(GData.GDeclaration.ECardType.ELOYALTY_MILES)))
            whereClause_Comp.Append(" AND BadgeHisto.MilesOwner_CompanyCode IS NULL")
            whereClause_Comp.Append(" AND BadgeHisto.MilesOwner_Code IS NULL)")
        End If

        ' Mirrors the branch above, with the same column order and aliases, so that the UNION
        ' lines up column by column.
        selectClause_NComp = New System.Text.StringBuilder("SELECT c.CompanyCode, '")
        selectClause_NComp.Append(GBasic.GGBasic.FormatId(New GBasic.GBString("' + RTRIM(c.CompanyCode) + '"), New GBasic.GBString("' + RTRIM(c.Code)")))
        selectClause_NComp.Append(" AS Id, c.Name, c.SurName")
        selectClause_NComp.Append(", " & UpgradeSupport.GBasicGBGlobal_definst.GB.SQLConverter.GReplaceDateNullByNull(GGlobal.GGCI.BaseType, "c.BirthDate", "BirthDate"))
        selectClause_NComp.Append(", c.PostCode, c.Town")
        If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.InfoListCountry) Then
            selectClause_NComp.Append(", t1.Code AS Country, t1.Label AS CountryLabel")
        Else
            selectClause_NComp.Append(", '' AS Country, '' AS CountryLabel")
        End If
        If Not GGlobal.GGCI.InfoListItemIsEmpty(Global_Renamed) Then
            selectClause_NComp.Append(", t2.Code AS ClientType, t2.Label AS ClientTypeLabel")
        Else
            selectClause_NComp.Append(", '' AS ClientType, '' AS ClientTypeLabel")
        End If
        selectClause_NComp.Append(", '' As ContractCustomer, '' As ContractCustomerLabel, c.Code, c.CExternalRef")

        fromClause_NComp = New System.Text.StringBuilder(" FROM Client as c")
        If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.InfoListCountry) Then
            fromClause_NComp.Append(", tmpInfoLabel AS t1")
        End If
        If Not GGlobal.GGCI.InfoListItemIsEmpty(Global_Renamed) Then
            fromClause_NComp.Append(", tmpInfoLabel AS t2")
        End If
        ' t3 stays in FROM here too. The condition below restricts it to rows whose CompanyCode
        ' and Code are both ''. A client without a contract customer appears only if tmpCodeLabel
        ' holds such a row.
        fromClause_NComp.Append(", tmpCodeLabel AS t3")
        If AddOptFamily Then
            fromClause_NComp.Append(", [Member] AS m")
        End If

        whereClause_NComp = New System.Text.StringBuilder(" WHERE c.CompanyCode ")
        whereClause_NComp.Append(companyCode.VBtoSQLEgal)
        If Not GGlobal.GGCI.InfoListItemIsEmpty(GGlobal.GGCI.CConfig.InfoListCountry) Then
            whereClause_NComp.Append(" AND ((c.CompanyCode = t1.CompanyCode")
            whereClause_NComp.Append(" OR RTRIM(t1.CompanyCode) = '')")
            whereClause_NComp.Append(" AND c.Country_ListCode = t1.Code")
            whereClause_NComp.Append(" AND t1.InfoList_Code" & GGlobal.GGCI.CConfig.InfoListCountry.VBtoSQLEgal)
            whereClause_NComp.Append(" AND t1.InfoType=" & CStr(GDeclaration.EInfoLabelType.EILTList))
            whereClause_NComp.Append(")")
        End If
        If Not GGlobal.GGCI.InfoListItemIsEmpty(Global_Renamed) Then
            whereClause_NComp.Append(" AND ((c.CompanyCode = t2.CompanyCode")
            whereClause_NComp.Append(" OR RTRIM(t2.CompanyCode) = '')")
            whereClause_NComp.Append(" AND c.ClientType = t2.Code")
            whereClause_NComp.Append(" AND t2.InfoList_Code" & Global_Renamed.VBtoSQLEgal)
            whereClause_NComp.Append(" AND t2.InfoType=" & CStr(GDeclaration.EInfoLabelType.EILTList))
            whereClause_NComp.Append(")")
        End If
        whereClause_NComp.Append(" AND c.ContractCustomer_CompanyCode IS NULL AND c.ContractCustomer_Code IS NULL AND t3.CompanyCode='' AND t3.Code=''")
        If AddOptFamily Then
            whereClause_NComp.Append(" AND c.Code = m.Client_Code")
            whereClause_NComp.Append(" AND m.CompanyCode" & (New GBasic.GBString(familyCodeAndCompany.CompanyCode)).VBtoSQLEgal)
            whereClause_NComp.Append(" AND m.Family_Code" & (New GBasic.GBString(familyCodeAndCompany.Code)).VBtoSQLEgal)
        End If
        If isMilesAccountLimitation Then
            whereClause_NComp.Append(" AND EXISTS (SELECT * FROM BadgeHisto")
            whereClause_NComp.Append(" WHERE BadgeHisto.CompanyCode=c.CompanyCode")
            whereClause_NComp.Append(" AND BadgeHisto.Client_Code=c.Code")
            whereClause_NComp.Append(" AND BadgeHisto.CardType =" & CStr(CInt(GData.GDeclaration.ECardType.ELOYALTY_MILES)))
            whereClause_NComp.Append(" AND BadgeHisto.MilesOwner_CompanyCode IS NULL")
            whereClause_NComp.Append(" AND BadgeHisto.MilesOwner_Code IS NULL)")
        End If

        Dim view As String

        view = GetClientsViewTableName(companyCode)
        ' The result of the drop is ignored, so a missing view does not stop the creation. Access
        ' uses DROP TABLE, SQL Server uses DROP VIEW, and other driver types drop nothing.
        If GGlobal.GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.EDBDriverTypeAccess Then
            GGlobal.GGCI.ExecuteQuery("DROP TABLE " & view)
        ElseIf GGlobal.GGCI.BaseType = GBasic.GDeclaration.EDBDriverType.GDBOSQLServer Then
            GGlobal.GGCI.ExecuteQuery("DROP VIEW " & view)
        End If

        ' UNION, unlike UNION ALL, also removes duplicate rows across the two branches.
        viewClause = New System.Text.StringBuilder("CREATE VIEW " & view & " AS ")
        viewClause.Append("(" & selectClause_Comp.ToString & fromClause_Comp.ToString & whereClause_Comp.ToString & ")")
        viewClause.Append(" UNION ")
        viewClause.Append("(" & selectClause_NComp.ToString & fromClause_NComp.ToString & whereClause_NComp.ToString & ")")
        If Not GGlobal.GGCI.ExecuteQuery(viewClause.ToString) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Company and cash desk codes are appended directly. Example: company "01" and cash desk "CD2"
    ''' give "ClientsView01CD2", so each cash desk of a company gets its own view.
    ''' </summary>
    Private Function GetClientsViewTableName(ByVal companyCode As GBasic.GBString) As String
        Return "ClientsView" & companyCode.Value & GGlobal.GGCI.CashDeskCode.Value
    End Function

    Private Function IsClientsViewColumn(ByVal columnName As String) As Boolean
        ' Fixed list of the columns the view exposes. Keys are matched case-insensitively, but the
        ' caller's spelling is what ends up in the SQL. Null or empty names are rejected.
        Dim columns As String() = {"CompanyCode", "Id", "Name", "SurName", "BirthDate", "PostCode", "Town", "Country", "CountryLabel", "ClientType", "ClientTypeLabel", "ContractCustomer", "ContractCustomerLabel", "Code", "CExternalRef"}
        If String.IsNullOrEmpty(columnName) Then Return False
        Return Array.Exists(columns, Function(c As String) String.Equals(c, columnName, StringComparison.OrdinalIgnoreCase))
    End Function
#End Region

#Region "Public Function Implementation"

    ''' <summary>
    ''' Indique si au moins un filtre est défini
    ''' </summary>
    Public Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBasic.GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBasic.GBString), ByVal filtersFromTimePeriod As Dictionary(Of String, GBasic.GBTimePeriod)) As Boolean
        ' Checks the three dictionaries in order, stopping at the first filter that counts. A
        ' string filter counts only if its value is non-empty. An info-list filter counts if its
        ' resolved code is non-empty. Any time-period entry counts, whatever its dates.
        ExistAtLeastOneFilter = False

        If ExistAtLeastOneFilter = False Then
            If Not filtersFromString Is Nothing AndAlso filtersFromString.Count > 0 Then
                For Each key As String In filtersFromString.Keys
                    ExistAtLeastOneFilter = Not String.IsNullOrEmpty(filtersFromString(key).Value)
                    If ExistAtLeastOneFilter Then
                        Exit For
                    End If
                Next
            End If
        End If

        If ExistAtLeastOneFilter = False Then
            If Not filtersFromInfoList Is Nothing AndAlso filtersFromInfoList.Count > 0 Then
                Dim codeContractCustomer As GBasic.GBString

                ' The code is resolved exactly as in BuildObjectsPadRequest, so a filter counts
                ' here only if it would give a non-empty comparison value there.
                For Each key As String In filtersFromInfoList.Keys
                    codeContractCustomer = New GBasic.GBString

                    If key = "CountryLabel" Then
                        codeContractCustomer.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                    ElseIf key = "ClientTypeLabel" Then
                        codeContractCustomer.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                    ElseIf key = "ContractCustomerLabel" Then
                        codeContractCustomer.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                    Else
                        codeContractCustomer.Value = filtersFromInfoList(key).Value
                    End If

                    If key = "CountryLabel" OrElse key = "ClientTypeLabel" Then
                        GGlobal.SetListCode(codeContractCustomer)
                    ElseIf key = "ContractCustomerLabel" Then
                        If String.IsNullOrEmpty(codeContractCustomer.Value) Then
                            codeContractCustomer.Value = " "
                        End If
                    End If

                    ' A contract-customer filter always counts, because an empty code has just
                    ' been replaced by a space. Country and client type filters depend on what
                    ' SetListCode leaves in the value.
                    ExistAtLeastOneFilter = Not String.IsNullOrEmpty(codeContractCustomer.Value)
                    If ExistAtLeastOneFilter Then
                        Exit For
                    End If
                Next
            End If
        End If

        If ExistAtLeastOneFilter = False Then
            If Not filtersFromTimePeriod Is Nothing AndAlso filtersFromTimePeriod.Count > 0 Then
                For Each key As String In filtersFromTimePeriod.Keys
                    ' The first entry found settles the result, so the loop never runs past one
                    ' key.
                    ExistAtLeastOneFilter = True
                    If ExistAtLeastOneFilter Then
                        Exit For
                    End If
                Next
            End If
        End If

        Return ExistAtLeastOneFilter

    End Function

#End Region

#Region "Friend Sub Implementation"

#Region "Mile Histo"

    ''' <summary>
    ''' Fills in defaults on the caller's object before building the INSERT. A zero InternalRef gets
    ''' a new reference, and a null InsertDate gets the current time. When ByQuery is set, the row
    ''' goes through a GQuery on the configured DSN, gcommit is ignored and no error details are
    ''' recorded. Otherwise the statement is executed directly.
    ''' </summary>
    Friend Function AddMileHisto(ByVal MileHisto As GMileHisto, ByVal gcommit As Boolean) As Boolean
        Dim InsertStr As String
        Dim Query As GGQuery.GQuery

        AddMileHisto = True

        If MileHisto.InternalRef = 0.0# Then MileHisto.InternalRef = UpgradeSupport.GBasicGBGlobal_definst.GB.InternalRef()
        If MileHisto.InsertDate.DateIsNull Then MileHisto.InsertDate.Value = Now

        InsertStr = "INSERT INTO MileHisto (CompanyCode,ClientCode,InternalRef,CashDeskRef,"
        InsertStr = InsertStr & "UserCompanyCode,UserCode,CashDeskCompanyCode,CashDeskCode,CashDeskModelCompanyCode,"
        InsertStr = InsertStr & "CashDeskModelCode,TransactionCode,SaleRef,OperationDate,OperationType,"
        ' Text fields use VBtoSQL, dates use the driver-specific DateTime conversion, and numeric
        ' fields are written with CStr. The column and value lists must stay in the same order.
        InsertStr = InsertStr & "Label,Quantity,InsertDate) VALUES (" & MileHisto.CompanyCode.VBtoSQL()
        InsertStr = InsertStr & "," & MileHisto.ClientCode.VBtoSQL()
        InsertStr = InsertStr & "," & CStr(MileHisto.InternalRef)
        InsertStr = InsertStr & "," & MileHisto.CashDeskRef.VBtoSQL()
        InsertStr = InsertStr & "," & MileHisto.UserCompanyCode.VBtoSQL()
        InsertStr = InsertStr & "," & MileHisto.UserCode.VBtoSQL()
        InsertStr = InsertStr & "," & MileHisto.CashDeskCompanyCode.VBtoSQL()
        InsertStr = InsertStr & "," & MileHisto.CashDeskCode.VBtoSQL()
        InsertStr = InsertStr & "," & MileHisto.CashDeskModelCompanyCode.VBtoSQL()
        InsertStr = InsertStr & "," & MileHisto.CashDeskModelCode.VBtoSQL()
        InsertStr = InsertStr & "," & CStr(MileHisto.TransactionCode)
        InsertStr = InsertStr & "," & CStr(MileHisto.SaleRef)
        InsertStr = InsertStr & "," & MileHisto.OperationDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        InsertStr = InsertStr & "," & CStr(MileHisto.OperationType)
        InsertStr = InsertStr & "," & MileHisto.Label.VBtoSQL()
        InsertStr = InsertStr & "," & CStr(MileHisto.Quantity)
        InsertStr = InsertStr & "," & MileHisto.InsertDate.DateTimeVBtoSQL(GGlobal.GGCI.BaseType)
        InsertStr = InsertStr & ")"

        If GGlobal.GGCI.ByQuery Then

            Query = New GGQuery.GQuery
            Query.DSN.Value = GGlobal.GGCI.DSN
            Query.Query.Value = InsertStr
            AddMileHisto = Query.AddNew(True)

        Else

            ' A transaction is opened only when gcommit is True. Otherwise the insert runs inside
            ' whatever transaction the caller already holds.
            If gcommit Then AddMileHisto = GGlobal.GGCI.BeginTransaction()

            ' The insert is skipped if the transaction could not be started.
            If AddMileHisto Then AddMileHisto = GGlobal.GGCI.ExecuteQuery(InsertStr)

            ' EndTransaction receives the outcome of the insert, so it runs whether or not the
            ' insert worked.
            If gcommit Then GGlobal.GGCI.EndTransaction(AddMileHisto)

            ' On failure, the class, method, company and client code are written to the shared
            ' error object for the caller to read.
            If Not AddMileHisto Then

                GGlobal.GGCI.Error.Class = "GMClient"
                GGlobal.GGCI.Error.Method = "AddMileHisto"
                GGlobal.GGCI.Error.Info = MileHisto.CompanyCode.Value & " " & MileHisto.ClientCode.Value

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns Nothing if the query fails, and an empty list if the client has no rows. No ORDER BY
    ''' is given, so rows come in whatever order the database returns them.
    ''' </summary>
    Friend Function GetAllMileHisto(ByVal Client As GClient) As List(Of GMileHisto)
        Dim QueryStr As String
        Dim ObjResultSet As GBasic.GMDBResultSet
        Dim Ret As Boolean
        Dim MileHisto As GMileHisto
        Dim MileHistos As List(Of GMileHisto)

        MileHistos = Nothing

        QueryStr = "SELECT CompanyCode,ClientCode,InternalRef,CashDeskRef,"
        QueryStr = QueryStr & "UserCompanyCode,UserCode,CashDeskCompanyCode,CashDeskCode,CashDeskModelCompanyCode,"
        QueryStr = QueryStr & "CashDeskModelCode,TransactionCode,SaleRef,OperationDate,OperationType,"
        QueryStr = QueryStr & "Label,Quantity,InsertDate"
        QueryStr = QueryStr & " FROM MileHisto"
        QueryStr = QueryStr & " WHERE CompanyCode" & Client.CompanyCode.VBtoSQLEgal
        QueryStr = QueryStr & " AND ClientCode" & Client.Code.VBtoSQLEgal

        ObjResultSet = Nothing
        Ret = GGlobal.GGCI.ExecuteQueryWithResultNoNbr(QueryStr, ObjResultSet)
        If Ret Then
            MileHistos = New List(Of GMileHisto)
            Do While Not ObjResultSet.EOF
                MileHisto = New GMileHisto
                ' InitMileHisto fills the new object from the current row. The column order of the
                ' SELECT above must stay consistent with what it reads.
                InitMileHisto(ObjResultSet, MileHisto)
                MileHistos.Add(MileHisto)
                ObjResultSet.MoveNext()
            Loop
        End If

        ' The result set is closed on both the success and the failure path whenever one was
        ' returned.
        If Not ObjResultSet Is Nothing Then ObjResultSet.Close()

        Return MileHistos

    End Function

#End Region

#End Region

End Class
