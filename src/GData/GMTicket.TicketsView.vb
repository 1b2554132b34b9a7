' Builds a per-company, per-cash-desk database view that lists tickets with their product,
' customer and validity category labels, and checks whether any search filter holds a value.
' CreateTicketsView takes its view name from GetTicketsViewTableName, so both must derive the name
' the same way. It drops any older object of that name and then recreates the view, optionally
' limited to a set of ticket ids. ExistAtLeastOneFilter is standalone and only reads the filter
' dictionaries it is given.
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows.Forms
Imports GData.GDAOUtil
Imports GBasic
Imports GBasic.GDeclaration


Partial Friend Class GMTicket
#Region "Erreur"
    ''' <summary>
    ''' Error codes for this part of the class; members start at 0 and count up by one unless given
    ''' a value.
    ''' </summary>
    Private Enum Error_Renamed
        EFindProductType
        EFindCustomerType
        EFindUnit
        EFindTicket
        EFindLinkTicket
        EFindPrintingFormat
        ''' <summary>
        ''' Explicit value 7 skips 6, since EFindPrintingFormat is 5; the members after it continue
        ''' from 8.
        ''' </summary>
        EFindParamTicket = 7
        EValidLinkPackage
        ELblTicket
        ELblGroup
        ELblPackage
        ENoEndDate
        ELblTextField
        ELblSupport
        ElblBedDayContract
        EValidateLinkBedDay
        EFindTicketLabel
        EFindProductTypeLabel
        EFindCustomerTypeLabel
        EFindUnitLabel
        EColumnLabel
        EColumnCode
        EColumnUsage
        EColumnProductCategoryLabel
        EColumnConsumerCategoryLabel
        EColumnValidityCategoryLabel
        EColumnCompanyCode
        EEndDateUnreadable
    End Enum
#End Region

