' Stores and reads product-type and customer-type rows and selects tickets by category, building
' SQL text from the objects' values and running it through MDB. Each write method follows one
' pattern: when GCommit is True it opens its own transaction, runs each statement only while the
' previous step succeeded, passes the success flag to EndTransaction, and on failure fills
' GDI.Error's Class, Method and Info before returning False. Single-row and list reads copy
' columns into caller objects through the InitXFromResultSet helpers. The FindFirst/FindNext pairs
' share a result set kept in a class field, so FindFirst must run first, and FindNext closes that
' set once it passes the last row.
Imports GData.GDeclaration

Partial Class GMTicket
    Private LinkTicketResult As GBasic.GMDBResultSet

    'ticket - Group de prix
    Private PriceGroupCode As New GBasic.GBString
    Private PriceGroupCompanyCode As New GBasic.GBString
    'ticket - Group de prix

    'récupération des tickets
    Private TicketResult As GBasic.GMDBResultSet


    'Product Type

    Private ProductTypeResult As GBasic.GMDBResultSet
    ''' <summary>
    ''' Kept open between FindFirstCustomerType and FindNextCustomerType; ProductTypeResult above
    ''' plays the same role for FindFirstProductType and FindNextProductType.
    ''' </summary>
    Private CustomerTypeResult As GBasic.GMDBResultSet
    Private UnitResult As GBasic.GMDBResultSet

    ''' <summary>
    ''' Passed as the error domain to GDI.Error.Init when FindProductType or FindCustomerType does
    ''' not get exactly one row.
    ''' </summary>
    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGMTicket

    ''' <summary>
    ''' Inserts one ProductType row from all seven fields. With GCommit False no transaction is
    ''' opened or ended here, so the caller's transaction decides whether the row is kept, and the
    ''' return value reports only whether the statement ran.
    ''' </summary>
    Public Function AddNewProductType(ProductType As GProductType, GCommit As Boolean) As Boolean
        Dim RNewProductType As Boolean = True
        Dim ReqInsert As String

        ReqInsert = " INSERT INTO ProductType (CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder)"
        ReqInsert += " VALUES (" & ProductType.CompanyCode.VBtoSQL
        ReqInsert += "," & ProductType.Code.VBtoSQL
        ReqInsert += "," & ProductType.Label.VBtoSQL
        ReqInsert += "," & ProductType.InsertDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        ReqInsert += "," & ProductType.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        ReqInsert += "," & ProductType.ExternalRef.VBtoSQL
        ' SortOrder is a number and is concatenated as it is, without the VBtoSQL quoting used for
        ' the text fields.
        ReqInsert += "," & ProductType.SortOrder

        ReqInsert += ")"


        ' If BeginTransaction fails, the insert is skipped and EndTransaction still receives
        ' False, so no half-open transaction is left behind.
        If GCommit Then RNewProductType = MDB.BeginTransaction()
        If RNewProductType Then RNewProductType = MDB.ExecuteQuery(ReqInsert)

        If GCommit Then MDB.EndTransaction(RNewProductType)

        If Not RNewProductType Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewProductType"
            GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
        End If

        Return RNewProductType

    End Function

    ''' <summary>
    ''' Rows are matched on CompanyCode and Code, which are never rewritten. InsertDate is also not
    ''' in the SET list, so it keeps its stored value. This method does not compare any affected-row
    ''' count, so the return value only tells whether the statement ran.
    ''' </summary>
    Public Function UpdateProductType(ProductType As GProductType, GCommit As Boolean) As Boolean
        Dim RUpdate As Boolean = True
        Dim ReqUpdate As String

        ReqUpdate = " UPDATE ProductType SET "
        ReqUpdate += " Label=" & ProductType.Label.VBtoSQL
        ReqUpdate += ",UpdateDate = " & ProductType.UpdateDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        ReqUpdate += ",ExternalRef=" & ProductType.ExternalRef.VBtoSQL
        ReqUpdate += ",SortOrder=" & ProductType.SortOrder
        ReqUpdate += " WHERE CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        ReqUpdate += " AND Code" & ProductType.Code.VBtoSQLEgal


        If GCommit Then RUpdate = MDB.BeginTransaction()
        If RUpdate Then RUpdate = MDB.ExecuteQuery(ReqUpdate)
        If GCommit Then MDB.EndTransaction(RUpdate)

        If Not RUpdate Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateProductType"
            GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
        End If

        Return RUpdate

    End Function

    ''' <summary>
    ''' Renumbers SortOrder so that each listed product type takes its position in the list,
    ''' starting at 1. The company comes from the last item. All rows of that company are first
    ''' reset to 0, then the listed rows are renumbered, and any rows left at 0 are moved after
    ''' them.
    ''' </summary>
    Public Function UpdateProductTypeSortOrder(ProductTypes As List(Of GProductType),
                                          GCommit As Boolean) As Boolean

        Dim RUpdate As Boolean = False
        Dim ReqUpdate As String
        Dim NewSortOrder As Long = 1
        Dim CompanyCode As New GBasic.GBString() 'juste pour la dernière modif

        ' With an empty list, CompanyCode keeps its newly constructed value and the loop does
        ' nothing. NewSortOrder is still 1, so the trailing update sets SortOrder to 1 for the
        ' matching rows that are still at 0.
        If ProductTypes.Count > 0 Then CompanyCode.Value = ProductTypes(ProductTypes.Count - 1).CompanyCode.Value
        ' The reset is given the same GCommit. When GCommit is True, the reset therefore runs in
        ' its own transaction, which ends before the renumbering transaction begins. If a later
        ' step fails, the rows it reset stay at 0.
        If ResetProductTypeSortOrder(GCommit, CompanyCode) Then
            RUpdate = True
            If GCommit Then RUpdate = MDB.BeginTransaction()

            For Each ProductType In ProductTypes
                ReqUpdate = "UPDATE ProductType SET"
                ReqUpdate += " SortOrder=" & NewSortOrder
                ReqUpdate += " WHERE CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
                ReqUpdate += " AND Code" & ProductType.Code.VBtoSQLEgal
                ' After the first failed statement RUpdate stays False, and the Exit For below
                ' stops the loop, so no more rows are renumbered.
                If RUpdate Then RUpdate = MDB.ExecuteQuery(ReqUpdate)
                NewSortOrder += 1
                ' CompanyCode follows the item just processed. When the loop completes, the
                ' trailing update therefore targets the last item's company, the same one that was
                ' reset.
                CompanyCode.Value = ProductType.CompanyCode.Value

                If Not RUpdate Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateProductTypeSortOrder"
                    GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
                    Exit For
                End If
            Next
            'Mettre à la fin les éléments dont le sortord n'a pas été réinitialisé
            If RUpdate Then
                ' Rows of that company still at 0 were not in the list. They all share the next
                ' number (4 in the three-item example) and so sort after the listed ones. Rows of
                ' other companies keep their order.
                ReqUpdate = "UPDATE ProductType SET"
                ReqUpdate += " SortOrder=" & NewSortOrder
                ReqUpdate += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                ReqUpdate += " AND SortOrder=0"
                RUpdate = MDB.ExecuteQuery(ReqUpdate)
                If Not RUpdate Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateProductTypeSortOrder"
                    GDI.Error.Info = CompanyCode.Value
                End If
            End If

            ' EndTransaction receives the final flag, so a failure in the loop or in the trailing
            ' update reaches it.
            If GCommit Then MDB.EndTransaction(RUpdate)

        End If

        ' If the reset fails, False is returned without touching GDI.Error here, because
        ' ResetProductTypeSortOrder has already filled it.
        Return RUpdate

    End Function

    '20090410 - Ajout de la suppression des libellés dans FTicketing

    Public Function DeleteProductType(ProductType As GProductType, GCommit As Boolean) As Boolean
        ' Deletes the product type's localized labels first, then the row. DeleteAll is called
        ' with False as its last argument, and that step comes before the row delete. If it fails,
        ' the row delete is skipped and the flag passed to EndTransaction is False.
        Dim RDelete As Boolean = True
        Dim ReqDelete As String

        If GCommit Then RDelete = MDB.BeginTransaction()

        If RDelete Then RDelete = MLocalizedLabel.DeleteAll(ProductType.CompanyCode, ProductType.Code, 0, ELocalizationObjectType.EProductType, False)

        ReqDelete = "DELETE FROM ProductType"
        ReqDelete += " WHERE CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        ReqDelete += " AND Code" & ProductType.Code.VBtoSQLEgal

        If RDelete Then RDelete = MDB.ExecuteQuery(ReqDelete)

        If GCommit Then MDB.EndTransaction(RDelete)

        If Not RDelete Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteProductType"
            GDI.Error.Info = ProductType.CompanyCode.Value & " " & ProductType.Code.Value
        End If

        Return RDelete
    End Function

    'Remet à 0 les poids
    Public Function ResetProductTypeSortOrder(GCommit As Boolean, Optional CompanyCode As GBasic.GBString = Nothing) As Boolean
        Dim RUpdate As Boolean = True
        Dim ReqUpdate As String

        ' Without CompanyCode the UPDATE has no WHERE clause, so every row in ProductType is set
        ' to 0, whatever its company. UpdateProductTypeSortOrder resets only its list's company.
        ReqUpdate = "UPDATE ProductType SET"
        ReqUpdate += " SortOrder=0"
        If CompanyCode IsNot Nothing Then ReqUpdate += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        If GCommit Then RUpdate = MDB.BeginTransaction()
        If RUpdate Then RUpdate = MDB.ExecuteQuery(ReqUpdate)
        If GCommit Then MDB.EndTransaction(RUpdate)
        If Not RUpdate Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "ResetProductTypeSortOrder"
            GDI.Error.Info = String.Empty
        End If

        Return RUpdate
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one row matches CompanyCode and Code. Zero rows, or more than
    ''' one, gives False, with a small-warning error (number 0) recorded through GDI.Error.Init. In
    ''' that case ProductType is left as the caller passed it.
    ''' </summary>
    Public Function FindProductType(CompanyCode As GBasic.GBString, Code As GBasic.GBString, ByRef ProductType As GProductType) As Boolean
        Dim RFind As Boolean
        Dim ReqFind As String

        Dim NbrOfRecords As Integer
        Dim RProductType As GBasic.GMDBResultSet = Nothing

        RFind = True

        ReqFind = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder FROM ProductType "
        ReqFind += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ReqFind += " AND Code" & Code.VBtoSQLEgal

        ' If the query itself fails, RFind is False and this method records nothing in GDI.Error.
        RFind = MDB.ExecuteQueryWithResult(ReqFind, RProductType, NbrOfRecords)

        If RFind Then
            If NbrOfRecords <> 1 Then
                GDI.Error.Init(MMessage, MyDomain, 0, GBasic.GDeclaration.EErrorLevel.EHSmallWarning, _
                                "GMTicket", "FindProductType", CompanyCode.Value & " " & Code.Value, "", 0, "")
                RFind = False
            Else
                InitProductTypeFromResultSet(RProductType, ProductType)
            End If
        End If

        ' The result set is closed on every path that created it, whether the lookup matched or
        ' not.
        If Not RProductType Is Nothing Then RProductType.Close()
        Return RFind

    End Function

    ''' <summary>
    ''' Matches on ExternalRef alone, across all companies. A failed query returns Nothing, while a
    ''' query with no matching rows returns an empty collection, so callers must tell these two
    ''' cases apart.
    ''' </summary>
    Public Function FindProductTypeByExternalRef(ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GProductType)

        Dim ReqFind As String
        Dim NbrOfRecords As Integer
        Dim RProductType As GBasic.GMDBResultSet = Nothing
        Dim RFind As Boolean

        Dim ProductTypes As GBasic.GGenericCollection(Of GProductType) = Nothing

        ReqFind = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder FROM ProductType "
        ReqFind += " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        RFind = MDB.ExecuteQueryWithResult(ReqFind, RProductType, NbrOfRecords)

        If RFind Then
            ProductTypes = New GBasic.GGenericCollection(Of GProductType)
            While Not RProductType.EOF
                Dim ProductType As New GProductType
                InitProductTypeFromResultSet(RProductType, ProductType)
                ProductTypes.Add(ProductType, Nothing, Nothing, Nothing)
                RProductType.MoveNext()
            End While
        End If

        If Not RProductType Is Nothing Then RProductType.Close()

        Return ProductTypes

    End Function

    ''' <summary>
    ''' Opens the company's product types, filtered by the condition built by
    ''' ConfigCodeToSQLEgal(WithSuppliers) and ordered by the clause from GDI.OrderByClause. On
    ''' success the first row is copied into ProductType and ProductTypeResult stays open on that
    ''' row for FindNextProductType.
    ''' </summary>
    Public Function FindFirstProductType(ByRef Company As GCompany,
                                         WithSuppliers As Boolean,
                                         ByRef ProductType As GProductType) As Boolean
        Dim RFind As Boolean
        Dim ReqFind As String
        Dim I As Integer
        RFind = True

        ReqFind = " SELECT CompanyCode,Code,Label,InsertDate,UpdateDate,ExternalRef,SortOrder FROM ProductType "
        ReqFind += " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ReqFind += GDI.OrderByClause(Company.Code, EDataType.EDTProductCategory, "")

        RFind = MDB.ExecuteQueryWithResult(ReqFind, ProductTypeResult, I)

        ' With no rows the shared set is closed here, and the method returns False.
        ' FindNextProductType must not be called after that.
        If I = 0 Then
            If Not ProductTypeResult Is Nothing Then ProductTypeResult.Close()
            RFind = False
        End If

        If RFind Then InitProductTypeFromResultSet(ProductTypeResult, ProductType)

        If Not RFind Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "FindFirstProductType"
            GDI.Error.Info = Company.Code.Value
        End If

        Return RFind

    End Function


    ''' <summary>
    ''' Moves the shared cursor forward one row. At the end it closes the cursor and returns False,
    ''' leaving ProductType with the previous row's values. It must only follow a True result from
    ''' FindFirstProductType or from this method, because otherwise the field is closed or Nothing.
    ''' </summary>
    Public Function FindNextProductType(ByRef ProductType As GProductType) As Boolean

        Dim RFind As Boolean = True
        ProductTypeResult.MoveNext()

        If ProductTypeResult.EOF Then
            RFind = False
            ProductTypeResult.Close()
        End If

        If RFind Then InitProductTypeFromResultSet(ProductTypeResult, ProductType)

        Return RFind


    End Function

    ''' <summary>
    ''' Appends every product type of the company to the caller's list, in the order from
    ''' GDI.OrderByClause. The list is not cleared first and must not be Nothing. SELECT * is used,
    ''' but only the columns named in InitProductTypeFromResultSet are read.
    ''' </summary>
    Public Function FindAllProductTypes(CompanyCode As GBasic.GBString, ByRef ProductTypes As List(Of GProductType)) As Boolean
        Dim RFind As Boolean
        Dim ReqFind As String
        Dim ProductTypeResult As GBasic.GMDBResultSet = Nothing
        Dim ProductType As New GProductType
        Dim I As Integer
        Try

            ReqFind = " SELECT * FROM ProductType "
            ReqFind += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            ReqFind += GDI.OrderByClause(CompanyCode, EDataType.EDTProductCategory, "")

            RFind = MDB.ExecuteQueryWithResult(ReqFind, ProductTypeResult, I)
            If RFind Then
                While Not ProductTypeResult.EOF
                    InitProductTypeFromResultSet(ProductTypeResult, ProductType)
                    ProductTypes.Add(ProductType)
                    ' A fresh object is needed for each row. Otherwise the list would hold the
                    ' same reference many times, and every entry would show the last row.
                    ProductType = Nothing
                    ProductType = New GProductType
                    ProductTypeResult.MoveNext()
                End While
            End If
            ' The Return sits inside Try, so the Finally block still closes the result set,
            ' including when an exception is thrown and passed on to the caller.
            Return RFind
        Finally

            If Not ProductTypeResult Is Nothing Then ProductTypeResult.Close()
        End Try
    End Function

    ''' <summary>
    ''' Shared by every product-type read in this file. Each column is looked up by name, so any
    ''' query that feeds this helper must select all seven columns.
    ''' </summary>
    Private Sub InitProductTypeFromResultSet(ByRef ProductTypeResult As GBasic.GMDBResultSet, ByRef ProductType As GProductType)

        ProductType.CompanyCode.SQLToVB(ProductTypeResult.rdoColumns("CompanyCode").Value)
        ProductType.Code.SQLToVB(ProductTypeResult.rdoColumns("Code").Value)
        ProductType.Label.SQLToVB(ProductTypeResult.rdoColumns("Label").Value)
        ProductType.InsertDate.SQLToVB(ProductTypeResult.rdoColumns("InsertDate").Value)
        ProductType.UpdateDate.SQLToVB(ProductTypeResult.rdoColumns("UpdateDate").Value)
        ProductType.ExternalRef.SQLToVB(ProductTypeResult.rdoColumns("ExternalRef").Value)
        ' SortOrder is assigned straight from the column value, while the other fields go through
        ' SQLToVB.
        ProductType.SortOrder = ProductTypeResult.rdoColumns("SortOrder").Value

    End Sub

    ''' <summary>
    ''' Each public overload only builds AND-conditions and passes them on. For a unit, tickets must
    ''' belong to the unit's company and point to that unit through Unit_CompanyCode and Unit_Code.
    ''' </summary>
    Public Function GetAllTicketsFromCategory(Unit As GUnit) As GCollectionGTicket
        Dim Filter As String = ""
        Filter &= " AND Ticket.CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_CompanyCode" & Unit.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_Code" & Unit.Code.VBtoSQLEgal
        Return Me.GetAllTicketsFromCategory(Filter)
    End Function

    ''' <summary>
    ''' Selects tickets of the customer type's company whose CustomerType reference columns equal
    ''' this customer type.
    ''' </summary>
    Public Function GetAllTicketsFromCategory(CustomerType As GCustomerType) As GCollectionGTicket
        Dim Filter As String = ""
        Filter &= " AND Ticket.CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.CustomerType_CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.CustomerType_Code" & CustomerType.Code.VBtoSQLEgal
        Return Me.GetAllTicketsFromCategory(Filter)
    End Function

    ''' <summary>
    ''' Selects tickets of the product type's company whose ProductType reference columns equal this
    ''' product type.
    ''' </summary>
    Public Function GetAllTicketsFromCategory(ProductType As GProductType) As GCollectionGTicket
        Dim Filter As String = ""
        Filter &= " AND Ticket.CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.ProductType_CompanyCode" & ProductType.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.ProductType_Code" & ProductType.Code.VBtoSQLEgal
        Return Me.GetAllTicketsFromCategory(Filter)
    End Function

    ''' <summary>
    ''' A validity is matched through the Unit reference columns using Validity.Code, plus MinUnit
    ''' equal to Validity.Usage. For example, Usage 3 adds " AND Ticket.MinUnit=3".
    ''' </summary>
    Public Function GetAllTicketsFromCategory(Validity As GValidity) As GCollectionGTicket
        Dim Filter As String = ""
        Filter &= " AND Ticket.CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_CompanyCode" & Validity.CompanyCode.VBtoSQLEgal
        Filter &= " AND Ticket.Unit_Code" & Validity.Code.VBtoSQLEgal
        Filter &= " AND Ticket.MinUnit=" & Validity.Usage
        Return Me.GetAllTicketsFromCategory(Filter)
    End Function

    ''' <summary>
    ''' Joins Ticket to ParamTicket on its three key columns and keeps only ParamTicket rows in
    ''' GDI.ReservedPriceGroup. The filter is appended right after these conditions, so it must
    ''' start with " AND". Results are sorted by Code, then MinUnit. A failed query gives an empty
    ''' collection, never Nothing.
    ''' </summary>
    Private Function GetAllTicketsFromCategory(filter As String) As GCollectionGTicket

        Dim RTickets As GBasic.GMDBResultSet = Nothing
        Dim Tickets As New GCollectionGTicket
        Dim ReqSelect As String

        ReqSelect = " SELECT Ticket.CompanyCode,Code,MinUnit,MaxUnit,Type,Label,UsedForStock,ValidityDateType,Duration,"
        ReqSelect &= "DurationUnit,WithoutUsage,ValidityDate,EndSeason,Printable,OnePrinting,Duplicate,PriceMode,Tax_CompanyCode,TaxCode,"
        ReqSelect &= "DefaultPrice,ProrataPrice,Discount,Valid,VariableSupport,InsertDate,UpdateDate,"
        ReqSelect &= "ProductType_CompanyCode,ProductType_Code,CustomerType_CompanyCode,CustomerType_Code,"
        ReqSelect &= "Unit_CompanyCode,Unit_Code,Calendar_CompanyCode,Calendar_Code,"
        ReqSelect &= "Calendar_Type,SaleValidityRule,Support_CompanyCode,Support_Code,"
        ReqSelect &= "CRetraining,CRetrainingType,CDuplicate,CSupport_CompanyCode,CSupport_Code,"
        ReqSelect &= "CVariableSupport,RefundTicket_CompanyCode,RefundTicket_Code,"
        ReqSelect &= "RefundTicket_MinUnit,ReloadGroupTicket_CompanyCode,ReloadGroupTicket_Code,"
        ReqSelect &= "PermissionType, PermissionNumberOfUnits,DuplicatePrintingFormat_Code,DuplicatePrintingFormat_CompanyCode,"
        ReqSelect &= "ExternalRef,DepositAllowed,B2CRequired,PaylaterContractOver_CompanyCode,PaylaterContractOver_Code,"
        ReqSelect &= "PaylaterContractOver_Type,PaylaterContractRefund_CompanyCode,PaylaterContractRefund_Code,PaylaterContractRefund_Type,"
        ReqSelect &= "LinkedCancelable,SortOrder,TomorrowSaleAllowed,DepositRequired,EndValidityReference_CompanyCode,"
        ReqSelect &= "EndValidityReference_Code FROM Ticket, ParamTicket"
        ReqSelect &= " WHERE ParamTicket.Ticket_CompanyCode=Ticket.CompanyCode"
        ReqSelect &= " AND ParamTicket.Ticket_Code=Ticket.Code"
        ReqSelect &= " AND ParamTicket.Ticket_MinUnit=Ticket.MinUnit"
        ReqSelect &= " AND ParamTicket.PriceGroup_Code=" & GDI.ReservedPriceGroup.VBtoSQL

        ReqSelect &= filter

        ReqSelect &= " ORDER BY Code, MinUnit"

        If MDB.ExecuteQueryWithResultNoNbr(ReqSelect, RTickets) Then
            While Not RTickets.EOF
                Dim Ticket As New GTicket
                ' A new GTicket is made for each row, so entries in the collection do not share
                ' one object.
                InitAllPropertiesTicket(RTickets, Ticket, Nothing)
                Tickets.Add(Ticket, Nothing, Nothing, Nothing)
                RTickets.MoveNext()
            End While
        End If

        If Not RTickets Is Nothing Then RTickets.Close()

        Return Tickets

    End Function


    ''' <summary>
    ''' Inserts a CustomerType row. An AgeMin or AgeMax of -1 means no bound and is written as NULL.
    ''' For example, AgeMin 12 with AgeMax -1 adds ",12,NULL" to the VALUES list.
    ''' </summary>
    Public Function AddNewCustomerType(CustomerType As GCustomerType, GCommit As Boolean) As Boolean
        Dim RNewCustomerType As Boolean = True
        Dim ReqInsert As String

        ReqInsert = " INSERT INTO CustomerType (CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder)"
        ReqInsert += " VALUES (" & CustomerType.CompanyCode.VBtoSQL
        ReqInsert += "," & CustomerType.Code.VBtoSQL
        ReqInsert += "," & CustomerType.Label.VBtoSQL
        If CustomerType.AgeMin <> -1 Then
            ReqInsert += "," & CustomerType.AgeMin
        Else
            ReqInsert += ",NULL"
        End If
        ' Checked separately from AgeMin, so either bound can be NULL on its own.
        If CustomerType.AgeMax <> -1 Then
            ReqInsert += "," & CustomerType.AgeMax
        Else
            ReqInsert += ",NULL"
        End If
        ReqInsert += "," & CustomerType.InsertDate.DateTimeVBtoSQL(MDB.BaseType)
        ReqInsert += "," & CustomerType.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        ReqInsert += "," & CustomerType.ExternalRef.VBtoSQL
        ReqInsert += "," & CustomerType.SortOrder

        ReqInsert += ")"

        If GCommit Then RNewCustomerType = MDB.BeginTransaction()

        If RNewCustomerType Then RNewCustomerType = MDB.ExecuteQuery(ReqInsert)
        If GCommit Then MDB.EndTransaction(RNewCustomerType)

        If Not RNewCustomerType Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "AddNewCustomerType"
            GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
        End If

        Return RNewCustomerType

    End Function

    ''' <summary>
    ''' Rewrites the label, ages, UpdateDate, ExternalRef and SortOrder of the row with this
    ''' CompanyCode and Code. Because -1 maps to NULL here as in the insert, setting a bound to -1
    ''' clears a stored age.
    ''' </summary>
    Public Function UpdateCustomerType(CustomerType As GCustomerType, GCommit As Boolean) As Boolean
        Dim RUpdate As Boolean = True
        Dim ReqUpdate As String

        ReqUpdate = " UPDATE CustomerType SET "
        ReqUpdate += " Label=" & CustomerType.Label.VBtoSQL
        ReqUpdate += ",UpdateDate = " & CustomerType.UpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        If CustomerType.AgeMin <> -1 Then
            ReqUpdate += ",AgeMin= " & CustomerType.AgeMin
        Else
            ReqUpdate += ",AgeMin=NULL"
        End If
        If CustomerType.AgeMax <> -1 Then
            ReqUpdate += ",AgeMax= " & CustomerType.AgeMax
        Else
            ReqUpdate += ",AgeMax= NULL"
        End If
        ReqUpdate += ",ExternalRef=" & CustomerType.ExternalRef.VBtoSQL
        ReqUpdate += ",SortOrder=" & CustomerType.SortOrder
        ReqUpdate += " WHERE CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        ReqUpdate += " AND Code" & CustomerType.Code.VBtoSQLEgal

        If GCommit Then RUpdate = MDB.BeginTransaction()

        If RUpdate Then RUpdate = MDB.ExecuteQuery(ReqUpdate)

        If GCommit Then MDB.EndTransaction(RUpdate)

        If Not RUpdate Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "UpdateCustomerType"
            GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
        End If

        Return RUpdate

    End Function


    ''' <summary>
    ''' This follows the same steps as UpdateProductTypeSortOrder. CustomerType rows of the last
    ''' item's company are reset to 0, the list is numbered from 1, and rows of that company
    ''' left at 0 get the next number.
    ''' </summary>
    Public Function UpdateCustomerTypeSortOrder(CustomerTypes As List(Of GCustomerType),
                                            GCommit As Boolean) As Boolean

        Dim RUpdate As Boolean = False
        Dim ReqUpdate As String
        Dim NewSortOrder As Long = 1
        Dim CompanyCode As New GBasic.GBString()

        ' The company used for the reset and for the trailing update is taken from the last item
        ' in the list.
        If CustomerTypes.Count > 0 Then CompanyCode.Value = CustomerTypes(CustomerTypes.Count - 1).CompanyCode.Value
        If ResetCustomerTypeSortOrder(GCommit, CompanyCode) Then

            RUpdate = True
            If GCommit Then RUpdate = MDB.BeginTransaction()

            For Each CustomerType In CustomerTypes
                ReqUpdate = "UPDATE CustomerType SET"
                ReqUpdate += " SortOrder=" & NewSortOrder
                ReqUpdate += " WHERE CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
                ReqUpdate += " AND Code" & CustomerType.Code.VBtoSQLEgal
                If RUpdate Then RUpdate = MDB.ExecuteQuery(ReqUpdate)
                ' CompanyCode is updated before the failure check, so after an Exit For it holds
                ' the company of the item that failed.
                CompanyCode.Value = CustomerType.CompanyCode.Value
                NewSortOrder += 1
                If Not RUpdate Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateCustomerTypeSortOrder"
                    GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
                    Exit For
                End If

            Next

            'Mettre à la fin les éléments dont le sortord n'a pas été réinitialisé
            If RUpdate Then
                ReqUpdate = "UPDATE CustomerType SET"
                ReqUpdate += " SortOrder=" & NewSortOrder
                ReqUpdate += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                ReqUpdate += " AND SortOrder=0"
                RUpdate = MDB.ExecuteQuery(ReqUpdate)
                If Not RUpdate Then
                    GDI.Error.Class = "GMTicket"
                    GDI.Error.Method = "UpdateCustomerTypeSortOrder"
                    GDI.Error.Info = CompanyCode.Value
                End If

            End If
            ' EndTransaction receives False if any renumbering statement or the trailing update
            ' failed.
            If GCommit Then MDB.EndTransaction(RUpdate)

        End If
        Return RUpdate
    End Function

    '20090410 - Ajout de la suppression des libellés dans FTicketing


    Public Function DeleteCustomerType(ByRef CustomerType As GCustomerType, ByRef GCommit As Boolean) As Boolean
        ' The labels stored for this customer type are removed first, then the row. GCommit is
        ' declared ByRef but is only read.
        Dim RDelete As Boolean = True
        Dim ReqDelete As String

        If GCommit Then RDelete = MDB.BeginTransaction()

        ' False is passed as the last argument of DeleteAll, and a failure there skips the row
        ' delete.
        If RDelete Then RDelete = MLocalizedLabel.DeleteAll(CustomerType.CompanyCode, CustomerType.Code, 0, ELocalizationObjectType.ECustomerType, False)

        ReqDelete = " DELETE FROM CustomerType "
        ReqDelete += " WHERE CompanyCode" & CustomerType.CompanyCode.VBtoSQLEgal
        ReqDelete += " AND Code" & CustomerType.Code.VBtoSQLEgal

        If RDelete Then RDelete = MDB.ExecuteQuery(ReqDelete)

        If GCommit Then MDB.EndTransaction(RDelete)

        If Not RDelete Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "DeleteCustomerType"
            GDI.Error.Info = CustomerType.CompanyCode.Value & " " & CustomerType.Code.Value
        End If

        Return RDelete

    End Function

    Public Function ResetCustomerTypeSortOrder(GCommit As Boolean, Optional CompanyCode As GBasic.GBString = Nothing) As Boolean
        Dim RReset As Boolean = True
        Dim ReqUpdate As String

        ' Without CompanyCode there is no WHERE clause, so every CustomerType row is set to 0
        ' regardless of company.
        ReqUpdate = "UPDATE CustomerType SET"
        ReqUpdate += " SortOrder=0"
        ' With CompanyCode given, only that company's rows are reset. UpdateCustomerTypeSortOrder
        ' always passes a company.
        If CompanyCode IsNot Nothing Then ReqUpdate += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        If GCommit Then RReset = MDB.BeginTransaction()
        If RReset Then RReset = MDB.ExecuteQuery(ReqUpdate)
        If GCommit Then MDB.EndTransaction(RReset)
        If Not RReset Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "ResetCustomerTypeSortOrder"
            GDI.Error.Info = String.Empty
        End If

        Return RReset
    End Function

    ''' <summary>
    ''' Succeeds only when exactly one row matches. Any other count records error number 1 as a
    ''' small warning and returns False, leaving CustomerType unchanged.
    ''' </summary>
    Public Function FindCustomerType(CompanyCode As GBasic.GBString, Code As GBasic.GBString, ByRef CustomerType As GCustomerType) As Boolean
        Dim RFind As Boolean
        Dim ReqFind As String

        Dim NbrOfRecords As Integer
        Dim RCustomerType As GBasic.GMDBResultSet = Nothing
        RFind = True

        ReqFind = " SELECT CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder"
        ReqFind += " FROM CustomerType "
        ReqFind += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        ReqFind += " AND Code" & Code.VBtoSQLEgal

        RFind = MDB.ExecuteQueryWithResult(ReqFind, RCustomerType, NbrOfRecords)

        If RFind Then
            If NbrOfRecords <> 1 Then
                ' The Info text joins CompanyCode and Code with no separator, unlike the
                ' product-type lookup, which puts a space between them.
                GDI.Error.Init(MMessage, MyDomain, 1, GBasic.GDeclaration.EErrorLevel.EHSmallWarning, _
                               "GMTicket", "FindCustomerType", CompanyCode.Value & Code.Value, "", 0, "")
                RFind = False
            Else
                InitCustomerTypeFromResultSet(RCustomerType, CustomerType)
            End If
        End If

        ' Closed whether or not the lookup found its row.
        If Not RCustomerType Is Nothing Then RCustomerType.Close()
        Return RFind
    End Function

    ''' <summary>
    ''' Searches ExternalRef across all companies. It returns Nothing if the query fails and an
    ''' empty collection when no row matches.
    ''' </summary>
    Public Function FindCustomerTypeByExternalRef(ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCustomerType)

        Dim ReqFind As String
        Dim NbrOfRecords As Integer
        Dim RCustomerType As GBasic.GMDBResultSet = Nothing
        Dim RFind As Boolean

        Dim CustomerTypes As GBasic.GGenericCollection(Of GCustomerType) = Nothing

        ReqFind = " SELECT CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder"
        ReqFind += " FROM CustomerType "
        ReqFind += " WHERE ExternalRef" & ExternalRef.VBtoSQLEgal

        RFind = MDB.ExecuteQueryWithResult(ReqFind, RCustomerType, NbrOfRecords)

        If RFind Then
            CustomerTypes = New GBasic.GGenericCollection(Of GCustomerType)
            While Not RCustomerType.EOF
                Dim CustomerType As New GCustomerType
                InitCustomerTypeFromResultSet(RCustomerType, CustomerType)
                CustomerTypes.Add(CustomerType, Nothing, Nothing, Nothing)
                RCustomerType.MoveNext()
            End While
        End If

        If Not RCustomerType Is Nothing Then RCustomerType.Close()

        Return CustomerTypes

    End Function

    ''' <summary>
    ''' Opens the cursor that FindNextCustomerType continues. Rows are filtered by
    ''' ConfigCodeToSQLEgal(WithSuppliers) and ordered by GDI.OrderByClause for consumer categories.
    ''' On success the first row is copied into CustomerType and the set stays open.
    ''' </summary>
    Public Function FindFirstCustomerType(Company As GCompany, WithSuppliers As Boolean, ByRef CustomerType As GCustomerType) As Boolean
        Dim RFind As Boolean
        Dim ReqFind As String
        Dim I As Integer
        RFind = True

        ReqFind = " SELECT CompanyCode,Code,Label,AgeMin,AgeMax,InsertDate,UpdateDate,ExternalRef,SortOrder"
        ReqFind += " FROM CustomerType "
        ReqFind += " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        ReqFind += GDI.OrderByClause(Company.Code, EDataType.EDTConsumerCategory, "")

        RFind = MDB.ExecuteQueryWithResult(ReqFind, CustomerTypeResult, I)

        ' With zero rows the shared set is closed at once, so no FindNextCustomerType call should
        ' follow a False result.
        If I = 0 Then
            If Not CustomerTypeResult Is Nothing Then CustomerTypeResult.Close()
            RFind = False
        End If

        If RFind Then InitCustomerTypeFromResultSet(CustomerTypeResult, CustomerType)

        If Not RFind Then
            GDI.Error.Class = "GMTicket"
            GDI.Error.Method = "FindFirstCustomerType"
            GDI.Error.Info = Company.Code.Value
        End If

        Return RFind
    End Function

    ''' <summary>
    ''' Advances the shared cursor. When it passes the last row it closes the set and returns False,
    ''' without changing CustomerType.
    ''' </summary>
    Public Function FindNextCustomerType(ByRef CustomerType As GCustomerType) As Boolean

        Dim RFind As Boolean = True
        CustomerTypeResult.MoveNext()

        If CustomerTypeResult.EOF Then
            RFind = False
            CustomerTypeResult.Close()
        End If

        If RFind Then InitCustomerTypeFromResultSet(CustomerTypeResult, CustomerType)

        Return RFind

    End Function

    ''' <summary>
    ''' Appends all customer types of the company to the caller's list, which must exist and is not
    ''' cleared. The result set is closed in Finally on every exit, including exceptions.
    ''' </summary>
    Public Function FindAllCustomerTypes(CompanyCode As GBasic.GBString, ByRef CustomerTypes As List(Of GCustomerType)) As Boolean
        Dim RFind As Boolean
        Dim ReqFind As String
        Dim CustomerTypeResult As GBasic.GMDBResultSet = Nothing
        Dim CustomerType As New GCustomerType
        Dim I As Integer
        Try

            ReqFind = " SELECT * FROM CustomerType "
            ReqFind += " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            ReqFind += GDI.OrderByClause(CompanyCode, EDataType.EDTConsumerCategory, "")

            RFind = MDB.ExecuteQueryWithResult(ReqFind, CustomerTypeResult, I)
            If RFind Then
                While Not CustomerTypeResult.EOF
                    InitCustomerTypeFromResultSet(CustomerTypeResult, CustomerType)
                    CustomerTypes.Add(CustomerType)
                    ' A fresh object per row keeps each list entry separate. Reusing one object
                    ' would make every entry show the last row read.
                    CustomerType = Nothing
                    CustomerType = New GCustomerType
                    CustomerTypeResult.MoveNext()
                End While
            End If
            Return RFind
        Finally
            If Not CustomerTypeResult Is Nothing Then CustomerTypeResult.Close()
        End Try
    End Function

End Class