#Region "Go"
    ''' <summary>
    ''' Returns whether the CREATE VIEW statement succeeded. With limitedIds Nothing the view is
    ''' unrestricted; with an empty collection the condition 1=2 yields a view with no rows.
    ''' </summary>
    Private Function CreateTicketsView(ByVal companyCode As GBString, ByVal cashDeskCode As GBString, ByVal limitedIds As GCollectionGBString) As Boolean

        Dim limit As New StringBuilder()
        If limitedIds IsNot Nothing Then
            If limitedIds.Count > 0 Then
                For Each item As GBString In limitedIds
                    If limit.Length > 0 Then
                        limit.Append(", ")
                    End If
                    limit.Append(item.VBtoSQL)
                Next
                ' The id parts are SQL fragments that close and reopen string literals, so the
                ' leading quote turns the formatted id into a per-row concatenation of company
                ' code, code and usage. The whole condition reads as "id expression IN (x, y)".
                limit.Insert(0, "'" & GGBasic.FormatId(New GBString("' & RTRIM(t.CompanyCode) & '"), New GBString("' & RTRIM(t.Code) & '"), New GBString("' & tmp.Ticket_Usage")) & " IN (")
                limit.Append(")")
            Else
                limit.Append("1=2")
            End If
            ' Prefixed after the IN list or 1=2 is built, so the fragment can be appended straight
            ' onto the WHERE clause.
            limit.Insert(0, " AND ")
        End If

        Dim selectTickets As New StringBuilder("SELECT ")
        ' Same id expression as the filter, so ids passed in limitedIds match the Id column of the
        ' view.
        selectTickets.Append("'" & GGBasic.FormatId(New GBString("' & RTRIM(t.CompanyCode) & '"), New GBString("' & RTRIM(t.Code) & '"), New GBString("' & tmp.Ticket_Usage")) & " AS Id, ")
        selectTickets.Append("t.Label AS Name, RTRIM(t.CompanyCode) AS MyCompanyCode, RTRIM(t.Code) AS MyCode, tmp.Ticket_Usage, ")
        selectTickets.Append("t.ProductType_CompanyCode, t.ProductType_Code, pt.Label AS ProductCategoryLabel, ")
        selectTickets.Append("t.CustomerType_CompanyCode, t.CustomerType_Code, ct.Label AS CustomerCategoryLabel, ")
        selectTickets.Append("t.Unit_CompanyCode, t.Unit_Code, u.Label AS ValidityCategoryLabel")

        Dim fromTickets As New StringBuilder(" FROM TmpAllTicket AS tmp, Ticket AS t, ProductType AS pt, CustomerType AS ct, Unit AS u")

        Dim whereTickets As New StringBuilder(" WHERE t.CompanyCode " & companyCode.VBtoSQLEgal)
        ' Joins on MinUnit as well as company and code, so a ticket row is paired only with the
        ' TmpAllTicket row that has the same minimum unit.
        whereTickets.Append(" AND tmp.Ticket_CompanyCode=t.CompanyCode AND tmp.Ticket_Code=t.Code AND tmp.Ticket_MinUnit=t.MinUnit")
        whereTickets.Append(" AND (t.ProductType_CompanyCode=pt.CompanyCode AND t.ProductType_Code=pt.Code)")
        whereTickets.Append(" AND (t.CustomerType_CompanyCode=ct.CompanyCode AND t.CustomerType_Code=ct.Code)")
        whereTickets.Append(" AND (t.Unit_CompanyCode=u.CompanyCode AND t.Unit_Code=u.Code)")
        If limit.Length > 0 Then
            whereTickets.Append(limit)
        End If

        Dim tableName As String = GetTicketsViewTableName(companyCode, cashDeskCode)

        ' The old object is removed before creation; the result of the drop is not checked, so a
        ' name that does not exist yet does not stop the CREATE.
        If GGlobal.MDB.BaseType = EDBDriverType.GDBOSQLServer Then
            GGlobal.MDB.ExecuteQuery("DROP TABLE " & tableName)
        ElseIf GGlobal.MDB.BaseType = EDBDriverType.EDBDriverTypeAccess Then
            GGlobal.MDB.ExecuteQuery("DROP VIEW " & tableName)
        End If


        Dim createView As New StringBuilder("CREATE VIEW " & tableName & " AS ")
        createView.Append("(" & selectTickets.ToString)
        createView.Append(fromTickets.ToString)
        createView.Append(whereTickets.ToString & ")")
        If GGlobal.MDB.ExecuteQuery(createView.ToString) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retourne le nom de la table contenant la liste des tickets.
    ''' </summary>
    Private Function GetTicketsViewTableName(ByVal companyCode As GBString, ByVal cashDeskCode As GBString) As String
        ' For company "01" and cash desk "C2" this gives "TicketsView01_C2".
        Return "TicketsView" & companyCode.Value & "_" & cashDeskCode.Value
    End Function

    ''' <summary>
    ''' Vérifie si au moins un filtre a été renseigné
    ''' </summary>
    ''' <param name="filtersFromString">Liste des filtres de type String.</param>
    ''' <param name="filtersFromInfoList">Liste des filtres de type différent 'String'.</param>
    ''' <param name="filtersFromStartDouble">Liste des filtres de type Double (&gt;=).</param>
    ''' <param name="filtersFromEndDouble">Liste des filtres de type Double (&lt;=).</param>
    Private Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBDouble)) As Boolean
        ' The four groups are checked in order, and each later group is skipped once an earlier
        ' one finds a value.
        Dim filterExist As Boolean = False
        If Not filterExist AndAlso filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each key As String In filtersFromString.Keys
                filterExist = Not String.IsNullOrEmpty(filtersFromString(key).Value)
                If filterExist Then Exit For
            Next
        End If
        If Not filterExist AndAlso filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each key As String In filtersFromInfoList.Keys
                Dim val As New GBString
                If key = "ProductCategoryLabel" OrElse key = "CustomerCategoryLabel" OrElse key = "ValidityCategoryLabel" Then
                    ' These three keys hold an id; only its child code counts. An empty child code
                    ' becomes a single space, so these keys always count as filled.
                    val.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(key).Value).Value
                    If String.IsNullOrEmpty(val.Value) Then
                        val.Value = " "
                    End If
                Else
                    val.Value = filtersFromInfoList(key).Value
                End If
                filterExist = Not String.IsNullOrEmpty(val.Value)
                If filterExist Then Exit For
            Next
        End If
        If Not filterExist AndAlso filtersFromStartDouble IsNot Nothing AndAlso filtersFromStartDouble.Count > 0 Then
            For Each key As String In filtersFromStartDouble.Keys
                ' Double.MinValue marks an unset lower bound; any other value counts as a filter.
                filterExist = filtersFromStartDouble(key).Value <> Double.MinValue
                If filterExist Then Exit For
            Next
        End If
        If Not filterExist AndAlso filtersFromEndDouble IsNot Nothing AndAlso filtersFromEndDouble.Count > 0 Then
            For Each key As String In filtersFromEndDouble.Keys
                ' Double.MaxValue marks an unset upper bound.
                filterExist = filtersFromEndDouble(key).Value <> Double.MaxValue
                If filterExist Then Exit For
            Next
        End If
        Return filterExist
    End Function
#End Region

End Class
